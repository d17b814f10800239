' Declares the record structures for member placement and related data as nested public
' structures, along with one instance field, WWF, and an empty constructor. The structures hold
' values only: no member sets defaults, sizes arrays or checks ranges. A new instance therefore
' has Nothing for every String and array, 0 for numbers and Chr(0) for Char fields. Many of them
' share field groups with the same names and types, such as the TKai and BKai pair, start and end
' Integer coordinates, offset groups of a Char flag with Single X, Y and Z values, and a trailing
' Space string.
Partial Public Class ScadHAIStructure

    ''' <summary>
    ''' WWF is a public structure field, so assigning it to a local makes a copy. Edits to that copy
    ''' do not reach this instance unless they are assigned back.
    ''' </summary>
    Public WWF As WWxFUKASHI

    ''' <summary>
    ''' The constructor does nothing, so WWF begins with LW and RW at 0 and Space as Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary></summary>
    Public Structure BRACxHAITI

        ''' <summary></summary>
        Public FUGO As String
        ''' <summary></summary>
        Public Lvl As String
        ''' <summary></summary>
        Public STX As Single
        ''' <summary></summary>
        Public STY As Single
        ''' <summary></summary>
        Public STZ As Single
        ''' <summary></summary>
        Public Slvl As Single
        ''' <summary></summary>
        Public Sdx As Single
        ''' <summary></summary>
        Public Sdy As Single
        ''' <summary></summary>
        Public SPIN As String
        ''' <summary></summary>
        Public ENX As Single
        ''' <summary></summary>
        Public ENY As Single
        ''' <summary></summary>
        Public Enz As Single
        ''' <summary></summary>
        Public Elvl As Single
        ''' <summary></summary>
        Public Edx As Single
        ''' <summary></summary>
        Public Edy As Single
        ''' <summary></summary>
        Public EPIN As String
        ''' <summary></summary>
        Public Danmen As String
        ''' <summary></summary>
        Public Space As String
    End Structure 'BRACxHAITI

    ''' <summary></summary>
    Public Structure FCCxHAITI

        ''' <summary></summary>
        Public Fugo As String
        ''' <summary></summary>
        Public Yori As String
        ''' <summary></summary>
        Public YORIX As Single
        ''' <summary></summary>
        Public YORIY As Single
        ''' <summary></summary>
        Public Rotate As Single
        ''' <summary></summary>
        Public KKAI As Integer
        ''' <summary></summary>
        Public KLVL As Single
        ''' <summary></summary>
        Public KLVL2 As Single
        ''' <summary></summary>
        Public Dummy As String
        ''' <summary></summary>
        Public Fks_L As Integer
        ''' <summary></summary>
        Public Fks_D As Integer
        ''' <summary></summary>
        Public Fks_R As Integer
        ''' <summary></summary>
        Public Fks_U As Integer
        ''' <summary></summary>
        Public Fks_M As Integer
        ''' <summary></summary>
        Public Kbr_L As Integer
        ''' <summary></summary>
        Public Kbr_D As Integer
        ''' <summary></summary>
        Public Kbr_R As Integer
        ''' <summary></summary>
        Public Kbr_U As Integer
        ''' <summary></summary>
        Public Kbr_M As Integer
        ''' <summary></summary>
        Public Space As String
    End Structure 'FCCxHAITI

    ''' <summary></summary>
    Public Structure FFxFUKASHI

        ''' <summary></summary>
        Public LW As Integer
        ''' <summary></summary>
        Public DW As Integer
        ''' <summary></summary>
        Public RW As Integer
        ''' <summary></summary>
        Public UW As Integer

        ''' <summary></summary>
        Public LDS As String
        ''' <summary></summary>
        Public LDx As Integer
        ''' <summary></summary>
        Public LDy As Integer
        ''' <summary></summary>
        Public RDS As String
        ''' <summary></summary>
        Public RDx As Integer
        ''' <summary></summary>
        Public RDy As Integer
        ''' <summary></summary>
        Public RUS As String
        ''' <summary></summary>
        Public RUx As Integer
        ''' <summary></summary>
        Public RUy As Integer
        ''' <summary></summary>
        Public LUS As String
        ''' <summary></summary>
        Public LUx As Integer
        ''' <summary></summary>
        Public LUy As Integer

        ''' <summary></summary>
        Public Space As String

    End Structure 'FFxFUKASHI

    ''' <summary></summary>
    Public Structure FFxHAITI

        ' 符号情報
        ''' <summary></summary>
        Public FUGO As String
        ' 基準ライン
        ''' <summary></summary>
        Public Yori As String
        ''' <summary></summary>
        Public YORIX As Single
        ''' <summary></summary>
        Public YORIY As Single
        ''' <summary></summary>
        Public Rotate As Single
        ''' <summary></summary>
        Public JIKU As String
        ''' <summary></summary>
        Public Angle As Single

        ' 所属情報
        ''' <summary></summary>
        Public KKAI As Integer
        ''' <summary></summary>
        Public KLVL As Single

        ''' <summary></summary>
        Public Space As String


    End Structure 'FFxHAITI

    ''' <summary></summary>
    Public Structure FUKASHIxSURYO

        ''' <summary></summary>
        Public KEI As String
        ''' <summary></summary>
        Public num As Integer
        ''' <summary></summary>
        Public LENG As Single
    End Structure 'FUKASHIxSURYO

    ''' <summary></summary>
    Public Structure GGTxHAITI

        '符号情報
        ''' <summary></summary>
        Public Fugo As String
        '配置情報（水平配置部分：X方向）
        ''' <summary></summary>
        Public STX As Integer
        ''' <summary></summary>
        Public STY As Integer
        ''' <summary></summary>
        Public Sdx As Single
        ''' <summary></summary>
        Public Sdy As Single
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer
        ''' <summary></summary>
        Public Edx As Single
        ''' <summary></summary>
        Public Edy As Single

        '所属情報
        ''' <summary></summary>
        Public Level As Integer
        '垂直配置部分：Z方向（１，２端部）
        ''' <summary></summary>
        Public LW As Integer
        ''' <summary></summary>
        Public DW As Integer
        ''' <summary></summary>
        Public RW As Integer
        ''' <summary></summary>
        Public UW As Integer

        '基準位置情報
        ''' <summary></summary>
        Public YORIT As String
        ''' <summary></summary>
        Public YORIS As Single

        'GGT層毎情報<-- 追加
        ' 表示高さ 左
        Public LSUIHEI As Single
        ' 表示高さ 同右
        Public RSUIHEI As Single

        ''' <summary>
        ''' These follow the same Integer pattern as Kbr_L, Kbr_D, Kbr_R and Kbr_U in FCCxHAITI,
        ''' which also has a Kbr_M that this structure lacks.
        ''' </summary>
        Public Kbr_L As Integer
        Public Kbr_D As Integer
        Public Kbr_R As Integer
        Public Kbr_U As Integer

        'グレーチング始端、終端部の垂直・斜め・段数
        Public LteiF As Integer
        ''' <summary>
        ''' RteiF is an Integer like LteiF, and nothing here limits its range.
        ''' </summary>
        Public RteiF As Integer

        Public GS_KEI As Integer 'グレーチング始端部　左位置　斜め段数
        ''' <summary>
        ''' GS_U1 to GS_U3 and GS_D1 to GS_D3 are Strings with no declared length. A default
        ''' instance leaves them Nothing, so calling a String method on an unset one throws
        ''' NullReferenceException.
        ''' </summary>
        Public GS_U1 As String
        Public GS_U2 As String
        Public GS_U3 As String
        Public GS_D1 As String
        Public GS_D2 As String
        Public GS_D3 As String

        ''' <summary>
        ''' GE_KEI through GE_D3 match GS_KEI through GS_D3 one for one in name suffix and type.
        ''' </summary>
        Public GE_KEI As Integer
        Public GE_U1 As String
        Public GE_U2 As String
        Public GE_U3 As String
        Public GE_D1 As String
        Public GE_D2 As String
        Public GE_D3 As String

        '水平位置情報
        ' 継手情報
        ''' <summary></summary>
        Public JOLF As String
        ''' <summary></summary>
        Public JOLL As Single
        ''' <summary></summary>
        Public JORF As String
        ''' <summary></summary>
        Public JORL As Single
        ' 接触部状態　左
        ''' <summary></summary>
        Public PST As String
        ' 接触部状態　右
        ''' <summary></summary>
        Public PEN As String
        ' 処理情報
        ''' <summary></summary>
        Public SYORIT As String
        ''' <summary></summary>
        Public SYORIS As Single

        ' オフセット
        ''' <summary></summary>
        Public SOFSETF As Char
        ''' <summary></summary>
        Public SOFSETZ As Single
        ''' <summary></summary>
        Public EOFSETF As Char
        ''' <summary></summary>
        Public EOFSETZ As Single

        ' 文字付き情報
        ''' <summary></summary>
        Public ATTXY As Char
        ''' <summary></summary>
        Public ATTNO As Integer

        'グレーチングの始端と終端のカット入力
        ''' <summary></summary>
        Public SCUTOFF As Single
        ''' <summary></summary>
        Public ECUTOFF As Single

        'グレーチング始端内外判別　
        ''' <summary></summary>
        Public SOutIn As Char
        'グレーチング終端内外判別　
        ''' <summary></summary>
        Public EOutIn As Char
        ' 予備
        ''' <summary></summary>
        Public Space As String
    End Structure 'GGTxHAITI
    ''' <summary></summary>
    Public Structure HBRAxHAITI

        ''' <summary></summary>
        Public Fugo As String
        ''' <summary></summary>
        Public Lvl As String
        ''' <summary></summary>
        Public STX As Integer
        ''' <summary></summary>
        Public STY As Integer
        ''' <summary></summary>
        Public Slvl As Single
        ''' <summary></summary>
        Public Sdx As Single
        ''' <summary></summary>
        Public Sdy As Single
        ''' <summary></summary>
        Public SPIN As String
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer
        ''' <summary></summary>
        Public Elvl As Single
        ''' <summary></summary>
        Public Edx As Single
        ''' <summary></summary>
        Public Edy As Single
        ''' <summary></summary>
        Public EPIN As String
        ''' <summary></summary>
        Public Danmen As String
        ''' <summary></summary>
        Public SKAI As Integer
        ''' <summary></summary>
        Public EKAI As Integer
        ''' <summary></summary>
        Public ATTXY As Char
        ''' <summary></summary>
        Public ATTNO As Integer
        ''' <summary></summary>
        Public Sstrch As Single
        ''' <summary></summary>
        Public Estrch As Single
        ''' <summary></summary>
        Public Space As String
    End Structure 'HBRAxHAITI

    'KABExHAITI構造体
    ''' <summary></summary>
    Public Structure KABExHAITI
        ''' <summary></summary>
        Public FUGO As String
        ''' <summary></summary>
        Public Xi As Integer
        ''' <summary></summary>
        Public Yi As Integer
        ''' <summary></summary>
        Public Xj As Integer
        ''' <summary></summary>
        Public Yj As Integer
        ''' <summary></summary>
        Public YORIT As String
        ''' <summary></summary>
        Public YORII As Single
        ''' <summary></summary>
        Public LRT As String
        ''' <summary></summary>
        Public LRI As Single
        ''' <summary></summary>
        Public DWT As String
        ''' <summary></summary>
        Public DWI As Single
        ''' <summary></summary>
        Public UPT As String
        ''' <summary></summary>
        Public UPI As Single
        ''' <summary></summary>
        Public Space As String
    End Structure 'KABExHAITI

    'KOBAx項目構造体（小梁符号用配置構造体)
    ''' <summary></summary>
    Public Structure KOBAxHAITI
        ' 符号情報
        ''' <summary></summary>
        Public FUGO As String

        ' 配置情報（水平配置部分：X方向）
        ''' <summary></summary>
        Public STX As Integer
        ''' <summary></summary>
        Public STY As Integer
        ''' <summary></summary>
        Public Sdx As Single
        ''' <summary></summary>
        Public Sdy As Single
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer
        ''' <summary></summary>
        Public Edx As Single
        ''' <summary></summary>
        Public Edy As Single

        ' 所属情報

        '垂直配置部分：Z方向（１，２端部）
        ''' <summary></summary>
        Public Level As Integer
        ''' <summary></summary>
        Public LW As Integer
        ''' <summary></summary>
        Public DW As Integer
        ''' <summary></summary>
        Public RW As Integer
        ''' <summary></summary>
        Public UW As Integer

        ' 左位置情報
        ''' <summary></summary>
        Public LDS As String
        ''' <summary></summary>
        Public LDx As Integer
        ''' <summary></summary>
        Public LDy As Integer
        ' 右位置情報
        ''' <summary></summary>
        Public RDS As String
        ''' <summary></summary>
        Public RDx As Integer
        ''' <summary></summary>
        Public RDy As Integer

        ' 基準位置情報
        ''' <summary></summary>
        Public YORIT As String
        ''' <summary></summary>
        Public YORIS As Single

        '横補剛材インフォメーション Add Start 2009/10/16
        ''' <summary></summary>
        Public SIGL As Char
        ''' <summary></summary>
        Public SIGR As Char
        'Add End

        ' オフセット
        ''' <summary></summary>
        Public SOFSETF As Char
        ''' <summary></summary>
        Public SOFSETX As Single
        ''' <summary></summary>
        Public SOFSETY As Single
        ''' <summary></summary>
        Public SOFSETZ As Single
        ''' <summary></summary>
        Public EOFSETF As Char
        ''' <summary></summary>
        Public EOFSETX As Single
        ''' <summary></summary>
        Public EOFSETY As Single
        ''' <summary></summary>
        Public EOFSETZ As Single

        ''' <summary></summary>
        Public Space As String
    End Structure 'KOBAxHAITI

    ''' <summary></summary>
    Public Structure KORECxHAITI
        ''' <summary></summary>
        Public RecNum As Integer
        ''' <summary></summary>
        Public HeadRec As Long
    End Structure 'KORECxHAITI

    ''' <summary></summary>
    Public Structure PPxHAITI
        ' 符号情報
        Public FUGO As String

        ' 配置情報（水平配置部分：X方向）
        Public STX As Integer
        ''' <summary>
        ''' STX and STY are Integers, while the YORIX, YORIY and Angle values below are Singles.
        ''' </summary>
        Public STY As Integer

        Public YORIX As Single
        Public YORIY As Single
        ''' <summary>
        ''' Angle is a plain Single, and nothing here enforces a range on it.
        ''' </summary>
        Public Angle As Single

        ''' <summary>
        ''' PUP and PDW are Strings and default to Nothing.
        ''' </summary>
        Public PUP As String
        Public PDW As String

        ''' <summary>
        ''' The TKai and BKai Integer pair also appears in RCxHAITI, SCxHAITI, VBRAxHAITI,
        ''' VvtHaiEntry, WWTxHAITI, WWxHAITI and XWxHAITI.
        ''' </summary>
        Public TKai As Integer
        Public BKai As Integer

        ''' <summary>
        ''' The TOFSET group is a Char flag followed by X, Y and Z Singles. A default flag is
        ''' Chr(0), not a space or a letter.
        ''' </summary>
        Public TOFSETF As Char
        Public TOFSETX As Single
        Public TOFSETY As Single
        Public TOFSETZ As Single
        ''' <summary>
        ''' The BOFSET group repeats the shape of the TOFSET group. RCxHAITI and SCxHAITI use the
        ''' same two groups.
        ''' </summary>
        Public BOFSETF As Char
        Public BOFSETX As Single
        Public BOFSETY As Single
        Public BOFSETZ As Single

        ''' <summary>
        ''' This is the last field of the structure, and no length is declared for it.
        ''' </summary>
        Public Space As String
    End Structure 'PPxHAITI

    ''' <summary></summary>
    Public Structure RCxFUKASHI

        ''' <summary></summary>
        Public LW As Integer
        ''' <summary></summary>
        Public DW As Integer
        ''' <summary></summary>
        Public RW As Integer
        ''' <summary></summary>
        Public UW As Integer

        '左位置情報
        ''' <summary></summary>
        Public LDS As String
        ''' <summary></summary>
        Public LDx As Integer
        ''' <summary></summary>
        Public LDy As Integer
        '右位置情報
        ''' <summary></summary>
        Public RDS As String
        ''' <summary></summary>
        Public RDx As Integer
        ''' <summary></summary>
        Public RDy As Integer
        '右上位置情報
        ''' <summary></summary>
        Public RUS As String
        ''' <summary></summary>
        Public RUx As Integer
        ''' <summary></summary>
        Public RUy As Integer
        '左上位置情報
        ''' <summary></summary>
        Public LUS As String
        ''' <summary></summary>
        Public LUx As Integer
        ''' <summary></summary>
        Public LUy As Integer

        'CR中銀構造用 Add Start 2010 04 22
        ' 主筋位置情報
        ''' <summary></summary>
        Public MW As Integer

        ''' <summary></summary>
        Public TekM() As FUKASHIxSURYO
        ''' <summary></summary>
        Public TekS() As FUKASHIxSURYO
        'Add End
        ''' <summary></summary>
        Public Space As String

    End Structure 'RCxFUKASHI

    ''' <summary></summary>
    Public Structure RCxHAITI
        ''' <summary></summary>
        Public FUGO As String
        ''' <summary></summary>
        Public YORI As String
        ''' <summary></summary>
        Public TYORIX As Single
        ''' <summary></summary>
        Public TYORIY As Single
        ''' <summary></summary>
        Public BYORIX As Single
        ''' <summary></summary>
        Public BYORIY As Single '05.9.2 追加
        ''' <summary></summary>
        Public SYUTENI As String
        ''' <summary></summary>
        Public SYUTENT As String
        ''' <summary></summary>
        Public Angle As Single
        ''' <summary></summary>
        Public TKai As Integer
        ''' <summary></summary>
        Public BKai As Integer

        ''' <summary></summary>
        Public TOFSETF As Char
        ''' <summary></summary>
        Public TOFSETX As Single
        ''' <summary></summary>
        Public TOFSETY As Single
        ''' <summary></summary>
        Public TOFSETZ As Single
        ''' <summary></summary>
        Public BOFSETF As Char
        ''' <summary></summary>
        Public BOFSETX As Single
        ''' <summary></summary>
        Public BOFSETY As Single
        ''' <summary></summary>
        Public BOFSETZ As Single

        'RC配筋情報用
        ''' <summary></summary>
        Public Space As String

    End Structure 'RCxHAITI

    ''' <summary></summary>
    Public Structure RGxFUKASHI

        ''' <summary></summary>
        Public LW As Integer
        ''' <summary></summary>
        Public DW As Integer
        ''' <summary></summary>
        Public RW As Integer
        ''' <summary></summary>
        Public UW As Integer

        '左位置情報
        ''' <summary></summary>
        Public LDS As String
        ''' <summary></summary>
        Public LDx As Integer
        ''' <summary></summary>
        Public LDy As Integer
        '右位置情報
        ''' <summary></summary>
        Public RDS As String
        ''' <summary></summary>
        Public RDx As Integer
        ''' <summary></summary>
        Public RDy As Integer
        '右上位置情報
        ''' <summary></summary>
        Public RUS As String
        ''' <summary></summary>
        Public RUx As Integer
        ''' <summary></summary>
        Public RUy As Integer
        '左上位置情報
        ''' <summary></summary>
        Public LUS As String
        ''' <summary></summary>
        Public LUx As Integer
        ''' <summary></summary>
        Public LUy As Integer

        ' 主筋位置情報
        ''' <summary></summary>
        Public TekM() As FUKASHIxSURYO
        ''' <summary></summary>
        Public TekS() As FUKASHIxSURYO
        ''' <summary></summary>
        Public TekH As FUKASHIxSURYO

        ' 予備（Version3.0以後のｻｲｽﾞ変更をしない為）
        ''' <summary></summary>
        Public Space As String

    End Structure 'RGxFUKASHI

    ''' <summary> RAxxxHAITI構造体（梁符号用配置構造体)</summary>
    Public Structure RGxHAITI
        ' 符号情報
        Public FUGO As String

        ' 配置情報（水平配置部分：X方向）
        ' 継手情報
        Public YORIT As String
        ''' <summary>
        ''' The pair of YORIT as a String and YORIS as a Single also appears in GGTxHAITI,
        ''' KOBAxHAITI, WWTxHAITI, WWxHAITI and XWxHAITI.
        ''' </summary>
        Public YORIS As Single
        ' 表示高さ 左
        Public LSUIHEI As Single
        ' 表示高さ 同右
        Public RSUIHEI As Single

        ' 基準位置情報
        Public Level As Single


        '符号配置情報１
        Public STLCR As String
        ''' <summary>
        ''' Each end is a String followed by two Integers: STLCR, STX and STY for one end, and
        ''' ENLCR, ENX and ENY for the other.
        ''' </summary>
        Public STX As Integer
        Public STY As Integer
        '符号配置情報２
        Public ENLCR As String '021211
        Public ENX As Integer
        Public ENY As Integer
        ' 面内角度
        Public DELNG As Single
        ' 角度（上段）
        Public DESIN As Single
        ''' <summary>
        ''' DELNG, DESIN and DEATU are Singles and appear with the same names in SGxHAITI.
        ''' </summary>
        Public DEATU As Single

        ' オフセット
        Public SOFSETF As Char
        ''' <summary>
        ''' SOFSETF comes before its X, Y and Z Singles and, being a Char, reads Chr(0) when never
        ''' set.
        ''' </summary>
        Public SOFSETX As Single
        Public SOFSETY As Single
        Public SOFSETZ As Single
        ''' <summary>
        ''' The EOFSET group repeats the SOFSET group field for field. KOBAxHAITI has the same eight
        ''' fields.
        ''' </summary>
        Public EOFSETF As Char
        Public EOFSETX As Single
        Public EOFSETY As Single
        Public EOFSETZ As Single
        'RGTのカットオフ情報の項目追加
        Public SCUTOFF As Single
        Public ECUTOFF As Single
        Public SOutIn As Char
        Public EOutIn As Char

        ''' <summary>
        ''' This trailing String holds Nothing in a default instance.
        ''' </summary>
        Public Space As String
    End Structure 'RGxHAITI

    ''' <summary>
    ''' SCxHAITI has no Integer start or end coordinates. Its position fields are Singles, with the
    ''' String fields FXLCR and FYLCR placed beside FXYORI and FYYORI.
    ''' </summary>
    Public Structure SCxHAITI
        Public FUGO As String
        '(XY座標)  
        Public WXYORI As Single
        Public WYYORI As Single
        '(左中上下)
        Public FXLCR As String
        Public FXYORI As Single
        Public FYLCR As String
        Public FYYORI As Single
        Public XANGLE As Single

        Public YANGLE As Single

        '所属情報
        Public TKai As Integer
        Public BKai As Integer

        Public TOFSETF As Char
        Public TOFSETX As Single
        Public TOFSETY As Single
        Public TOFSETZ As Single
        Public BOFSETF As Char
        Public BOFSETX As Single
        Public BOFSETY As Single
        Public BOFSETZ As Single

        Public Space As String

    End Structure 'SCxHAITI

    'SCxJOINT構造体（柱符号接続情報）
    ''' <summary></summary>
    Public Structure SCxJOINT

        ''' <summary></summary>
        Public JOIF As String
        ''' <summary></summary>
        Public JOIL As Single
        ''' <summary></summary>
        Public SIGU As String
        ''' <summary></summary>
        Public SIGD As String
        ''' <summary></summary>
        Public Space As String

    End Structure 'SCxJOINT
    '上記追加 20/05/22

    'SGxHAITI構造体（小梁符号用配置構造体)
    ''' <summary></summary>
    Public Structure SGxHAITI

        ''' <summary>
        ''' From LSUIHEI onward, the fields match RGxHAITI in name, type and order. Before that
        ''' point, SGxHAITI has Osae and a Single YORI where RGxHAITI has the pair of YORIT and
        ''' YORIS.
        ''' </summary>
        Public FUGO As String
        Public Osae As String
        ' 配置情報（水平配置部分：X方向）
        Public YORI As Single

        ' 表示高さ 左
        Public LSUIHEI As Single
        ' 表示高さ 同右
        Public RSUIHEI As Single

        ' 基準位置情報
        Public Level As Single


        '符号配置情報１
        Public STLCR As String
        Public STX As Integer
        Public STY As Integer
        '符号配置情報２
        Public ENLCR As String
        Public ENX As Integer
        Public ENY As Integer
        ' 面内角度
        Public DELNG As Single
        ' 角度（上段）
        Public DESIN As Single
        Public DEATU As Single

        ' オフセット
        Public SOFSETF As Char
        Public SOFSETX As Single
        Public SOFSETY As Single
        Public SOFSETZ As Single
        Public EOFSETF As Char
        Public EOFSETX As Single
        Public EOFSETY As Single
        Public EOFSETZ As Single
        'カットオフ情報追加
        Public SCUTOFF As Single
        Public ECUTOFF As Single

        ''' <summary>
        ''' SOutIn and EOutIn are Chars, so an unset value is Chr(0).
        ''' </summary>
        Public SOutIn As Char
        Public EOutIn As Char

        'SGT配置情報の追加項目
        Public Space As String

    End Structure  'SGxHAITI

    'SGxJOINT構造体（小梁符号接続情報）
    ''' <summary></summary>
    Public Structure SGxJOINT

        ''' <summary></summary>
        Public JOLF As String
        ''' <summary></summary>
        Public JOLL As Single
        ''' <summary></summary>
        Public JORF As String
        ''' <summary></summary>
        Public JORL As Single

        ''' <summary></summary>
        Public SIGL As String
        ''' <summary></summary>
        Public SIGR As String

    End Structure 'SGxJOINT
    '上記追加 20/05/22

    'SLABxPOINTの構造体（１座標情報）
    ''' <summary></summary>
    Public Structure SLABxPOINT
        ''' <summary></summary>
        Public Tx As Integer
        ''' <summary></summary>
        Public Ty As Integer
        ''' <summary></summary>
        Public DX As Single
        ''' <summary></summary>
        Public DY As Single
    End Structure 'SLABxPOINT

    ''' <summary></summary>
    Public Structure VBRAxHAITI
        ''' <summary></summary>
        Public FUGO As String

        ''' <summary></summary>
        Public STX As Integer
        ''' <summary></summary>
        Public STY As Integer
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer

        ''' <summary></summary>
        Public DX1 As Single
        ''' <summary></summary>
        Public DY1 As Single
        ''' <summary></summary>
        Public DX2 As Single
        ''' <summary></summary>
        Public DY2 As Single
        ''' <summary></summary>
        Public DX3 As Single
        ''' <summary></summary>
        Public DY3 As Single
        ''' <summary></summary>
        Public DX4 As Single
        ''' <summary></summary>
        Public DY4 As Single

        ''' <summary></summary>
        Public YY1 As Single
        ''' <summary></summary>
        Public YY2 As Single
        ''' <summary></summary>
        Public YY3 As Single
        ''' <summary></summary>
        Public YY4 As Single

        ''' <summary>
        ''' VvtHaiEntry repeats every VBRAxHAITI field in the same order and adds ATTXY and ATTNO
        ''' before Space.
        ''' </summary>
        Public TKai As Integer
        Public BKai As Integer

        '予備領域の追加項目

        Public Space As String
    End Structure 'VBRAxHAITI

    ''' <summary></summary>
    Public Structure VvtHaiEntry
        ''' <summary></summary>
        Public Fugo As String
        '配置情報（水平配置部分：X方向）
        ''' <summary>開始位置Ｘ座標</summary>
        Public STX As Integer
        ''' <summary>開始位置Ｙ座標</summary>
        Public STY As Integer
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer

        ''' <summary></summary>
        Public DX1 As Single
        ''' <summary></summary>
        Public DY1 As Single
        ''' <summary></summary>
        Public DX2 As Single
        ''' <summary></summary>
        Public DY2 As Single
        ''' <summary></summary>
        Public DX3 As Single
        ''' <summary></summary>
        Public DY3 As Single
        ''' <summary></summary>
        Public DX4 As Single
        ''' <summary></summary>
        Public DY4 As Single
        ''' <summary></summary>
        Public YY1 As Single
        ''' <summary></summary>
        Public YY2 As Single
        ''' <summary></summary>
        Public YY3 As Single
        ''' <summary></summary>
        Public YY4 As Single
        ''' <summary></summary>
        Public TKai As Integer
        ''' <summary></summary>
        Public BKai As Integer
        ''' <summary></summary>
        Public ATTXY As Char
        ''' <summary></summary>
        Public ATTNO As Integer
        ''' <summary></summary>
        Public Space As String
    End Structure 'VvtHaiEntry

    ''' <summary></summary>
    Public Structure WWTxHAITI
        ''' <summary></summary>
        Public WFUGO As String
        ''' <summary></summary>
        Public KFUGO As String
        ''' <summary></summary>
        Public STX As Integer
        ''' <summary></summary>
        Public STY As Integer
        ''' <summary></summary>
        Public STXP As Single
        ''' <summary></summary>
        Public STYP As Single
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer
        ''' <summary></summary>
        Public ENXP As Single
        ''' <summary></summary>
        Public ENYP As Single
        ''' <summary></summary>
        Public YORIT As String
        ''' <summary></summary>
        Public YORIS As Single
        ''' <summary></summary>
        Public PartFlag As String
        ''' <summary></summary>
        Public LSODEITI As String
        ''' <summary></summary>
        Public LSODEDE As Single
        ''' <summary></summary>
        Public RSODEITI As String
        ''' <summary></summary>
        Public RSODEDE As Single
        ''' <summary></summary>
        Public KOSIITI As String
        ''' <summary></summary>
        Public KOSIDE As Single
        ''' <summary></summary>
        Public TAREITI As String
        ''' <summary></summary>
        Public TAREDE As Single
        ''' <summary></summary>
        Public LW As Integer
        ''' <summary></summary>
        Public RW As Integer
        ''' <summary></summary>
        Public UFlag As Integer
        ''' <summary></summary>
        Public DFlag As Integer
        ''' <summary></summary>
        Public LFlag As Integer
        ''' <summary></summary>
        Public LITI As Integer
        ''' <summary></summary>
        Public RFlag As Integer
        ''' <summary></summary>
        Public RITI As Integer
        ''' <summary></summary>
        Public KOSIHF As Char
        ''' <summary></summary>
        Public KOSIHS As Single
        ''' <summary></summary>
        Public KOSIHE As Single
        ''' <summary></summary>
        Public TAREHF As Char
        ''' <summary></summary>
        Public TAREHS As Single
        ''' <summary></summary>
        Public TAREHE As Single
        ''' <summary></summary>
        Public TKai As Integer
        ''' <summary></summary>
        Public BKai As Integer

        ' Add Start 2010 08 GL対応
        ''' <summary></summary>
        Public LDOFSETF As Char
        ''' <summary></summary>
        Public LDOFSETX As Single
        ''' <summary></summary>
        Public LDOFSETY As Single
        ''' <summary></summary>
        Public LDOFSETZ As Single
        ''' <summary></summary>
        Public RDOFSETF As Char
        ''' <summary></summary>
        Public RDOFSETX As Single
        ''' <summary></summary>
        Public RDOFSETY As Single
        ''' <summary></summary>
        Public RDOFSETZ As Single
        ''' <summary></summary>
        Public LUOFSETF As Char
        ''' <summary></summary>
        Public LUOFSETX As Single
        ''' <summary></summary>
        Public LUOFSETY As Single
        ''' <summary></summary>
        Public LUOFSETZ As Single
        ''' <summary></summary>
        Public RUOFSETF As Char
        ''' <summary></summary>
        Public RUOFSETX As Single
        ''' <summary></summary>
        Public RUOFSETY As Single
        ''' <summary></summary>
        Public RUOFSETZ As Single
        ' Add End
        ''' <summary></summary>
        Public ATTXY As Char
        ''' <summary></summary>
        Public ATTNO As Integer
        ' Add Start 2009 11 09
        Public Space As String

    End Structure 'WWTxHAITI

    ''' <summary></summary>
    Public Structure WWxFUKASHI
        ''' <summary></summary>
        Public LW As Integer
        ''' <summary></summary>
        Public RW As Integer

        ''' <summary>
        ''' Together with the Integers LW and RW, this String makes up all of WWxFUKASHI, which is
        ''' the type of the WWF field.
        ''' </summary>
        Public Space As String

    End Structure 'WWxFUKASHI

    ''' <summary></summary>
    Public Structure WWxHAITI
        ''' <summary></summary>
        Public WFUGO As String
        ''' <summary></summary>
        Public KFUGO As String
        ''' <summary></summary>
        Public YORIT As String
        ''' <summary></summary>
        Public YORIS As Single
        ''' <summary></summary>
        Public DMY1 As String
        ''' <summary></summary>
        Public STX As Integer
        ''' <summary></summary>
        Public STY As Integer
        ''' <summary></summary>
        Public DMY2 As String
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer
        ''' <summary></summary>
        Public DELNG As Single
        ''' <summary></summary>
        Public PartFlag As String
        ''' <summary></summary>
        Public LSODEITI As String
        ''' <summary></summary>
        Public LSODEDE As Single
        ''' <summary></summary>
        Public RSODEITI As String
        ''' <summary></summary>
        Public RSODEDE As Single
        ''' <summary></summary>
        Public KOSIITI As String
        ''' <summary></summary>
        Public KOSIDE As Single
        ''' <summary></summary>
        Public TAREITI As String
        ''' <summary></summary>
        Public TAREDE As Single
        ''' <summary></summary>
        Public KOSIHF As Char
        ''' <summary></summary>
        Public KOSIHS As Single
        ''' <summary></summary>
        Public KOSIHE As Single
        ''' <summary></summary>
        Public TAREHF As Char
        ''' <summary></summary>
        Public TAREHS As Single
        ''' <summary></summary>
        Public TAREHE As Single
        ''' <summary></summary>
        Public TKai As Integer
        ''' <summary></summary>
        Public BKai As Integer
        ' Add Start 2010 08 GL対応S
        ''' <summary></summary>
        Public LDOFSETF As Char
        ''' <summary></summary>
        Public LDOFSETX As Single
        ''' <summary></summary>
        Public LDOFSETY As Single
        ''' <summary></summary>
        Public LDOFSETZ As Single
        ''' <summary></summary>
        Public RDOFSETF As Char
        ''' <summary></summary>
        Public RDOFSETX As Single
        ''' <summary></summary>
        Public RDOFSETY As Single
        ''' <summary></summary>
        Public RDOFSETZ As Single
        ''' <summary></summary>
        Public LUOFSETF As Char
        ''' <summary></summary>
        Public LUOFSETX As Single
        ''' <summary></summary>
        Public LUOFSETY As Single
        ''' <summary></summary>
        Public LUOFSETZ As Single
        ''' <summary></summary>
        Public RUOFSETF As Char
        ''' <summary></summary>
        Public RUOFSETX As Single
        ''' <summary></summary>
        Public RUOFSETY As Single
        ''' <summary></summary>
        Public RUOFSETZ As Single
        ' Add End
        ''' <summary></summary>
        Public Space As String

    End Structure 'WWxHAITI

    ''' <summary></summary>
    Public Structure XWxHAITI
        ''' <summary></summary>
        Public WFUGO As String
        ''' <summary></summary>
        Public KFUGO As String
        ' Add Start 2010 04 22
        ''' <summary></summary>
        Public STX As Integer
        ''' <summary></summary>
        Public STY As Integer
        ''' <summary></summary>
        Public STXP As Single
        ''' <summary></summary>
        Public STYP As Single
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer
        ''' <summary></summary>
        Public ENXP As Single
        ''' <summary></summary>
        Public ENYP As Single
        ' Add End
        ''' <summary></summary>
        Public LW As Integer
        ''' <summary></summary>
        Public RW As Integer
        ''' <summary></summary>
        Public DWITI As String
        ''' <summary></summary>
        Public DW As Single
        ''' <summary></summary>
        Public UWITI As String
        ''' <summary></summary>
        Public UW As Single
        ''' <summary></summary>
        Public YORIT As String
        ''' <summary></summary>
        Public YORIS As Single
        ' Add start 2009 10 23
        ''' <summary></summary>
        Public KOSIHF As Char
        ''' <summary></summary>
        Public KOSIHS As Single
        ''' <summary></summary>
        Public KOSIHE As Single
        ''' <summary></summary>
        Public TAREHF As Char
        ''' <summary></summary>
        Public TAREHS As Single
        ''' <summary></summary>
        Public TAREHE As Single
        ' Add end
        ''' <summary></summary>
        Public TKai As Integer
        ''' <summary></summary>
        Public BKai As Integer
        ' Add Start 2010 08 GL対応S
        ''' <summary></summary>
        Public LDOFSETF As Char
        ''' <summary></summary>
        Public LDOFSETX As Single
        ''' <summary></summary>
        Public LDOFSETY As Single
        ''' <summary></summary>
        Public LDOFSETZ As Single
        ''' <summary></summary>
        Public RDOFSETF As Char
        ''' <summary></summary>
        Public RDOFSETX As Single
        ''' <summary></summary>
        Public RDOFSETY As Single
        ''' <summary></summary>
        Public RDOFSETZ As Single
        ''' <summary></summary>
        Public LUOFSETF As Char
        ''' <summary></summary>
        Public LUOFSETX As Single
        ''' <summary></summary>
        Public LUOFSETY As Single
        ''' <summary></summary>
        Public LUOFSETZ As Single
        ''' <summary></summary>
        Public RUOFSETF As Char
        ''' <summary></summary>
        Public RUOFSETX As Single
        ''' <summary></summary>
        Public RUOFSETY As Single
        ''' <summary></summary>
        Public RUOFSETZ As Single
        ' Add Start 2009 11 09
        Public Space As String

    End Structure 'XWxHAITI

    ''' <summary></summary>
    Public Structure YUKAxHAITI

        ''' <summary></summary>
        Public FUGO As String

        ''' <summary></summary>
        Public STX As Integer
        ''' <summary></summary>
        Public STY As Integer
        ''' <summary></summary>
        Public ENX As Integer
        ''' <summary></summary>
        Public ENY As Integer

        ''' <summary></summary>
        Public DEX As Single
        ''' <summary></summary>
        Public DEY As Single

        ''' <summary></summary>
        Public Space As String
        ''' <summary></summary>
        Public SIGL As Char
        ''' <summary></summary>
        Public SIGR As Char
    End Structure 'YUKAxHAITI
End Class
