''' <summary>
''' Defines value records for polygon solids, foundation and pile detail, and three-dimensional
''' rebar data. They nest so that an outer record holds arrays of inner records, down to X, Y, Z
''' points. Point records can convert to Revit XYZ values, and Info_Rebar carries a Revit ElementId
''' and a HostType tag. Every array field starts as Nothing and must be sized by the caller, because
''' no structure here allocates one.
''' </summary>
Public Class ScadPolyStructure
    Public Structure TALTANORMageStructure
        Public MageDKei1 As Double
        Public MageDKei2 As Double
        Public MageD1 As Double
        Public MageD2 As Double
        Public MageD3 As Double
        Public MageLimit As Double
    End Structure


    ''' <summary>
    ''' Assigning this structure copies its scalar fields, but SolidN is a reference, so both copies
    ''' then share one array of solids.
    ''' </summary>
    Public Structure Polygon3DStructure
        Public LineID As Integer
        Public SolidNum As Integer
        Public SakuzuFlag As Long
        Public HaiFile As String
        Public HaiRec As Integer
        Public Det3DRec As Long
        Public StaFile As String
        Public StaRec As Integer
        Public Buzai1 As Double
        Public FgoID As Integer
        Public FgoName As String
        Public Buzai2 As Double
        Public SinSx As Double
        Public SinSy As Double
        Public SinSz As Double
        Public SinEx As Double
        Public SinEy As Double
        Public SinEz As Double
        ''' <summary>
        ''' Nothing in this structure keeps SolidNum and the length of SolidN in step, so index only
        ''' within SolidN's actual bounds.
        ''' </summary>
        Public SolidN() As Polygon3DSolidStructure
        Public kabU As Long
        Public kabD As Long
        Public kabL As Long
        Public kabR As Long
        Public kabM As Long
        Public Shukin As String
        Public ObiAbara As String
    End Structure
    Public Structure Polygon3DSolidStructure
        Public PointNum As Integer
        Public PointFlag As Double
        Public PointNot As Integer
        Public XYZ() As Polygon3DPointStructure
    End Structure
    Public Structure Polygon3DPointStructure
        Public X As Double
        Public Y As Double
        Public z As Double
        ''' <summary>
        ''' Passes X, Y and z through unchanged with no scaling, so the coordinates must already be
        ''' in the units the Revit XYZ user expects.
        ''' </summary>
        Public Function ToXYZ() As Autodesk.Revit.DB.XYZ
            Return New Autodesk.Revit.DB.XYZ(X, Y, z)
        End Function
    End Structure
    ''' <summary>
    ''' Copying a HaitiIti copies all four Kaburi values, since none of their fields is a reference.
    ''' </summary>
    Public Structure HaitiIti
        Public Hh0R As Kaburi
        Public Hh0L As Kaburi
        Public Hh1R As Kaburi
        Public Hh1L As Kaburi
    End Structure
    Public Structure Kaburi
        Public Abarakinkei As Integer
        Public HariSei As Long
        Public Syukinkei As Integer
    End Structure
    Public Structure Detail3D_KisoKuiStructure
        Public Fgo As String
        Public Hx As Integer
        Public Hy As Integer
        Public Hz As Integer
        Public StPos As srDetail3D2PointStructure
        Public EdPos As srDetail3D2PointStructure
        Public STA1 As String
        Public STA2 As String
        Public STA3 As String
        Public Typ As Integer
        Public TekNum As Long
        ''' <summary>
        ''' Tek, Block and Pos form a three-level nest: a record holds Tek entries, each Tek entry
        ''' holds Block entries, and each Block holds Pos points. Each level must be sized before
        ''' the next is indexed.
        ''' </summary>
        Public Tek() As Detail3D_KisoKuiStructureSub
    End Structure
    Public Structure Detail3D_KisoKuiStructureSub
        Public ID As Integer
        Public Tkei As String
        Public BlockN As Integer
        Public Block() As Detail3D_TekBlock
    End Structure
    Public Structure Detail3D_TekBlock
        Public Bui As Integer
        Public KEIJYO As Integer
        Public PosN As Integer
        Public Pos() As srDetail3D2PointStructure
        Public R As Single
        Public Deg As Single
    End Structure

    ''' <summary>
    ''' The integer ST and EN fields and the double Pos1 and Pos2 points are separate fields, and
    ''' nothing here keeps them in agreement.
    ''' </summary>
    Public Structure Info_Rebar
        Public STX As Integer
        Public STY As Integer
        Public STZ As Integer
        Public ENX As Integer
        Public ENY As Integer
        Public ENZ As Integer
        Public Rec As Integer
        Public hanchi As Integer
        Public Fgo As String
        Public Pos1 As srDetail3D2PointStructure
        Public Pos2 As srDetail3D2PointStructure
        Public Eid As Autodesk.Revit.DB.ElementId
        ''' <summary>
        ''' A new Info_Rebar has HType None, because None is the enum's first member and so equals
        ''' zero, which is the default of an unset field.
        ''' </summary>
        Public HType As HostType
    End Structure

#Region "鉄筋３次元レコード"
    ''' <summary>
    ''' Holds the per-member arrays Danmen, ObiAbara, Shukin, Fuku and Panel beside plain integer
    ''' count fields. Whatever fills the record has to keep each array's length consistent with its
    ''' count.
    ''' </summary>
    Public Structure srDetail3D2Structure
        Public Fgo As String '符号
        Public StX As Integer
        Public StY As Integer
        Public StZ As Integer
        Public StO As Integer
        Public EnX As Integer
        Public EnY As Integer
        Public EnZ As Integer
        Public StPos As srDetail3D2PointStructure
        Public EdPos As srDetail3D2PointStructure
        Public XVec As srDetail3D2PointStructure
        Public YVec As srDetail3D2PointStructure
        Public STA1 As String
        Public STA2 As String
        Public STA3 As String
        Public Maru As Integer    '部材種別 0=矩形構造部材、1=円形構造部材
        Public Danmen() As srDetail3DDanmenSizeStructure
        Public ObiAbaraKaburi As srDetail3DKaburiStructure  'イーザスの｢被り寸法｣エラー出力用
        Public ObiAbaraBlockN As Integer  '帯筋/あばら筋データブロック数
        Public ObiAbara() As srDetail3DStructureSub_ObiAbara  '帯筋、あばら筋ブロック
        Public ShukinNum As Integer  '主筋ブロック数
        Public Shukin() As srDetail3DStructureSub_Shukin  '主筋ブロック
        Public Fuku() As srDetail3D2StructureSub_Fuku  '副筋ブロック
        Public PanelBlockN As Integer  'パネル筋データブロック数
        Public Panel() As srDetail3DStructureSub_ObiAbara  'パネル筋
    End Structure
    Public Structure srDetail3D2StructureSub_Fuku
        Public Num1 As Integer  '点数１
        Public ST_XYZ1() As srDetail3D2PointStructure '始点位置
        Public ED_XYZ1() As srDetail3D2PointStructure '終点位置
        Public Info_XYZ1() As srDetail3D2PointStructure '情報位置
        Public Num2 As Integer  '点数２
        Public ST_XYZ2() As srDetail3D2PointStructure '始点位置
        Public ED_XYZ2() As srDetail3D2PointStructure '終点位置
        Public Info_XYZ2() As srDetail3D2PointStructure '情報位置
    End Structure
    Public Structure srDetail3DStructureSub_Shukin
        Public TkeiMark As String  '主筋形状マーク 028他
        Public Tkei As String      '主筋形状 028他
        Public Mate As String      '材質/径 SD35-D50他
        Public Main As srDetail3DStructureSub_Shukin_Main '主筋データ
        Public TeiBlockNum1 As Integer
        Public TeiBlockNum2 As Integer
        Public PlateFlg1 As Integer
        Public PlateFlg2 As Integer
        Public TeiBlock1() As srDetail3D2SolidStructure
        Public TeiBlock2() As srDetail3D2SolidStructure
    End Structure
    ''' <summary>
    ''' Shares its first four fields with srDetail3D2SolidStructure and adds Vec and OrgData. The
    ''' two types are not interchangeable, so converting between them means copying field by field.
    ''' </summary>
    Public Structure srDetail3DStructureSub_Shukin_Main
        Public PointNum As Integer    'ポイント数
        Public PointFlag As Double    '強度CODE 0.0ならなし
        Public PointNot As Integer    '形状丸め係数無し　0=あり
        Public XYZ() As srDetail3D2PointStructure
        Public Vec As srDetail3D2PointStructure
        Public OrgData As srDetail3D2PointStructure
    End Structure
    Public Structure srDetail3DStructureSub_ObiAbara
        Public OrgData() As srDetail3D2PointStructure '筋平面座標
        Public HoopMark As String     '帯筋マーク
        Public Hoop As String
        Public Mate As String         '材質/径 SD35-D50他
        Public SpFlag As Integer      '補強帯筋タイプ
        Public Typ As Integer     '帯筋　0=普通の帯筋　１＝正方形　10=1/3帯筋
        Public Pit As Integer     '０＝通常、１＝手入力
        Public HoopNum As Integer  '帯筋/あばら筋帯筋の数 (@の数)　@OBI2は2個
        Public HoopData() As srDetail3D2SolidStructure '帯筋データ情報配列
    End Structure
    ''' <summary>
    ''' This field is uppercase Z, while Polygon3DPointStructure uses lowercase z; VB names are
    ''' case-insensitive, so either spelling compiles against both.
    ''' </summary>
    Public Structure srDetail3D2PointStructure
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure
    ''' <summary>
    ''' Matches Polygon3DSolidStructure in layout, but its points are srDetail3D2PointStructure,
    ''' which has no ToXYZ method.
    ''' </summary>
    Public Structure srDetail3D2SolidStructure
        Public PointNum As Integer    'ポイント数
        Public PointFlag As Double    '強度CODE 0.0ならなし
        Public PointNot As Integer    '形状丸め係数無し　0=あり
        Public XYZ() As srDetail3D2PointStructure
    End Structure
    Public Structure srDetail3DKaburiStructure
        Public Top As Integer  '上被り
        Public BTM As Integer
        Public Lft As Integer
        Public Rgt As Integer
    End Structure
    Public Structure srDetail3DDanmenSizeStructure
        Public BB As Double '幅
        Public DD As Double '高さ
    End Structure
#End Region

    ''' <summary>
    ''' By declaration order the values are None = 0, GGG = 1, CCC = 2 and FCC = 3. Inserting a
    ''' member ahead of any of them renumbers the later ones and changes what a stored integer
    ''' means.
    ''' </summary>
    Public Enum HostType
        None
        GGG
        CCC
        FCC
    End Enum
End Class
