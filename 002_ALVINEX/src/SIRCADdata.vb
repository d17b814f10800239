' Holds the converter's process-wide state as Shared fields. ConvertSIRCADSettingData carries
' Boolean switches with their defaults. SIRCADdata carries job paths, grid counts, model bounds,
' parsed record arrays, material tables, rebar placement info and Revit element lists. Nothing
' here is per-instance, so every reader and writer in the program sees the same values and the
' last assignment wins. SIRCADdata.Init is the reset point: it reloads the job name and path from
' saved user settings and shrinks the record arrays back to one slot, while fields it does not
' touch keep whatever an earlier run left in them.
Imports App.Resources

''' <summary>
''' Every flag is Shared, so changing one affects the whole process until it is set again. KisoFlag
''' through BchaiFlag start True. DeleteRevitModelFlag, SigutibuKentouFlag and the PolyParam values
''' start False, except PolyParam2, which starts True.
''' </summary>
Public Class ConvertSIRCADSettingData
    Public Shared KisoFlag As Boolean = True
    Public Shared KuiFlag As Boolean = True
    Public Shared KuiKisoGroupFlag As Boolean = True
    Public Shared RChaiFlag As Boolean = True
    Public Shared SChaiFlag As Boolean = True
    Public Shared RPhaiFlag As Boolean = True
    Public Shared SPhaiFlag As Boolean = True
    Public Shared RGhaiFlag As Boolean = True
    Public Shared SGhaiFlag As Boolean = True
    Public Shared RBhaiFlag As Boolean = True
    Public Shared SBhaiFlag As Boolean = True
    Public Shared SLhaiFlag As Boolean = True
    Public Shared WWhaiFlag As Boolean = True
    Public Shared OOhaiFlag As Boolean = True
    Public Shared VBhaiFlag As Boolean = True
    Public Shared BchaiFlag As Boolean = True
    Public Shared DeleteRevitModelFlag As Boolean = False
    Public Shared PolyParam1 As Boolean = False
    Public Shared PolyParam2 As Boolean = True
    Public Shared PolyParam3 As Boolean = False
    Public Shared PolyParam4 As Boolean = False
    Public Shared SigutibuKentouFlag As Boolean = False

    ''' <summary>
    ''' The constructor sets nothing, so creating an instance neither reads nor resets the Shared
    ''' flags, and their current values persist across any number of instances.
    ''' </summary>
    Public Sub New()

    End Sub
End Class

''' <summary>
''' Most arrays here are reallocated by Init with ReDim, which creates new arrays, so code that kept
''' a reference to one of these arrays still points at the old array after Init runs.
''' </summary>
Public Class SIRCADdata
    Public Shared JobName As String
    Public Shared JobPath As String
    Public Shared JobDataPath As String '20140815
    Public Shared TablePath As String
    Public Shared FamilyPath As String
    ''' <summary>
    ''' Family types whose leftover instances the difference pass deletes (RC wall, DS wall, rebar).
    ''' Nothing until assigned.
    ''' </summary>
    Public Shared RCWallSymbolNew As Autodesk.Revit.DB.FamilySymbol
    Public Shared DSWallSymbol As Autodesk.Revit.DB.FamilySymbol
    Public Shared RebarFamilySymbolNew As Autodesk.Revit.DB.FamilySymbol

    ''' <summary>
    ''' Integer counts that Init sets to 0; they stay 0 until the loading code assigns them.
    ''' </summary>
    Public Shared Nspx As Integer
    Public Shared Nspy As Integer
    Public Shared Nspz As Integer
    Public Shared KijyunKAI As Integer
    ''' <summary>
    ''' KijyunGL is a Long while its neighbours are Integer or Double; Init sets it to 0.
    ''' </summary>
    Public Shared KijyunGL As Long
    Public Shared GLpos As Double
    Public Shared Z1level As Double
    Public Shared NearDist As Integer
    Public Shared Z0level As Double
    Public Shared TekkotuKoho As String
    Public Shared TekkotuHariTosi As String
    Public Shared PlateNutUse As Integer

    ''' <summary>
    ''' Running bounding box of the model, reset by Init to sentinels so that the first value folded
    ''' in by a min/max comparison replaces both ends.
    ''' </summary>
    Public Shared ModelMinX As Double
    Public Shared ModelMaxX As Double
    Public Shared ModelMinY As Double
    Public Shared ModelMaxY As Double
    Public Shared ModelMinZ As Double
    Public Shared ModelMaxZ As Double

    ''' <summary>
    ''' Init resets ModelArea* to 0, but it does not reset BasicArea*, which keep their values from
    ''' one job to the next within the process.
    ''' </summary>
    Public Shared ModelAreaX As Double
    Public Shared ModelAreaY As Double
    Public Shared ModelAreaZ As Double

    Public Shared BasicAreaX As Double
    Public Shared BasicAreaY As Double
    Public Shared BasicAreaZ As Double

    Public Shared Polygon3DArrayNewNum As Integer

    ''' <summary>
    ''' Single shared structure values. Init calls Initialize on KEI001, KEI002 and BasicGrid
    ''' directly; a method call on a Shared structure field acts on the field itself and not on a
    ''' copy.
    ''' </summary>
    Public Shared KEI001 As ScadKEIStructure.KEI001Structure
    Public Shared KEI002 As ScadKEIStructure.KEI002Structure
    Public Shared BasicGrid As ScadKEIStructure.BasicGridStructure
    ''' <summary>
    ''' Tjiku and Tmove are three-dimensional arrays that Init does not reallocate, so they stay
    ''' Nothing until assigned or keep a previous job's contents.
    ''' </summary>
    Public Shared Tjiku(,,) As ScadKEIStructure.KeiToriStructure
    Public Shared Tmove(,,) As ScadKEIStructure.KeiMoveStructure
    Public Shared Tnam As ScadKEIStructure.KeiTnameStructure

    Public Shared sirOffset_X As Double
    Public Shared sirOffset_Y As Double
    Public Shared sirOffset_Z As Double

    ''' <summary>
    ''' Record kinds share a shape: a PoiStructure field ending in poi, paired with a record array
    ''' ending in sta, and for some kinds a single Shared record of the same type, such as FFS for
    ''' FFsta and RCS for RCsta. Several kinds share one record type; for example, RCsta, FCCsta and
    ''' RPsta all hold RCxSTA.
    ''' </summary>
    Public Shared FFS As ScadSTAStructure.FFxSTA
    Public Shared FFpoi As ScadSTAStructure.PoiStructure
    Public Shared FFsta() As ScadSTAStructure.FFxSTA
    Public Shared KUIsta() As ScadSTAStructure.KuiStaRecord
    Public Shared RCS As ScadSTAStructure.RCxSTA
    Public Shared RCpoi As ScadSTAStructure.PoiStructure
    Public Shared RCsta() As ScadSTAStructure.RCxSTA
    Public Shared FCCpoi As ScadSTAStructure.PoiStructure
    Public Shared FCCsta() As ScadSTAStructure.RCxSTA
    Public Shared SCS As ScadSTAStructure.SCxSTA
    Public Shared SCpoi As ScadSTAStructure.PoiStructure
    Public Shared SCsta() As ScadSTAStructure.SCxSTA
    Public Shared RPpoi As ScadSTAStructure.PoiStructure
    Public Shared RPsta() As ScadSTAStructure.RCxSTA
    Public Shared SPpoi As ScadSTAStructure.PoiStructure
    Public Shared SPsta() As ScadSTAStructure.SCxSTA
    Public Shared RGS As ScadSTAStructure.StaRecord
    Public Shared GGGpoi As ScadSTAStructure.PoiStructure
    Public Shared GGGsta() As ScadSTAStructure.StaRecord
    Public Shared CGGpoi As ScadSTAStructure.PoiStructure
    Public Shared CGGsta() As ScadSTAStructure.StaRecord
    Public Shared FGGpoi As ScadSTAStructure.PoiStructure
    Public Shared FGGsta() As ScadSTAStructure.StaRecord
    Public Shared CFGpoi As ScadSTAStructure.PoiStructure
    Public Shared CFGsta() As ScadSTAStructure.StaRecord
    Public Shared SGS As ScadSTAStructure.SGxSTA
    Public Shared SGGpoi As ScadSTAStructure.PoiStructure
    Public Shared SGGsta() As ScadSTAStructure.SGxSTA
    Public Shared SCGpoi As ScadSTAStructure.PoiStructure
    Public Shared SCGsta() As ScadSTAStructure.SGxSTA
    Public Shared BBBpoi As ScadSTAStructure.PoiStructure
    Public Shared BBBsta() As ScadSTAStructure.StaRecord
    Public Shared CBBpoi As ScadSTAStructure.PoiStructure
    Public Shared CBBsta() As ScadSTAStructure.StaRecord
    Public Shared FBBpoi As ScadSTAStructure.PoiStructure
    Public Shared FBBsta() As ScadSTAStructure.StaRecord
    Public Shared CFBpoi As ScadSTAStructure.PoiStructure
    Public Shared CFBsta() As ScadSTAStructure.StaRecord
    Public Shared SLS As ScadSTAStructure.SLxSTA
    Public Shared SBBpoi As ScadSTAStructure.PoiStructure
    Public Shared SBBsta() As ScadSTAStructure.SGxSTA
    Public Shared SCBpoi As ScadSTAStructure.PoiStructure
    Public Shared SCBsta() As ScadSTAStructure.SGxSTA
    Public Shared VOIDS As ScadSTAStructure.VOIDxSTA
    Public Shared SLBpoi As ScadSTAStructure.PoiStructure
    Public Shared SLBsta() As ScadSTAStructure.SLxSTA
    Public Shared VOIDpoi As ScadSTAStructure.PoiStructure
    Public Shared VOIDsta() As ScadSTAStructure.VOIDxSTA
    Public Shared WWS As ScadSTAStructure.WWxSTA
    Public Shared WWWpoi As ScadSTAStructure.PoiStructure
    Public Shared WWWsta() As ScadSTAStructure.WWxSTA
    Public Shared BWS As ScadSTAStructure.BWxSTA
    Public Shared BWWpoi As ScadSTAStructure.PoiStructure
    Public Shared BWWsta() As ScadSTAStructure.BWxSTA
    Public Shared KKS As ScadSTAStructure.KKxSTA
    Public Shared KKKpoi As ScadSTAStructure.PoiStructure
    Public Shared KKKsta() As ScadSTAStructure.KKxSTA
    Public Shared VBS As ScadSTAStructure.VBRAxSTA
    Public Shared VBRApoi As ScadSTAStructure.PoiStructure
    Public Shared VBRAsta() As ScadSTAStructure.VBRAxSTA
    Public Shared BRAC As ScadSTAStructure.BRACxSTA
    Public Shared BRACpoi As ScadSTAStructure.PoiStructure
    Public Shared BRACsta() As ScadSTAStructure.BRACxSTA
    Public Shared YUKApoi As ScadSTAStructure.PoiStructure
    Public Shared YUKAsta() As ScadSTAStructure.MemberRecord
    Public Shared KABEpoi As ScadSTAStructure.PoiStructure
    Public Shared KABEsta() As ScadSTAStructure.KABExSTA

    ''' <summary>
    ''' The HAI structures follow the same pattern: single records such as RCH or RGF, then
    ''' multi-dimensional arrays. Several arrays have a companion one-dimensional Integer array with
    ''' the same prefix ending in num, such as PPnum, GGTnum and KOBAnum.
    ''' </summary>
    Public Shared MSParam As ScadHAIStructure.MSParamStructure

    Public Shared FFH As ScadHAIStructure.FFxHAITI
    Public Shared FFF As ScadHAIStructure.FFxFUKASHI
    Public Shared FFhai(,,) As ScadHAIStructure.FFxHAITI
    Public Shared FFfks(,,) As ScadHAIStructure.FFxFUKASHI
    Public Shared RCH As ScadHAIStructure.RCxHAITI
    Public Shared RCF As ScadHAIStructure.RCxFUKASHI
    Public Shared FCCH As ScadHAIStructure.FCCxHAITI
    Public Shared RPH As ScadHAIStructure.PPxHAITI
    Public Shared SCH As ScadHAIStructure.SCxHAITI
    Public Shared SCJ As ScadHAIStructure.SCxJOINT
    Public Shared SPH As ScadHAIStructure.PPxHAITI
    Public Shared RGH As ScadHAIStructure.RGxHAITI
    Public Shared RGF As ScadHAIStructure.RGxFUKASHI
    Public Shared GGTH As ScadHAIStructure.GGTxHAITI
    Public Shared SGH As ScadHAIStructure.SGxHAITI
    Public Shared SGJ As ScadHAIStructure.SGxJOINT
    Public Shared KOBAH As ScadHAIStructure.KOBAxHAITI
    Public Shared SLABH As ScadHAIStructure.SLABxHAITI
    Public Shared YUKAH As ScadHAIStructure.YUKAxHAITI
    Public Shared WWH As ScadHAIStructure.WWxHAITI
    Public Shared WWF As ScadHAIStructure.WWxFUKASHI
    Public Shared WWTH As ScadHAIStructure.WWTxHAITI
    Public Shared XWH As ScadHAIStructure.XWxHAITI
    Public Shared VBRAH As ScadHAIStructure.VBRAxHAITI
    Public Shared VVTH As ScadHAIStructure.VvtHaiEntry
    Public Shared HBRA As ScadHAIStructure.HBRAxHAITI
    Public Shared KABEH As ScadHAIStructure.KABExHAITI


    ''' <summary>
    ''' Init reallocates RChai and RCfks together, each to bounds (0, 0, 0), a single element.
    ''' </summary>
    Public Shared RChai(,,) As ScadHAIStructure.RCxHAITI
    Public Shared RCfks(,,) As ScadHAIStructure.RCxFUKASHI

    Public Shared FCChai(,) As ScadHAIStructure.FCCxHAITI

    Public Shared SChai(,,) As ScadHAIStructure.SCxHAITI
    Public Shared SCjoi(,,) As ScadHAIStructure.SCxJOINT

    Public Shared PPhai(,) As ScadHAIStructure.PPxHAITI
    Public Shared PPnum() As Integer


    ''' <summary>
    ''' These arrays have four dimensions, one more than the RC pair, and Init ReDims each to (0, 0,
    ''' 0, 0).
    ''' </summary>
    Public Shared RGhai(,,,) As ScadHAIStructure.RGxHAITI
    Public Shared RGfks(,,,) As ScadHAIStructure.RGxFUKASHI

    Public Shared GGThai(,) As ScadHAIStructure.GGTxHAITI
    Public Shared GGTnum() As Integer


    Public Shared SGhai(,,,) As ScadHAIStructure.SGxHAITI
    Public Shared SGjoi(,,,) As ScadHAIStructure.SGxJOINT

    Public Shared KOBAhai(,) As ScadHAIStructure.KOBAxHAITI
    Public Shared KOBAnum() As Integer

    Public Shared SLABhai(,) As ScadHAIStructure.SLABxHAITI
    Public Shared SLABnum() As Integer

    Public Shared WWhai(,,,) As ScadHAIStructure.WWxHAITI
    Public Shared WWfks(,,,) As ScadHAIStructure.WWxFUKASHI
    Public Shared WWThai(,) As ScadHAIStructure.WWTxHAITI
    Public Shared WWTnum() As Integer

    Public Shared XWhai(,) As ScadHAIStructure.XWxHAITI
    Public Shared XWnum() As Integer

    Public Shared VBRAhai(,,,) As ScadHAIStructure.VBRAxHAITI
    Public Shared VBRAnum() As Integer
    Public Shared VVThai(,) As ScadHAIStructure.VvtHaiEntry
    Public Shared VVTnum() As Integer


    Public Shared HBRAhai(,) As ScadHAIStructure.HBRAxHAITI
    Public Shared HBRAnum() As Integer


    Public Shared YUKAhai(,,) As ScadHAIStructure.YUKAxHAITI
    Public Shared KABEhai(,,,) As ScadHAIStructure.KABExHAITI

    ''' <summary>
    ''' Init does not reallocate any of these eight KORECxHAITI info arrays, so they stay Nothing
    ''' until assigned.
    ''' </summary>
    Public Shared PPhaiInfo() As ScadHAIStructure.KORECxHAITI
    Public Shared XWhaiInfo() As ScadHAIStructure.KORECxHAITI
    Public Shared KOBhaiInfo() As ScadHAIStructure.KORECxHAITI
    Public Shared SLBhaiInfo() As ScadHAIStructure.KORECxHAITI
    Public Shared HBRAhaiInfo() As ScadHAIStructure.KORECxHAITI

    Public Shared GGThaiInfo() As ScadHAIStructure.KORECxHAITI
    Public Shared WWThaiInfo() As ScadHAIStructure.KORECxHAITI
    Public Shared VVThaiInfo() As ScadHAIStructure.KORECxHAITI
    ''' <summary>
    ''' Init sizes PolygonArrayNew using Polygon3DArrayNewNum as the upper bound. A counter of 0
    ''' gives one element at index 0; a counter of 5 would give six.
    ''' </summary>
    Public Shared PolygonArrayNew() As ScadPolyStructure.Polygon3DStructure

    ''' <summary>
    ''' These counters are Long, but Init wraps them in CInt for ReDim, and a value above
    ''' Integer.MaxValue would throw OverflowException there. Init resets only the Col and Gir
    ''' pairs; the Kis and Kui pairs are left as they were.
    ''' </summary>
    Public Shared Detail3DArrayNewNum_Col As Long
    Public Shared Detail3DArrayNewNum_Gir As Long
    Public Shared Detail3DArrayNewNum_Kis As Long
    Public Shared Detail3DArrayNewNum_Kui As Long
    Public Shared Detail3DArrayNew_Col() As ScadPolyStructure.srDetail3D2Structure
    Public Shared Detail3DArrayNew_Gir() As ScadPolyStructure.srDetail3D2Structure
    Public Shared Detail3DArrayNew_Kis() As ScadPolyStructure.Detail3D_KisoKuiStructure
    Public Shared Detail3DArrayNew_Kui() As ScadPolyStructure.Detail3D_KisoKuiStructure

    Public Shared TALTANORMage As ScadPolyStructure.TALTANORMageStructure

    '---------------------------------------------------------------------------------------------------

    Public Shared MaterialArray_Conc() As MaterialStructure.ConcStructure
    ''' <summary>
    ''' Material tables for concrete, rebar and steel, each with a Long count in MaterialArrayNum_*.
    ''' Init does not touch them, so they stay Nothing until assigned.
    ''' </summary>
    Public Shared MaterialArray_Rebar() As MaterialStructure.RebarStructure
    Public Shared MaterialArray_Steel() As MaterialStructure.SteelStructure

    Public Shared MaterialArrayNum_Conc As Long
    Public Shared MaterialArrayNum_Rebar As Long
    Public Shared MaterialArrayNum_Steel As Long

    Public Shared MaterialArray_RebarStrs() As String

    ''RevitファミリーにRebarを配置する為に必要な情報を集める
    Public Shared ColInfoForRebarN As Integer
    Public Shared ColInfoForRebar() As ScadPolyStructure.Info_Rebar

    ''RevitファミリーにRebarを配置する為に必要な情報を集める
    Public Shared GirInfoForRebarN As Integer
    Public Shared GirInfoForRebar() As ScadPolyStructure.Info_Rebar

    ''RevitファミリーにRebarを配置する為に必要な情報を集める
    Public Shared KisInfoForRebarN As Integer
    Public Shared KisInfoForRebar() As ScadPolyStructure.Info_Rebar

    ''RevitファミリーにRebarを配置する為に必要な情報を集める
    Public Shared KuiInfoForRebarN As Integer
    Public Shared KuiInfoForRebar() As ScadPolyStructure.Info_Rebar

    '---------------------------------------------------------------------------------------------------------------------------------
    'ここからModuleにあったコードを入れておく
    Public Shared RebaCeaterMode As Integer  ''Conv_Col_Gir関数の補助変数
    ''' <summary>
    ''' Six Integer values in s/e pairs per axis, plus ConvTekin_YN. All default to 0 and are not
    ''' reset by Init.
    ''' </summary>
    Public Shared ConvTekinXs As Integer
    Public Shared ConvTekinXe As Integer
    Public Shared ConvTekinYs As Integer
    Public Shared ConvTekinYe As Integer
    Public Shared ConvTekinZs As Integer
    Public Shared ConvTekinZe As Integer
    Public Shared ConvTekin_YN As Integer
    ''' <summary>
    ''' The Chk_Rebar* and Conv* switches default to False, as unassigned Boolean fields do, and
    ''' Init does not reset them.
    ''' </summary>
    Public Shared Chk_RebarCol As Boolean
    Public Shared Chk_RebarGir As Boolean
    Public Shared Chk_RebarObi As Boolean
    Public Shared Chk_RebarAba As Boolean
    Public Shared Chk_RebarKis As Boolean
    Public Shared Chk_RebarKui As Boolean
    Public Shared Chk_RebarH_G As Boolean
    Public Shared Chk_RebarH_A As Boolean
    Public Shared ConvAllRebar As Boolean
    Public Shared ConvRebar As Boolean
    Public Shared ConvSumupFlag As Boolean
    '---------------------------------------------------------------------------------------------------------------------------------


    '----------------------------------------------------------------------------
    '-----   Revitファミリーを入れるためのライブラリーの変数 ---------------------
    '----------------------------------------------------------------------------
    Friend Shared ActiveConverter As HoopSettings = Nothing
    '----------------- フレーム ------------------------------------
    Public Shared ConvAllSkeleton As Boolean = True
    ''' <summary>
    ''' The Friend lists start as Nothing, so each must be assigned a new List before Add or For
    ''' Each, or a NullReferenceException follows.
    ''' </summary>
    Friend Shared BeamList As System.Collections.Generic.List(Of PlacementRecord) = Nothing
    Friend Shared ColumnList As System.Collections.Generic.List(Of LevelRecord) = Nothing
    '----------------- 柱 ------------------------------------
    Friend Shared ColumnSecondList As System.Collections.Generic.List(Of LevelRecord) = Nothing
    ''' <summary>
    ''' Unlike its neighbours, this list is created once, when the class is first used, and Init
    ''' never clears it. Element IDs gathered in one run therefore remain in it for later runs in
    ''' the same process unless a caller clears it.
    ''' </summary>
    Friend Shared CreatedElementIds As System.Collections.Generic.List(Of Autodesk.Revit.DB.ElementId) = New System.Collections.Generic.List(Of Autodesk.Revit.DB.ElementId)

    Friend Shared WallList As System.Collections.Generic.List(Of MateTable) = Nothing
    Friend Shared FloorList As System.Collections.Generic.List(Of MateTable) = Nothing
    Friend Shared BraceList As System.Collections.Generic.List(Of MateTable) = Nothing
    Friend Shared SlabList As System.Collections.Generic.List(Of MateTable) = Nothing
    Friend Shared OpeningList As System.Collections.Generic.List(Of MateTable) = Nothing
    Friend Shared StairList As System.Collections.Generic.List(Of MateTable) = Nothing

    Friend Shared SupportList As System.Collections.Generic.List(Of MateTable) = Nothing
    Friend Shared SupportListUpper As System.Collections.Generic.List(Of MateTable) = Nothing
    Friend Shared SecondaryAdList As System.Collections.Generic.List(Of MateTable) = Nothing


    Friend Shared ShapeList As System.Collections.Generic.List(Of RebarMarkInfo) = Nothing


    Friend Shared ItemList As System.Collections.Generic.List(Of ConcreteGrade) = Nothing
    '----------------------------------------------------------------------------

    ''2012.11.7:a0007芯から壁データを作る
    Public Shared OriSetFlg As Boolean
    Public Shared SetOriX As Double     ''ここに設定する
    Public Shared SetOriY As Double     ''ここに設定する
    '-----------------------------------------------
    '-----------------------------------------------

    ''2017.12.26 接合部にピン端を入れる
    Public Shared PinAkiSunpo As Short

    ''' <summary>
    ''' Byte fields hold 0 to 255. Assigning a larger value throws OverflowException while integer
    ''' overflow checks are on, which is the Visual Basic default.
    ''' </summary>
    Public Shared GShukinGRP As Byte
    Public Shared AddFloorNum As Byte

    ''' <summary>
    ''' Reads the saved job name and path, then resets counts, strings and bounds and reallocates
    ''' the record arrays to a single slot. It leaves alone the flags, the Friend lists, the
    ''' material tables, the rebar info arrays and CreatedElementIds.
    ''' </summary>
    Public Shared Sub Init()
        ' GetSetting reads the current user's Visual Basic program settings under the application
        ' name in Commons.YearFolderName. Both calls use the same section from EncodedStringTable
        ' with different keys. A missing entry returns the default, so JobName and JobPath are ""
        ' where nothing was saved.
        JobName = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.DecodeAt29168Len14(), "")
        JobPath = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.DecodeAt29026Len14(), "")
        Nspx = 0
        Nspy = 0
        Nspz = 0
        KijyunKAI = 0
        KijyunGL = 0
        NearDist = 0
        Z0level = 0
        ' Strings are reset to "" rather than Nothing, so callers can compare them or read Length
        ' without a null check.
        TekkotuKoho = ""
        TekkotuHariTosi = ""
        PlateNutUse = 0
        ' Double.MinValue is the most negative double, not the smallest positive one. Example:
        ' folding x = 3.0 and x = -2.5 through Math.Min and Math.Max leaves ModelMinX = -2.5 and
        ' ModelMaxX = 3.0. If nothing is folded in, each Max stays below its Min.
        ModelMinX = Double.MaxValue
        ModelMaxX = Double.MinValue
        ModelMinY = Double.MaxValue
        ModelMaxY = Double.MinValue
        ModelMinZ = Double.MaxValue
        ModelMaxZ = Double.MinValue
        ModelAreaX = 0
        ModelAreaY = 0
        ModelAreaZ = 0
        KEI001.Initialize()
        KEI002.Initialize()
        BasicGrid.Initialize()
        FFpoi.Initialize()
        ' ReDim without Preserve discards the old contents; an upper bound of 0 gives exactly one
        ' element, at index 0.
        ReDim FFsta(0)
        ReDim KUIsta(0)
        ' An upper bound of 0 in each dimension means the array holds exactly one element.
        ReDim FFhai(0, 0, 0)
        ReDim FFfks(0, 0, 0)
        RCS.Initialize()
        RCpoi.Initialize()
        ReDim RCsta(0)
        ' After ReDim, the new element holds default values, and Initialize is then called on
        ' element 0 in place. FFsta, KUIsta, SGGsta and SCGsta are reallocated without this step.
        RCsta(0).Initialize()
        ReDim FCCsta(0)
        FCCsta(0).Initialize()
        SCS.Initialize()
        SCpoi.Initialize()
        ReDim SCsta(0)
        SCsta(0).Initialize()
        RPpoi.Initialize()
        ReDim RPsta(0)
        RPsta(0).Initialize()
        SPpoi.Initialize()
        ReDim SPsta(0)
        SPsta(0).Initialize()
        ReDim RChai(0, 0, 0)
        ReDim RCfks(0, 0, 0)
        ReDim SChai(0, 0, 0)
        ReDim SCjoi(0, 0, 0)
        ReDim PPhai(0, 0)
        ReDim PPnum(0)
        RGS.Initialize()
        GGGpoi.Initialize()
        ReDim GGGsta(0)
        GGGsta(0).Initialize()
        CGGpoi.Initialize()
        ReDim CGGsta(0)
        CGGsta(0).Initialize()
        FGGpoi.Initialize()
        ReDim FGGsta(0)
        FGGsta(0).Initialize()
        CFGpoi.Initialize()
        ReDim CFGsta(0)
        CFGsta(0).Initialize()
        SGGpoi.Initialize()
        ReDim SGGsta(0)
        SCGpoi.Initialize()
        ReDim SCGsta(0)
        ReDim RGhai(0, 0, 0, 0)
        ReDim RGfks(0, 0, 0, 0)
        ReDim SGhai(0, 0, 0, 0)
        ReDim SGjoi(0, 0, 0, 0)
        BBBpoi.Initialize()
        ReDim BBBsta(0)
        BBBsta(0).Initialize()
        CBBpoi.Initialize()
        ReDim CBBsta(0)
        CBBsta(0).Initialize()
        FBBpoi.Initialize()
        ReDim FBBsta(0)
        FBBsta(0).Initialize()
        CFBpoi.Initialize()
        ReDim CFBsta(0)
        CFBsta(0).Initialize()
        ReDim KOBAhai(0, 0)
        ReDim KOBAnum(0)
        SLBpoi.Initialize()
        ReDim SLBsta(0)
        SLBsta(0).Initialize()
        VOIDpoi.Initialize()
        ReDim VOIDsta(0)
        VOIDsta(0).Initialize()
        ReDim SLABhai(0, 0)
        ReDim SLABnum(0)
        WWWpoi.Initialize()
        ReDim WWWsta(0)
        WWWsta(0).Initialize()
        BWWpoi.Initialize()
        ReDim BWWsta(0)
        BWWsta(0).Initialize()
        KKKpoi.Initialize()
        ReDim KKKsta(0)
        KKKsta(0).Initialize()
        ReDim WWhai(0, 0, 0, 0)
        ReDim WWfks(0, 0, 0, 0)
        ReDim XWhai(0, 0)
        ReDim XWnum(0)
        ' The counter has to be assigned before the ReDim that reads it. Swapping the two lines
        ' would size the array from the previous job's count.
        Polygon3DArrayNewNum = 0
        ReDim PolygonArrayNew(Polygon3DArrayNewNum)
        Detail3DArrayNewNum_Col = 0
        ' CInt converts the Long counter to the Integer bound that ReDim takes; with 0 it cannot
        ' overflow.
        ReDim Detail3DArrayNew_Col(CInt(Detail3DArrayNewNum_Col))
        Detail3DArrayNewNum_Gir = 0
        ReDim Detail3DArrayNew_Gir(CInt(Detail3DArrayNewNum_Gir))
    End Sub

End Class
