' Declares the value-type records and enums that the rest of this form class uses. They cover
' parameter sets for several kinds of member, section-size records with a left and a right end,
' placement and distance records, and index enums. None of the types has methods or constructors,
' so every field starts at its default (0, False or Nothing) until code assigns it. Because these
' are structures, assigning one to another variable or passing it ByVal copies its fields, but a
' List field is a reference that both copies share. Friend types can be reached anywhere in the
' assembly as MakeBuzaiForm members, while the Private ones can be reached only inside this class.
Partial Public Class MakeBuzaiForm
    Inherits Form


    ''' <summary>
    ''' The Top_ and Btm_ groups mirror each other field for field, so a change on one side usually
    ''' needs the same change on the other. The fields mix Double, Single, Integer and String, so
    ''' values read as text have to be converted to each field's own type.
    ''' </summary>
    Friend Structure CCCRC_TypeParam
        ''' <summary>
        ''' String fields here and in the other structures start as Nothing, not an empty string,
        ''' until they are assigned.
        ''' </summary>
        Public OriFamName As String
        Public R As Double
        Public R_Kakko As Double
        Public B As Double
        Public D As Double
        Public B_Kakko As Double
        Public D_Kakko As Double
        Public Fgo As String
        Public Kai1 As String
        Public Kai2 As String
        Public Top_Main_HutoKei As Double
        Public Top_Main_HosoKei As Double
        Public Top_Main_HutoKei_Syubetu As String
        Public Top_Main_HosoKei_Syubetu As String
        ''' <summary>
        ''' Counts are kept per direction, X1, X2, Y1 and Y2, and each is split into Huto and Hoso.
        ''' An unset count reads as 0.
        ''' </summary>
        Public Top_Main_X1_Huto_Num As Integer
        Public Top_Main_X1_Hoso_Num As Integer
        Public Top_Main_X2_Huto_Num As Integer
        Public Top_Main_X2_Hoso_Num As Integer
        Public Top_Main_Y1_HutoKei_Num As Integer
        Public Top_Main_Y1_HosoKei_Num As Integer
        Public Top_Main_Y2_HutoKei_Num As Integer
        Public Top_Main_Y2_HosoKei_Num As Integer
        Public Top_Hoop_Kei As Double
        Public Top_Hoop_X_Num As Double
        Public Top_Hoop_Y_Num As Double
        Public Top_Hoop_Pitch As Single
        Public Top_Hoop_Syubetu As String
        Public Top_Hoop_Kigo As String
        Public Top_Shin_HutoKei As Double
        Public Top_Shin_HosoKei As Double
        Public Top_Shin_X_HutoKei_Num As Integer
        Public Top_Shin_X_HosoKei_Num As Integer
        Public Top_Shin_Y_HutoKei_Num As Integer
        Public Top_Shin_Y_HosoKei_Num As Integer
        ''' <summary>
        ''' The Kaburi values are Single, so assigning a Double to them narrows the value.
        ''' </summary>
        Public Top_Shin_X_Kaburi As Single
        Public Top_Shin_Y_Kaburi As Single
        Public Top_Shin_HutoKei_Syubetu As String
        Public Top_Shin_HosoKei_Syubetu As String
        Public Top_Haba_Kei As String
        Public Top_Haba_Pitch As Double
        Public Top_Haba_Syubetu As String
        ''' <summary>
        ''' The Btm_ block repeats the Top_ block that starts at Top_Main_HutoKei, in the same
        ''' order.
        ''' </summary>
        Public Btm_Main_HutoKei As Double
        Public Btm_Main_HosoKei As Double
        Public Btm_Main_HutoKei_Syubetu As String
        Public Btm_Main_HosoKei_Syubetu As String
        Public Btm_Main_X1_HutoKei_Num As Integer
        Public Btm_Main_X1_HosoKei_Num As Integer
        Public Btm_Main_X2_HutoKei_Num As Integer
        Public Btm_Main_X2_HosoKei_Num As Integer
        Public Btm_Main_Y1_HutoKei_Num As Integer
        Public Btm_Main_Y1_HosoKei_Num As Integer
        Public Btm_Main_Y2_HutoKei_Num As Integer
        Public Btm_Main_Y2_HosoKei_Num As Integer
        Public Btm_Hoop_Kei As Double
        Public Btm_Hoop_X_Num As Integer
        Public Btm_Hoop_Y_Num As Integer
        Public Btm_Hoop_Pitch As Single
        Public Btm_Hoop_Syubetu As String
        Public Btm_Hoop_Kigo As String
        Public Btm_Shin_HutoKei As Double
        Public Btm_Shin_HosoKei As Double
        Public Btm_Shin_X_HutoKei_Num As Integer
        Public Btm_Shin_X_HosoKei_Num As Integer
        Public Btm_Shin_Y_HutoKei_Num As Integer
        Public Btm_Shin_Y_HosoKei_Num As Integer
        Public Btm_Shin_X_Kaburi As Single
        Public Btm_Shin_Y_Kaburi As Single
        Public Btm_Shin_HutoKei_Syubetu As String
        Public Btm_Shin_HosoKei_Syubetu As String
        Public Btm_Haba_Kei As String
        Public Btm_Haba_Pitch As Double
        Public Btm_Haba_Syubetu As String
    End Structure
    ''' <summary>
    ''' Steel section sizes are kept in layers. First come the Top_ and Btm_ base x and y sets, each
    ''' with a _B copy. Then come separate L, R, U and D sets for each side. Last are the
    ''' section-shape and material strings, given per direction and overall.
    ''' </summary>
    Friend Structure CCCS_TypeParam
        Public OriFamName As String  '鉄骨梁タイプの場合に使用

        Public Fgo As String

        Public Kai1 As String
        Public Kai2 As String
        ''' <summary>
        ''' Top_Flg is a plain Integer, and nothing in this structure limits it to particular
        ''' values.
        ''' </summary>
        Public Top_Flg As Integer
        'UPPER側設定値or単一の設定値
        Public Top_Hx As Single     'UPPER H
        Public Top_Bx As Single     'UPPER B
        Public Top_twx As Single    'UPPER tw
        Public Top_tfx As Single    'UPPER tf
        Public Top_Hy As Single     'UPPER H
        Public Top_By As Single     'UPPER B
        Public Top_twy As Single    'UPPER tw
        Public Top_tfy As Single    'UPPER tf
        ''' <summary>
        ''' The _B fields repeat the Hx to tfy set field for field. Their trailing comments match
        ''' those of the unsuffixed fields, so only the _B suffix tells them apart.
        ''' </summary>
        Public Top_Hx_B As Single     'UPPER H
        Public Top_Bx_B As Single     'UPPER B
        Public Top_twx_B As Single    'UPPER tw
        Public Top_tfx_B As Single    'UPPER tf
        Public Top_Hy_B As Single     'UPPER H
        Public Top_By_B As Single     'UPPER B
        ''' <summary>
        ''' Visual Basic names are case-insensitive, so the capital T here does not create a
        ''' separate field. References written as Top_twy_B reach this same member.
        ''' </summary>
        Public Top_Twy_B As Single    'UPPER tw
        Public Top_tfy_B As Single    'UPPER tf
        Public Top_Rx As Single     '上面R
        Public Top_Ry As Single     '上面R

        'LOWER側設定値
        Public Btm_Hx As Single     'LOWER H
        Public Btm_Bx As Single     'LOWER B
        Public Btm_twx As Single    'LOWER tw
        Public Btm_tfx As Single    'LOWER tf
        Public Btm_Hy As Single     'LOWER H
        Public Btm_By As Single     'LOWER B
        Public Btm_twy As Single    'LOWER tw
        Public Btm_tfy As Single    'LOWER tf
        Public Btm_Hx_B As Single     'LOWER H
        Public Btm_Bx_B As Single     'LOWER B
        Public Btm_twx_B As Single    'LOWER tw
        Public Btm_tfx_B As Single    'LOWER tf
        Public Btm_Hy_B As Single     'LOWER H
        Public Btm_By_B As Single     'LOWER B
        Public Btm_twy_B As Single    'LOWER tw
        Public Btm_tfy_B As Single    'LOWER tf
        Public Btm_Rx As Single     '下面R
        Public Btm_Ry As Single     '下面R

        'UPPER L側設定値
        Public Top_L_Hx As Single     'UPPER H
        Public Top_L_Bx As Single     'UPPER B
        Public Top_L_twx As Single    'UPPER tw
        Public Top_L_tfx As Single    'UPPER tf

        'UPPER R側設定値
        Public Top_R_Hx As Single     'UPPER H
        Public Top_R_Bx As Single     'UPPER B
        Public Top_R_twx As Single    'UPPER tw
        Public Top_R_tfx As Single    'UPPER tf

        'UPPER U側設定値
        Public Top_U_Hy As Single     'UPPER H
        Public Top_U_By As Single     'UPPER B
        Public Top_U_twy As Single    'UPPER tw
        Public Top_U_tfy As Single    'UPPER tf

        'UPPER D側設定値
        Public Top_D_Hy As Single     'UPPER H
        Public Top_D_By As Single     'UPPER B
        Public Top_D_twy As Single    'UPPER tw
        Public Top_D_tfy As Single    'UPPER tf

        'LOWER L側設定値
        Public Btm_L_Hx As Single     'LOWER H
        Public Btm_L_Bx As Single     'LOWER B
        Public Btm_L_twx As Single    'LOWER tw
        Public Btm_L_tfx As Single    'LOWER tf

        'LOWER R側設定値
        Public Btm_R_Hx As Single     'LOWER H
        Public Btm_R_Bx As Single     'LOWER B
        Public Btm_R_twx As Single    'LOWER tw
        Public Btm_R_tfx As Single    'LOWER tf

        'LOWER U側設定値
        Public Btm_U_Hy As Single     'LOWER H
        Public Btm_U_By As Single     'LOWER B
        Public Btm_U_twy As Single    'LOWER tw
        Public Btm_U_tfy As Single    'LOWER tf

        'LOWER D側設定値
        Public Btm_D_Hy As Single     'LOWER H
        Public Btm_D_By As Single     'LOWER B
        Public Btm_D_twy As Single    'LOWER tw
        Public Btm_D_tfy As Single    'LOWER tf

        ''' <summary>
        ''' The _x and _y strings sit beside the unsuffixed strings further down. Each is a separate
        ''' field, and none is derived from another.
        ''' </summary>
        Public Top_Danmen_Keizyo_x As String
        Public Btm_Danmen_Keizyo_x As String
        Public Top_Steel_Zaisyu_x As String
        Public Btm_Steel_Zaisyu_x As String
        Public Top_Danmen_Keizyo_y As String
        Public Btm_Danmen_Keizyo_y As String
        Public Top_Steel_Zaisyu_y As String
        Public Btm_Steel_Zaisyu_y As String

        Public Top_Danmen_Keizyo As String
        Public Btm_Danmen_Keizyo As String
        Public Top_Steel_Zaisyu As String
        Public Btm_Steel_Zaisyu As String

        Public Nakazume_Conc As String

    End Structure

    '鉄骨 小梁タイプ
    Friend Structure VVV_TypeParam
        Public OriFamName As String
        Public fgo As String
        Public P1 As Single
        Public P2 As Single
        Public P3 As Single
        Public P4 As Single
        Public P5 As Single
        Public SectionType As String    '断面形状
    End Structure

    ''' <summary>
    ''' The L-prefixed and R-prefixed fields give the same pair of sizes for each end. Visible is
    ''' False in a new value until code sets it to True.
    ''' </summary>
    Friend Structure HariDanmenStructure
        Friend LBB As Double
        Friend LDD As Double
        Friend RBB As Double
        Friend RDD As Double
        Friend Yori As Double
        Friend Length As Double
        Friend Visible As Boolean
    End Structure

    ''' <summary>
    ''' Each end has an H, B, TW, TF and RR field. The RR fields are Single while the other sizes
    ''' are Double, so assigning a Double to LRR or RRR narrows the value.
    ''' </summary>
    Friend Structure SHariDanmenStructure
        Friend LHH As Double
        Friend LBB As Double
        Friend LTW As Double
        Friend LTF As Double
        Friend LRR As Single
        Friend RHH As Double
        Friend RBB As Double
        Friend RTW As Double
        Friend RTF As Double
        Friend RRR As Single

        Friend Yori As Double
        Friend Length As Double
        Friend Length2 As Double

        Friend Visible As Boolean

        Friend KouzaiType As String
    End Structure

    ''' <summary>
    ''' The S_, E_ and C_ blocks have an identical layout, so a field added to one block usually has
    ''' to be added to all three.
    ''' </summary>
    Friend Structure BBBRC_TypeParam
        Public OriFamName As String
        Public Fugo As String

        Public D As Double
        Public B As Double
        ''' <summary>
        ''' The field name is Leht_D, and code must use that exact spelling.
        ''' </summary>
        Public Leht_D As Double
        Public Left_B As Double
        Public Right_D As Double
        Public Right_B As Double


        Public Kai1 As String
        Public Kai2 As String

        '高さ方向に統一されていない端部の鉄筋仕様
        Public S_Main_Huto_Kei As Double
        Public S_Main_Hoso_Kei As Double
        Public S_Main_Huto_Kei_Syubetu As String
        Public S_Main_Hoso_Kei_Syubetu As String

        Public S_Top_Huto_Num1 As Integer
        Public S_Top_Hoso_Num1 As Integer
        Public S_Top_Huto_Num2 As Integer
        Public S_Top_Hoso_Num2 As Integer
        Public S_Btm_Huto_Num1 As Integer
        Public S_Btm_Hoso_Num1 As Integer
        Public S_Btm_Huto_Num2 As Integer
        Public S_Btm_Hoso_Num2 As Integer
        ''' <summary>
        ''' The Num3 counts are declared after the Btm Num2 fields rather than next to Num1 and
        ''' Num2. Access is by name, so the order does not change behaviour.
        ''' </summary>
        Public S_Top_Huto_Num3 As Integer
        Public S_Top_Hoso_Num3 As Integer
        Public S_Btm_Huto_Num3 As Integer
        Public S_Btm_Hoso_Num3 As Integer
        Public S_Aba_Kei As Double
        Public S_Aba_Num As Integer
        Public S_Aba_Pitch As Single
        Public S_Aba_Syubetu As String
        Public S_Aba_Kigo As String

        Public E_Main_Huto_Kei As Double
        Public E_Main_Hoso_Kei As Double
        Public E_Main_Huto_Kei_Syubetu As String
        Public E_Main_Hoso_Kei_Syubetu As String

        Public E_Top_Huto_Num1 As Integer
        Public E_Top_Hoso_Num1 As Integer
        Public E_Top_Huto_Num2 As Integer
        Public E_Top_Hoso_Num2 As Integer
        Public E_Btm_Huto_Num1 As Integer
        Public E_Btm_Hoso_Num1 As Integer
        Public E_Btm_Huto_Num2 As Integer
        Public E_Btm_Hoso_Num2 As Integer
        Public E_Top_Huto_Num3 As Integer
        Public E_Top_Hoso_Num3 As Integer
        Public E_Btm_Huto_Num3 As Integer
        Public E_Btm_Hoso_Num3 As Integer
        Public E_Aba_Kei As Double
        Public E_Aba_Num As Integer
        Public E_Aba_Pitch As Single
        Public E_Aba_Syubetu As String
        Public E_Aba_Kigo As String

        Public C_Main_Huto_Kei As Double
        Public C_Main_Hoso_Kei As Double
        Public C_Main_Huto_Kei_Syubetu As String
        Public C_Main_Hoso_Kei_Syubetu As String

        Public C_Top_Huto_Num1 As Integer
        Public C_Top_Hoso_Num1 As Integer
        Public C_Top_Huto_Num2 As Integer
        Public C_Top_Hoso_Num2 As Integer
        Public C_Btm_Huto_Num1 As Integer
        Public C_Btm_Hoso_Num1 As Integer
        Public C_Btm_Huto_Num2 As Integer
        Public C_Btm_Hoso_Num2 As Integer
        Public C_Top_Huto_Num3 As Integer
        Public C_Top_Hoso_Num3 As Integer
        Public C_Btm_Huto_Num3 As Integer
        Public C_Btm_Hoso_Num3 As Integer
        Public C_Aba_Kei As Double
        Public C_Aba_Num As Integer
        Public C_Aba_Pitch As Single
        Public C_Aba_Syubetu As String
        Public C_Aba_Kigo As String

        Public Hara_Kei As Double
        ''' <summary>
        ''' Hara_Num is declared Double, unlike the Integer counts above, so it can hold a
        ''' fractional value.
        ''' </summary>
        Public Hara_Num As Double

    End Structure

    ''' <summary>
    ''' H, B and R are Single while tw, tf and all the Left_ and Right_ sizes are Double, so copying
    ''' between the base set and an end set mixes precisions.
    ''' </summary>
    Friend Structure BBBS_TypeParam
        Public OriFamName As String
        Public Fgo As String
        Public H As Single
        Public B As Single
        Public tw As Double
        Public tf As Double
        Public R As Single
        Public Left_H As Double
        Public Left_B As Double
        Public Left_tw As Double
        Public Left_tf As Double
        Public Left_R As Single
        Public Right_H As Double
        Public Right_B As Double
        Public Right_tw As Double
        Public Right_tf As Double
        Public Right_R As Single
        Public Kai1 As String
        Public Kai2 As String

        ''' <summary>
        ''' There are four shape strings and four material strings: an unprefixed one plus S_, C_
        ''' and E_ variants.
        ''' </summary>
        Public Danmen_Keizyo As String
        ''' <summary>
        ''' The name is spelled Danmem, unlike its three siblings, and code must use this exact
        ''' spelling.
        ''' </summary>
        Public S_Danmem_Keizyo As String
        Public C_Danmen_Keizyo As String
        Public E_Danmen_Keizyo As String

        Public Steel_Zaisyu As String
        Public S_Steel_Zaisyu As String
        Public C_Steel_Zaisyu As String
        Public E_Steel_Zaisyu As String


    End Structure

    Friend Structure FFF_TypeParam
        Public OriFamName As String
        Public B1 As Single
        Public B2 As Single
        Public D As Single
        Public D1 As Single
        Public D2 As Single
        Public KiriA As Double
        Public KiriB As Double
        Public KiriC As Double
        Public Fgo As String
        Public Kai1 As String
        Public Kai2 As String
        Public Top_Yoco_Kei As Double
        Public Top_Tate_Kei As Double
        Public Top_Naname_Kei As Double
        Public Btm_Yoco_Kei As Double
        Public Btm_Tate_Kei As Double
        Public Btm_Naname_Kei As Double
        Public Top_Yoco_Num As Integer
        Public Top_Tate_Num As Integer
        Public Top_Naname_Num As Integer
        Public Btm_Yoco_Num As Integer
        Public Btm_Tate_Num As Integer
        Public Btm_Naname_Num As Integer
        ''' <summary>
        ''' This is a List reference and is Nothing in a new value, so it must be created with New
        ''' before anything is added. Copying the structure makes both copies share one list.
        ''' </summary>
        Public Mate As List(Of String)
    End Structure

    Friend Structure Kui_TypeParam
        Public OriFamName As String
        Public Kui_Level As Single
        Public Fgo As String
        Public Kai1 As String
        Public Kai2 As String
        '上端筋（主筋）本数径
        Public N_main_Top As List(Of Integer)
        Public D_main_Top As List(Of Integer)
        Public M_main_Top As List(Of String)
        '下端筋（主筋）本数径
        Public N_main_Foot As List(Of Integer)
        Public D_main_Foot As List(Of Integer)
        Public M_main_Foot As List(Of String)
        'フープ
        Public D_Hoop As List(Of Integer)
        Public P_Hoop As List(Of Integer)
        Public M_Hoop As List(Of String)

    End Structure
    ''' <summary>
    ''' Fields declared with Dim inside a structure are Public, so code in this class can set them
    ''' directly, while the type itself stays Private to MakeBuzaiForm. It pairs four Integer values
    ''' with two Double x, y, z triples, CB and CT.
    ''' </summary>
    Private Structure HashiraHaiti
        Dim X As Integer
        Dim Y As Integer
        Dim Z As Integer
        Dim Z2 As Integer
        Dim CBx As Double
        Dim CBy As Double
        Dim CBz As Double
        Dim CTx As Double
        Dim CTy As Double
        Dim CTz As Double
    End Structure
    ''' <summary>
    ''' Both Integer fields are 0 in a new value, so an unset value cannot be told apart from one
    ''' that was set to 0.
    ''' </summary>
    Private Structure DistofSide
        Dim Dist As Double
        Dim StartPoint As Integer
        Dim EndPoint As Integer
    End Structure
    ''' <summary>
    ''' Members take implicit values 0 through 9 in declaration order, so level is 0 and conc is 9.
    ''' Inserting or reordering members renumbers every later member and shifts any array slot or
    ''' stored number based on them.
    ''' </summary>
    Friend Enum CheckIndex
        level
        span
        section
        rebar
        b_level
        b_yori
        material
        buzai
        layout
        conc
    End Enum
    ''' <summary>
    ''' Column through Foundation take 0 through 6. The aliases reuse 2 and 1, so [Enum].GetValues
    ''' returns eleven entries with repeats, and ToString on 2 may return any of Beam, BBS,
    ''' FoundationGirder or HiddenBeam.
    ''' </summary>
    Public Enum DiffIndex
        Column
        Girder
        Beam
        Brace
        Wall
        Slab
        Foundation
        ' Aliases (no slots of their own: the value indexes the 7 per-kind lists).
        BBS = Beam
        FoundationGirder = Beam
        HiddenBeam = Beam
        ''' <summary>
        ''' A member added after this line without an explicit value would get SGJ + 1 = 2, the same
        ''' as Beam, not 7. Any new kind therefore needs an explicit value.
        ''' </summary>
        SGJ = Girder
    End Enum

    ''' <summary>
    ''' This structure only holds Integer constants. The values 1, 2, 5 and 6 are not consecutive
    ''' and start at 1, unlike the zero-based enums above. Because they are plain Integers, nothing
    ''' checks that a variable holds one of them.
    ''' </summary>
    Friend Structure MemberKind
        Friend Const hashira As Integer = 1
        Friend Const hari As Integer = 2
        Friend Const kabe As Integer = 5
        Friend Const yuka As Integer = 6
    End Structure
End Class
