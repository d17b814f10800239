''' <summary>
''' Defines public value types for schedule records and for the smaller layouts those records embed.
''' Top-level records such as StaRecord, RCxSTA, MemberRecord and KABExSTA hold arrays of element
''' structures declared further down. Each such array stays Nothing until the owning Initialize
''' sizes it, and ReDim without Preserve means calling Initialize again replaces the arrays with
''' fresh ones. KuiStaRecord is the only structure with logic beyond Initialize: it picks a bar
''' value, with a fallback.
''' </summary>
Public Class ScadSTAStructure
    Public Structure PoiStructure
        Dim Num As Integer
        Dim Fugo() As String
        Dim Rec(,) As Integer 'n,Zレベル、区域１，２，３，
        ''' <summary>
        ''' Num is set to 0 first, so Fugo gets one slot and Rec gets a single row of Nspz+2
        ''' columns. Rec's first bound follows Num, so a fresh instance starts at this minimum size.
        ''' </summary>
        Public Sub Initialize()

            Num = 0
            ReDim Fugo(Num)
            ReDim Rec(Num, Nspz + 1)
        End Sub
    End Structure
    ''' <summary>
    ''' Fields come in numbered pairs ending in 1 and 2: a plain KIN/KIND set, a _Foot set and an
    ''' H-prefixed set. The two Select functions below choose among these sets.
    ''' </summary>
    Public Structure KuiStaRecord
        Dim KisoFugo As String 'LenName/10
        Dim KEI1 As Int64 '左上ｙテーパー        /8
        Dim KEI2 As Int64 '中上ｙテーパー        /8
        Dim KEI3 As Int64 '左下ｙテーパー        /8
        Dim KEI4 As Int64 '中下ｙテーパー        /8
        Dim KIN1 As Integer '左上Ｘ主筋            /2
        Dim KIND1 As Integer '左上Ｘ主筋            /2
        Dim KIN2 As Integer '左下Ｘ主筋            /2
        Dim KIND2 As Integer '左下Ｘ主筋            /2
        Dim KIN1_Foot As Integer '言わずもがな        /2
        Dim KIND1_Foot As Integer '言わずもがな        /2
        Dim KIN2_Foot As Integer '言わずもがな        /2
        Dim KIND2_Foot As Integer '言わずもがな        /2
        Dim HOOPxA1 As Integer '上ｘ方向hoop1m        /2
        Dim HOOPxA2 As Integer '上ｘ方向hoop1m        /2
        Dim HOOPxB1 As Integer '上ｘ方向hoop1m        /2
        Dim HOOPxB2 As Integer '上ｘ方向hoop1m        /2
        Dim HKIN1 As Integer '上＿主筋             /2
        Dim HKIND1 As Integer '上＿主筋             /2
        Dim HKIN2 As Integer '下＿主筋             /2
        Dim HKIND2 As Integer '下＿主筋             /2
        ''' <summary>
        ''' Picks a KIND value. An a of 0 selects the KIND1/KIND2 pair and any other a selects the
        ''' _Foot pair; a b of 1 picks the first member and any other b the second. A result of zero
        ''' or less falls back by a only: to HKIND1 when a is 0, and to HKIND2 otherwise, so b plays
        ''' no part in the fallback. Example: a=1, b=2, KIND2_Foot=0 and HKIND2=16 returns 16. If
        ''' the fallback field is also 0, 0 is returned.
        ''' </summary>
        Friend Function SelectKindValue(a As Integer, b As Integer) As Integer
            '1が左2が右　ヘッダーが優先２番目がフッキング
            Dim c As Integer = 0
            If a = 0 Then
                If b = 1 Then
                    c = KIND1
                Else
                    c = KIND2
                End If
            Else
                If b = 1 Then
                    c = KIND1_Foot
                Else
                    c = KIND2_Foot
                End If
            End If
            ' Zero and negative values both count as unset here.
            If c <= 0 Then
                If a = 0 Then
                    c = HKIND1
                Else
                    c = HKIND2
                End If
            End If
            Return c
        End Function
        ''' <summary>
        ''' Uses the same selection and fallback as SelectKindValue, over the KIN fields. Example:
        ''' a=0, b=1 with KIN1=4 returns 4; with KIN1=-1 it returns HKIN1 whatever b was.
        ''' </summary>
        Friend Function SelectKinValue(a As Integer, b As Integer) As Integer
            '1が左2が右　ヘッダーが優先２番目がフッキング
            Dim c As Integer = 0
            If a = 0 Then
                If b = 1 Then
                    c = KIN1
                Else
                    c = KIN2
                End If
            Else
                If b = 1 Then
                    c = KIN1_Foot
                Else
                    c = KIN2_Foot
                End If
            End If
            If c <= 0 Then
                If a = 0 Then
                    c = HKIN1
                Else
                    c = HKIN2
                End If
            End If
            Return c
        End Function
    End Structure
    ''' <summary>
    ''' T- and B-prefixed fields form matching groups for the two faces named in the field comments.
    ''' Each group has a bar count array, a bent-bar count array with its Dx/Dy offsets, and a size,
    ''' type and pitch triple.
    ''' </summary>
    Public Structure RCxSTA
        Dim FUGO As String 'LenName  / 10
        Dim KEIJYO As String　'形状      / 4
        Dim Dx As Single 'rbx        / 4
        Dim Dy As Single 'rby        / 4
        Dim Type As String '種別          / 2
        Dim TFUTO As String '上筋名称付与方向     / 6
        Dim THOSO As String '上筋名称付与方向     / 8
        Dim TOP() As Integer '上筋本数          /2*8 
        Dim BFUTO As String '下筋名称付与方向      / 6
        Dim BHOSO As String '上筋名称付与方向     / 6
        Dim BTM() As Integer '下筋本数           /2*8
        Dim THKEI As String  'あばらx筋径        /6
        Dim THTYP As String 'あばらX配筋種別     / 2
        Dim THPIT As Single 'あばらXピッチ       / 4
        Dim BHKEI As String  'あばらy筋径        /6
        Dim BHTYP As String 'あばらy配筋種別     / 2
        Dim BHPIT As Single 'あばらyピッチ       / 4
        Dim TSFUTO As String '上筋スパン折り曲げ方向   / 6
        Dim TSHOSO As String '上筋スパン折り曲げ方向   / 8
        Dim TSIN() As Integer  '上筋スパン中折れ筋本数   /2*4   
        Dim TDsx As Single '上筋スパン中折れ筋Dx      / 4
        Dim TDsy As Single '上筋スパン中折れ筋Dy      / 4
        Dim BSFUTO As String '下筋スパン折り曲げ方向  / 6
        Dim BSHOSO As String
        Dim BSIN() As Integer '下筋スパン中折れ筋本数   /2*4
        Dim BDsx As Single '下筋スパン中折れ筋Dx      / 4
        Dim BDsy As Single '下筋スパン中折れ筋Dy      / 4
        Dim HABATKEI As String '端部主筋上筋径         /6
        Dim HABATPIT As Single '端部主筋上筋ピッチ     / 4
        Dim HABABKEI As String '端部主筋下筋径         / 6
        Dim HABABPIT As Single '端部主筋下筋ピッチ     / 4
        Dim THTYPX As Integer
        Dim THTYPY As Integer
        Dim THTYPS As Char
        Dim BHTYPX As Integer
        Dim BHTYPY As Integer
        Dim BHTYPS As Char
        Dim Space As String 'Dummy       
        Dim FileVersion As Integer
        ''' <summary>
        ''' VB upper bounds are inclusive, so TOP and BTM get nine slots each (0 to 8) and TSIN and
        ''' BSIN get five (0 to 4). All slots start at zero.
        ''' </summary>
        Public Sub Initialize()
            ReDim TOP(8)
            ReDim BTM(8)
            ReDim TSIN(4)
            ReDim BSIN(4)
        End Sub
    End Structure
    ''' <summary>
    ''' Holds an array of SCxDANMEN sections. Initialize gives it two entries, Dan(0) and Dan(1),
    ''' each with default field values because SCxDANMEN is a structure.
    ''' </summary>
    Public Structure SCxSTA
        Dim Dan() As SCxDANMEN
        Public Sub Initialize()
            ReDim Dan(1)
        End Sub
    End Structure
    ''' <summary>
    ''' Fields repeat in left, centre and right groups marked by the L, C and R prefixes. Each group
    ''' has a span width and length, bar size names, bar counts in LTEK/CTEK/RTEK, third-row counts
    ''' in L3TK/C3TK/R3TK, and a stirrup size, type and pitch; numeric and Char size codes for each
    ''' position follow near the end.
    ''' </summary>
    Public Structure StaRecord
        Dim FUGO As String '名称               /10
        Dim Type As String '種別                /2
        Dim LBB As Single 'スパン巾（左）      / 4
        Dim LDD As Single 'スパン長（左）      / 4
        Dim CBB As Single 'スパン巾（中）      / 4
        Dim CDD As Single 'スパン長（中）      / 4
        Dim RBB As Single 'スパン巾（右）      / 4
        Dim RDD As Single 'スパン長（右）      / 4
        Dim LLL As Single '片持スパン(左）     / 4
        Dim RLL As Single '片持スパン(右）     / 4
        Dim LFKEI As String '左筋径名（下）     /8
        Dim LHKEI As String '左あばら筋径名     /16
        Dim LTEK() As Integer '左鉄筋数（下）      /2*8
        Dim CFKEI As String '中筋径名（下）      /8
        Dim CHKEI As String '中あばら筋径名      /16
        Dim CTEK() As Integer '中鉄筋数（下）       /2*8
        Dim RFKEI As String '右筋径名（下）      / 8
        Dim RHKEI As String '右あばら筋径名      / 16
        Dim RTEK() As Integer '右鉄筋数（下）       / 2*8
        Dim LSTRK As String '左スターラップ径      /8
        Dim LSTRT As String '左ｽｰﾀｰﾗｯﾌﾟ種別       / 2
        Dim LSTRP As Single '左ｽｰﾀｰﾗｯﾌﾟピッチ      / 4
        Dim CSTRK As String '中スターラップ径       /8
        Dim CSTRT As String '中ｽｰﾀｰﾗｯﾌﾟ種別      / 2
        Dim CSTRP As Single '中ｽｰﾀｰﾗｯﾌﾟピッチ       / 4
        Dim RSTRK As String '右スターラップ径        /8
        Dim RSTRT As String '右ｽｰﾀｰﾗｯﾌﾟ種別       / 2
        Dim RSTRP As Single '右ｽｰﾀｰﾗｯﾌﾟピッチ       / 4
        Dim HARD As Integer 'あばら筋ダブル        / 2
        Dim HARK As String 'あばら筋の組み数       / 6
        Dim STRS As Integer 'スターラップ組み数       / 2
        Dim L3TK() As Integer '左３列鉄筋数（下）     /2*4
        Dim C3TK() As Integer '中３列鉄筋数（下）    /2*4
        Dim R3TK() As Integer '右３列鉄筋数（下）    /2*4
        Dim LSTRTN As Integer '左スターラップ径番号 /2
        Dim LSTRTS As Char '左スターラップ径種類  /1
        Dim CSTRTN As Integer '中央スターラップ径番号 /2
        Dim CSTRTS As Char '中央スターラップ径種類 /1
        Dim RSTRTN As Integer '右スターラップ径番号 / 2
        Dim RSTRTS As Char '右スターラップ径種類 /1
        Dim SCUTOFF As Single '始端カットオフ         / 4
        Dim ECUTOFF As Single　'終端カットオフ        / 4
        Dim Space As String 'Dummy 4下筋本数        / 2*2
        ''' <summary>
        ''' Each count array gets a bound of 8 or 4, so nine or five zero-filled slots.
        ''' </summary>
        Public Sub Initialize()
            ReDim LTEK(8)
            ReDim CTEK(8)
            ReDim RTEK(8)
            ReDim L3TK(4)
            ReDim C3TK(4)
            ReDim R3TK(4)
        End Sub
    End Structure
    ''' <summary>
    ''' HAI1 and HAI2 hold SLHAIKIN entries, each with two size strings and a pitch. Initialize's
    ''' bound of 6 gives seven entries apiece, and their strings stay Nothing until assigned.
    ''' </summary>
    Public Structure SLxSTA
        Dim FUGO1 As String '名称               / 6
        Dim FUGO2 As String 'ヘッダー対応名         / 6
        Dim FUGO3 As String ''（タイプがX）対応の壁の名称　=10
        Dim ATU As Single '厚さ                     / 4 
        Dim JYU As Single '重量                     / 4     
        Dim Type As String '種別                     /2
        Dim HOKO As String '方向（X,Yのみ） 　     /2
        Dim HAI1() As SLHAIKIN '配筋（左上） /8*7
        Dim HAI2() As SLHAIKIN '配筋（左下） /8*7
        Dim HN1ATU As Single '配筋（筋かい下）厚       / 4
        Dim HN1LNG As Single ''        / 4
        Dim HN2ATU As Single ''        / 4
        Dim HN2LNG As Single ''        / 4
        Dim HaikinT As String  ''          / 2 
        Dim Space As String 'Dummy4               / 2
        Public Sub Initialize()
            ReDim HAI1(6)
            ReDim HAI2(6)
        End Sub
    End Structure
    ''' <summary>
    ''' Sixteen rebar fields form four groups by prefix: SE, SC, LE and LC. Each group has US and DS
    ''' fields of type VOIDSHAIKIN and UH and DH fields of type VOIDHHAIKIN. Being structures, these
    ''' exist with default values without any ReDim, while SATU gets ten Single slots from
    ''' Initialize.
    ''' </summary>
    Public Structure VOIDxSTA
        Dim FUGO As String  '名称                    /10
        Dim HATU As Single  '壁厚                    / 4
        Dim HTYP As String  '壁種別                   / 2
        Dim VPAT As String   'タイプ                  / 4
        Dim VBBB As Single   'ｽﾊﾟﾝ巾                 / 4
        Dim VDDD As Single   '高さ                    / 4
        Dim VPIT As Single   'スターラップピッチ      / 4
        Dim SEUS As VOIDSHAIKIN  'ＵＳ名称　          / 4
        Dim SEDS As VOIDSHAIKIN　'ＤＳ名称            / 4
        Dim SEUH As VOIDHHAIKIN  'UHH                 / 4
        Dim SEDH As VOIDHHAIKIN  'DHH                 / 4
        Dim SCUS As VOIDSHAIKIN  'ＵＳ名称　          / 4
        Dim SCDS As VOIDSHAIKIN　'ＤＳ名称            / 4
        Dim SCUH As VOIDHHAIKIN  'UHH                 / 4
        Dim SCDH As VOIDHHAIKIN  'DHH                 / 4
        Dim LEUS As VOIDSHAIKIN  'ＵＳ名称　          / 4
        Dim LEDS As VOIDSHAIKIN　'ＤＳ名称            / 4
        Dim LEUH As VOIDHHAIKIN  'UHH                 / 4
        Dim LEDH As VOIDHHAIKIN  'DHH                 / 4
        Dim LCUS As VOIDSHAIKIN  'ＵＳ名称　          / 4
        Dim LCDS As VOIDSHAIKIN　'ＤＳ名称            / 4
        Dim LCUH As VOIDHHAIKIN  'UHH                 / 4
        Dim LCDH As VOIDHHAIKIN  'DHH                 / 4
        Dim SATU() As Single
        Dim Space As String  'Dummy                   /
        Dim FileVersion As Integer
        Public Sub Initialize()
            ReDim SATU(9)
        End Sub
    End Structure
    ''' <summary>
    ''' Initialize sizes HAI to five WHAIKIN entries (bound 4). KTN/KTK, KYN/KYK and KNN/KNK each
    ''' pair an Integer with a String for the three bars named in the comments.
    ''' </summary>
    Public Structure WWxSTA
        Dim FUGO As String  '名称                    /10
        Dim ATU As Single  '厚さ                     / 4
        Dim JYU As Single 'スパン長さ                 / 4
        Dim Typ As String 'タイプ                     / 4
        Dim HAI() As WHAIKIN　'２段の鉄筋            / 8*5
        Dim KTN As Integer  '交点鉄筋径              / 2
        Dim KTK As String  '　　                     / 6
        Dim KYN As Integer '幅止め筋径               / 2
        Dim KYK As String '　　　　　　　　　　　　 / 6
        Dim KNN As Integer '控筋                     / 2
        Dim KNK As String  '                         / 6
        Dim OIB As String  '追加ピッチ               / 4
        Dim Space As String 'Dummy                   /
        Public Sub Initialize()
            ReDim HAI(4)
        End Sub
    End Structure
    ''' <summary>
    ''' Uses the same WHAIKIN layout as WWxSTA, but Initialize gives HAI thirteen entries (bound
    ''' 12).
    ''' </summary>
    Public Structure BWxSTA
        Dim FUGO As String  '名称                    /10
        Dim WTYP As String  '壁タイプ                / 2
        Dim ATU As Single  '壁厚                     / 4
        Dim HTYP As String  '配筋タイプ              /2
        Dim HAI() As WHAIKIN　'２段の鉄筋            / 8*13
        Dim Space As String 'Dummy                   /
        Public Sub Initialize()
            ReDim HAI(12)
        End Sub
    End Structure
    ''' <summary>
    ''' After Initialize, Dat holds five KAIKO entries (bound 4). Each entry has an X group (XIT,
    ''' XSG, XLL), a Y group (YIT, YSG, YLL), and WWW and HHH.
    ''' </summary>
    Public Structure KKxSTA
        Dim FUGO As String
        Dim DEN As String
        Dim Dat() As KAIKO
        Dim Space As String
        Public Sub Initialize()
            ReDim Dat(4)
        End Sub
    End Structure
    ''' <summary>
    ''' Initialize gives Sunpo six Single slots, indices 0 to 5, all zero.
    ''' </summary>
    Public Structure BRACxSTA
        Dim FUGO As String
        Dim Pat As String
        Dim Sunpo() As Single
        Dim MAT As String 'ツイン材の記載
        Dim Space As String 'プレース径の記載
        Dim FileVersion As Integer
        Public Sub Initialize()
            ReDim Sunpo(5)
        End Sub
    End Structure
    ''' <summary>
    ''' Combines a grid definition (BUNX, BUNY, GridX, GridY and the span arrays SpnX and SpnY) with
    ''' element lists. These are KOBH of SegmentRecord, KABH of YUKAxKABEH, SLBH of YUKAxSLABH and
    ''' BRAH of YUKAxBRACH, with DMY filler strings between them.
    ''' </summary>
    Public Structure MemberRecord
        Dim FUGO As String
        Dim BUNX As Integer
        Dim BUNY As Integer
        Dim PDx As Single
        Dim PDy As Single
        Dim Pflag As Integer '符号付きだった
        Dim GridX As String
        Dim GridY As String
        Dim SpnX() As YUKAxSPANXH
        Dim SpnY() As YUKAxSPANYH
        Dim DMY1 As String '"　"　　 / 252 
        Dim KOBH() As SegmentRecord '0  / 20622
        Dim KABH() As YUKAxKABEH '0  / 34026 
        Dim DMY3 As String '"　"　  /  968 
        Dim SLBH() As YUKAxSLABH　 '0  / 23100
        Dim DMY4 As String '"　"　　 / 2656 
        Dim BRAH() As YUKAxBRACH '0  / 40425
        Dim DMY5 As String
        ''' <summary>
        ''' Bounds of 15, 20 and 40 give 16 span entries per axis, 21 wall and brace entries, and 41
        ''' segment and slab entries. All are structure elements, so each exists with default values
        ''' right after ReDim.
        ''' </summary>
        Public Sub Initialize()
            ReDim SpnX(15)
            ReDim SpnY(15)
            ReDim KABH(20)
            ReDim BRAH(20)
            ReDim KOBH(40)
            ReDim SLBH(40)
        End Sub
    End Structure
    ''' <summary>
    ''' Follows the MemberRecord pattern with its own element types. SPNX and SPNY hold KABExSPANXH
    ''' and KABExSPANYH, KOBH holds KABExKOBARIH, MABAH holds KABExMABASIRAH and VBRAH holds
    ''' KABExVBRAH, with DMY filler strings between them.
    ''' </summary>
    Public Structure KABExSTA
        Dim FUGO As String 'LENG         / 10      
        Dim BUNX As Integer　'BUNX(Integer)  /  2 
        Dim BUNY As Integer　'BUNY(Integer)  /  2 
        Dim GridX As String  'XI(?)          / 252 
        Dim GridY As String  'YI(?)          / 252 
        Dim SPNX() As KABExSPANXH '              / 20524
        Dim SPNY() As KABExSPANYH '             / 20524 
        Dim DMY1 As String '"　"             / 33058
        Dim KOBH() As KABExKOBARIH  '             / 30964
        Dim DMY2 As String  '"　"           / 968 
        Dim MABAH() As KABExMABASIRAH  '幅木           / 40564 
        Dim DMY3 As String '"　"          / 968 
        Dim VBRAH() As KABExVBRAH '              / 40403 
        Dim DMY4 As String  'Dummy4              / 968
        '   233201
        Public Sub Initialize()
            ReDim SPNX(15)
            ReDim SPNY(15)
            ReDim KOBH(20)
            ReDim MABAH(20)
            ReDim VBRAH(20)
        End Sub
    End Structure
    ''' <summary>
    ''' Has no arrays and no Initialize, so a new instance is usable at once, with zero numbers and
    ''' Nothing strings. Six bar groups (DY, DT, DN, UY, UT and UN) each pair an Integer NUM with a
    ''' String KEI.
    ''' </summary>
    Public Structure FFxSTA
        Dim Dummy As String '10
        Dim Type As Integer '2
        Dim KEI As Single '4
        Dim Pit As Single '     / 4
        Dim Aki As Single '     / 4
        Dim BB1 As Single '     / 4
        Dim BB2 As Single '     / 4
        Dim FH1 As Single '     / 4　'立ち上がりがある場合
        Dim FH2 As Single '     / 4
        Dim STE As Single '     / 4  'ステップがある場合
        Dim GRI As Single '     / 4
        Dim DYNUM As Integer '    / 2
        Dim DYKEI As String '     / 4
        Dim DTNUM As Integer '    / 2
        Dim DTKEI As String '     / 4
        Dim DNNUM As Integer '    / 2
        Dim DNKEI As String '     / 4
        Dim UYNUM As Integer '    / 2
        Dim UYKEI As String '     / 4
        Dim UTNUM As Integer '    / 2
        Dim UTKEI As String '     / 4
        Dim UNNUM As Integer '    / 2
        Dim UNKEI As String '     / 4
        Dim CX As Single '        / 4
        Dim CY As Single '        / 4
        Dim EX As Single  '       / 4
        Dim EY As Single '        / 4
        Dim Typ As String '       / 4
        Dim KSOU As String '      / 4
        Dim KLVL As Single 'きり欠き高さ          / 4
        Dim DXY As String 'きり欠き作図方向      / 2
        Dim KUIT As String  'くい種類             / 10
        Dim KEI2 As Single 'ﾍﾞﾀ基礎ピッチ　　　　   / 4
        Dim KEI3 As Single '大梁幅　　　　　　     / 4
        Dim KUIL As Single 'くい長さ              / 4
        Dim KUIM As Integer 'くいの位置            / 2
        Dim KUIDep As Single '埋め込み深さ         / 4
        
        Dim Space As String 'Dummy5              / 8 
        '   /    336
    End Structure ''基礎斜め筋
    ''' <summary>
    ''' Element of KABExSTA.KOBH. It has TOSI and start/end PIN strings like SegmentRecord's TOSI,
    ''' LPIN and RPIN, and an Integer Level.
    ''' </summary>
    Public Structure KABExKOBARIH
        Dim FUGO As String   'FUGO(STRING)  /  4
        Dim TORIY As Integer '取り付く梁のY座標 /2
        Dim STX As Integer   'STX(Integer)  /  2
        Dim ENX As Integer   'ENX(INTEGER)  /  2 
        Dim TOSI As String   'TOSHI(STRING) / 40
        Dim SPIN As String   'SPIN          / 10 
        Dim EPIN As String   'EPIN          / 10
        Dim Level As Integer 'Level         /  2　　梁上端からのレベル 
        Dim Danmen As String  '断面の大きさ     /4            
    End Structure
    ''' <summary>
    ''' Element of KABExSTA.MABAH; TORIX, DNY, UPY and YORII are its only numeric fields.
    ''' </summary>
    Public Structure KABExMABASIRAH
        Dim FUGO As String
        Dim TORIX As Integer
        Dim DNY As Integer
        Dim UPY As Integer
        Dim DPIN As String
        Dim UPIN As String
        Dim Angle As String
        Dim YORIT As String
        Dim YORII As Integer
    End Structure
    ''' <summary>
    ''' Element of KABExSTA.SPNX; KABExSPANYH below has identical fields and fills SPNY.
    ''' </summary>
    Public Structure KABExSPANXH
        Dim HEI As String
        Dim STI As String
        Dim ST As Single
        Dim ENI As String
        Dim EN As Single
    End Structure
    Public Structure KABExSPANYH
        Dim HEI As String
        Dim STI As String
        Dim ST As Single
        Dim ENI As String
        Dim EN As Single
    End Structure
    ''' <summary>
    ''' Element of KABExSTA.VBRAH. It holds two integer end points (Xi, Yi and Xj, Yj) and four
    ''' corner pairs, LD, LU, RD and RU, each with x and y.
    ''' </summary>
    Public Structure KABExVBRAH
        Dim FUGO As String
        Dim Xi As Integer
        Dim Yi As Integer
        Dim Xj As Integer
        Dim Yj As Integer
        Dim LDx As Integer
        Dim LDy As Integer
        Dim LUx As Integer
        Dim LUy As Integer
        Dim RDx As Integer
        Dim RDy As Integer
        Dim RUx As Integer
        Dim RUy As Integer
    End Structure
    ''' <summary>
    ''' Element of KKxSTA.Dat.
    ''' </summary>
    Public Structure KAIKO
        Dim SYU As String
        Dim XIT As String
        Dim XSG As String
        Dim XLL As Single
        Dim YIT As String
        Dim YSG As String
        Dim YLL As Single
        Dim WWW As Single
        Dim HHH As Single
    End Structure
    ''' <summary>
    ''' Four steel shape groups: top X (TX), top Y (TY), bottom X (BX) and bottom Y (BY). Each has a
    ''' shape code KEI, the Single dimensions HH, BB, TW and TF, and a material string MM. The KT
    ''' and KB fields repeat a W and F pair for each axis.
    ''' </summary>
    Public Structure SCxDANMEN
        Dim FUGO As String　'名称                    /10
        Dim Type As String
        Dim TPat As String    '柱パターン            / 2
        Dim TXKEI As String   '上面Ｘ鉄骨形状       /2
        Dim TXHH As Single    '上面Ｘ鉄骨せい       / 4
        Dim TXBB As Single    '上面Ｘ鉄骨巾             / 4
        Dim TXTW As Single    '上面ｘ板厚Ｗ             / 4
        Dim TXTF As Single    '上面ｘ板厚Ｆ             / 4
        Dim TXMM As String   '上面ｘ鋼種　              / 4
        Dim TYKEI As String   '上面Ｙ鉄骨形状       / 2
        Dim TYHH As Single    '上面Ｙ鉄骨せい       / 4
        Dim TYBB As Single    '上面Ｙ鉄骨巾             / 4
        Dim TYTW As Single    '上面ｙ板厚Ｗ             / 4
        Dim TYTF As Single    '上面ｙ板厚Ｆ             / 4
        Dim TYMM As String   '上面ｙ鋼種　　　            / 4
        Dim BPAT As String   '下面パターン                / 4
        Dim BXKEI As String   '下面Ｘ鉄骨形状       / 2
        Dim BXHH As Single    '下面Ｘ鉄骨せい       / 4
        Dim BXBB As Single    '下面Ｘ鉄骨巾             / 4
        Dim BXTW As Single    '下面ｘ板厚Ｗ             / 4
        Dim BXTF As Single    '下面ｘ板厚Ｆ             / 4
        Dim BXMM As String   '下面ｘ鋼種　　             / 4
        Dim BYKEI As String   '下面Ｙ鉄骨形状       / 2
        Dim BYHH As Single   '下面Ｙ鉄骨せい        / 4
        Dim BYBB As Single    '下面Ｙ鉄骨巾             / 4
        Dim BYTW As Single    '下面ｙ板厚Ｗ             / 4
        Dim BYTF As Single    '下面ｙ板厚Ｆ             / 4
        Dim BYMM As String   '下面ｙ鋼種　　　            / 4
        Dim TOSI As String
        Dim KTWX As Single
        Dim KTFX As Single
        Dim KTWY As Single
        Dim KTFY As Single
        Dim KBWX As Single
        Dim KBFX As Single
        Dim KBWY As Single
        Dim KBFY As Single
        Dim XRR As Single
        Dim YRR As Single
        Dim CFT As String '面内補剛材
        Dim FileVersion As Integer
        Dim Space As String 'Dummy               / 2*18
        '   /   150
    End Structure
    ''' <summary>
    ''' Left, centre and right groups (L, C and R) each repeat a shape code TP, the four dimensions
    ''' HH, BB, TW and TF, and a material MM. LLL/RLL, the E1/E2 pairs, the RR values and LLL2/RLL2
    ''' then follow for each position.
    ''' </summary>
    Public Structure SGxSTA
        Dim FUGO As String  '           / 10
        Dim Type As String  '       / 4
        Dim LTP As String '           / 4
        Dim LHH As Single '            / 4
        Dim LBB As Single '            / 4
        Dim LTW As Single '            / 4
        Dim LTF As Single '            / 4
        Dim LMM As String '            / 4
        Dim CTP As String '           / 4
        Dim CHH As Single '            / 4
        Dim CBB As Single  '            / 4
        Dim CTW As Single '            / 4
        Dim CTF As Single '            / 4
        Dim CMM As String  '            / 4 
        Dim RTP As String  '           / 4
        Dim RHH As Single  '            / 4
        Dim RBB As Single  '            / 4
        Dim RTW As Single '             / 4
        Dim RTF As Single  '            / 4
        Dim RMM As String '             / 4
        Dim DMY As String 'Dummy1    
        Dim LLL As Single '4
        Dim RLL As Single '4
        Dim LE1 As Single '4
        Dim LE2 As Single '4
        Dim CE1 As Single '4
        Dim CE2 As Single  '4
        Dim RE1 As Single    '4
        Dim RE2 As Single '4
        Dim LRR As Single  '/ 4
        Dim CRR As Single  '/ 4
        Dim RRR As Single '/ 4
        Dim Space As String '/ 20   
        Dim LLL2 As Single　'            / 4
        Dim RLL2 As Single　'            / 4
    End Structure
    ''' <summary>
    ''' Element of SLxSTA.HAI1 and HAI2: two size strings and a pitch.
    ''' </summary>
    Public Structure SLHAIKIN
        Dim KEI1 As String  '径１　                  / 4
        Dim KEI2 As String  '径２ 　                 / 4
        Dim PITCH As Single  'ピッチ                  / 4
    End Structure
    ''' <summary>
    ''' A standalone record with no arrays; LHO/LBD/LTD and RHO/RBD/RTD form matching left and right
    ''' string triples.
    ''' </summary>
    Public Structure VBRAxSTA
        Dim FUGO As String
        Dim Pat As String
        Dim LL1 As Single
        Dim LL2 As Single
        Dim KEI As String
        Dim PP1 As Single
        Dim PP2 As Single
        Dim PP3 As Single
        Dim PP4 As Single
        Dim PP5 As Single
        Dim MAT As String
        Dim LHO As String
        Dim LBD As String
        Dim LTD As String
        Dim RHO As String
        Dim RBD As String
        Dim RTD As String
        Dim BKEI As Integer
        Dim BGYO As Integer
        Dim BRET As Integer
        Dim Space As String
    End Structure
    ''' <summary>
    ''' Same fields as SLHAIKIN and WHAIKIN, declared as a separate type for VOIDxSTA's UH and DH
    ''' fields.
    ''' </summary>
    Public Structure VOIDHHAIKIN
        Dim KEI1 As String  '径１
        Dim KEI2 As String  '径２
        Dim PITCH As Single  'ピッチ
    End Structure
    ''' <summary>
    ''' Two count-and-size pairs, used for the US and DS fields of VOIDxSTA.
    ''' </summary>
    Public Structure VOIDSHAIKIN
        Dim NUM1 As Integer
        Dim KEI1 As String
        Dim NUM2 As Integer
        Dim KEI2 As String
    End Structure
    ''' <summary>
    ''' Element of both WWxSTA.HAI and BWxSTA.HAI.
    ''' </summary>
    Public Structure WHAIKIN '/12
        Dim KEI1 As String  '径１
        Dim KEI2 As String  '径２
        Dim PITCH As Single  'ピッチ
    End Structure
    ''' <summary>
    ''' Element of MemberRecord.BRAH. It has an i end (Xi, Yi with Slvl, Sdx, Sdy and SPIN) and a j
    ''' end (Xj, Yj with Elvl, Edx, Edy and EPIN), plus a section size string.
    ''' </summary>
    Public Structure YUKAxBRACH
        Dim FUGO As String '  / 10
        Dim Lvl As String '   / 2　　　符号付きだった
        Dim Xi As Integer '   / 4
        Dim Yi As Integer '   / 4
        Dim Slvl As Single '   / 4
        Dim Sdx As Single '   / 4
        Dim Sdy As Single '   / 4
        Dim SPIN As String '  / 10
        Dim Xj As Integer '   / 4
        Dim Yj As Integer '   / 4
        Dim Elvl As Single '   / 4
        Dim Edx As Single '   / 4
        Dim Edy As Single '   / 4
        Dim EPIN As String '  / 10
        Dim Danmen As String '  /8　　断面の大きさ
        '       /   56
    End Structure
    ''' <summary>
    ''' Element of MemberRecord.KABH; it shares the TORI/TORIS and Yori fields with SegmentRecord.
    ''' </summary>
    Public Structure YUKAxKABEH '/ 34
        Dim FUGO As String
        Dim TORI As String '名称　　               　 / 2
        Dim TORIS As Integer '2
        Dim STJ As Integer 'STJ(Integer)'         / 4
        Dim STI As Integer 'STI(CHAR)'           / 2 
        Dim LENG As Integer 'LENG(CHAR)'          / 4　' "S"開始端 "E"終了端 "M"中間 "N"なし
        Dim Yori As String ' "S"開始端 "E"終了端 "M"中間 "N"なし　　                      / 2　　符号付きはYORIだった
        Dim LW As Integer 'LW(Integer)'            / 4
        Dim RW As Integer 'RW(INTEGER)            / 2 
    End Structure
    ''' <summary>
    ''' Element of MemberRecord.KOBH. It has Integer STJ and ENJ, left and right PIN strings, widths
    ''' LW, DW, RW and UW, and two end groups: LDS with LDx and LDy, and RDS with RDx and RDy.
    ''' </summary>
    Public Structure SegmentRecord
        Dim FUGO As String  '     / 4
        Dim TORI As String  '     / 4
        Dim TORIS As Integer '   / 2
        Dim STJ As Integer   '    / 2
        Dim ENJ As Integer   '    / 2
        Dim TOSI As String   '     / 40
        Dim LPIN As String   '     / 10　　左PIN
        Dim RPIN As String   '     / 10　　右PIN
        Dim Level As Integer   '     / 10　　符号付き
        Dim Yori As Integer '2        /2  2 符号付きだった
        Dim LW As Integer    '/2
        Dim DW As Integer    '/2
        Dim RW As Integer    '/2
        Dim UW As Integer    '/2
        Dim LDS As String   '     / 2 TとRだったのを記号化
        Dim LDx As Integer    '     / 2
        Dim LDy As Integer    '     / 2
        Dim RDS As String   '     / 2　
        Dim RDx As Integer    '     / 2
        Dim RDy As Integer    '     / 2 '132
    End Structure
    ''' <summary>
    ''' Element of MemberRecord.SLBH; Level, UW and DW are its Integer fields.
    ''' </summary>
    Public Structure YUKAxSLABH
        Dim FUGO As String    '     / 4
        Dim HN As Integer '        / 2
        Dim Typ As String  '      / 4
        Dim SYU As String　'      / 4
        Dim Level As Integer '     / 2 '符号付きだった
        Dim UW As Integer    '     / 2
        Dim DW As Integer    '     / 2
    End Structure
    ''' <summary>
    ''' Element of MemberRecord.SpnX. YUKAxSPANYH fills SpnY with the same fields; both add Rr to
    ''' the KABE span layout.
    ''' </summary>
    Public Structure YUKAxSPANXH
        Dim HEI As String
        Dim STI As String
        Dim st As Single
        Dim ENI As String
        Dim EN As Single
        Dim Rr As Single
    End Structure
    Public Structure YUKAxSPANYH
        Dim HEI As String
        Dim STI As String
        Dim st As Single
        Dim ENI As String
        Dim EN As Single
        Dim Rr As Single
    End Structure
End Class
