' Gathers structural elements from the active Revit document into per-DiffIndex candidate lists
' and supplies the lookups used to compare them with SIRCADdata. CollectMembers walks every
' DiffIndex value, reads the ConvertSIRCADSettingData flags and rebuilds the shared
' BraceCandidates list. Each entry is a BuzaiItem holding endpoints and a midpoint, a wall top
' height, a slab outline or a pile marker. FindElementTypeIndex maps an element's level to its
' position in SIRCADdata.Tnam.Z, and IsInSelectedOrigin tests such a position against Labels when
' FilterEnabled is set. The material helpers turn a SIRCAD PolyRec into an index in
' RevitUtils.con_Materials or steel_Materials, and IsAngleWithinLimit compares a member's slope
' with Commons.StatusCode.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

Partial Public Class MakeBuzaiForm
    Inherits Form

    ''' <summary>
    ''' 部位のレベルがTnam.Zの何番目かを返す
    ''' </summary>
    ''' <param name="doc">対象のDocument</param>
    ''' <param name="e">対象の部位</param>
    ''' <param name="di">対象のDiffIndex</param>
    Friend Shared Function FindElementTypeIndex(doc As Document, e As Element, di As DiffIndex) As Integer
        ' 部位のレベルのパラメータを探す
        Dim parSET As Parameter = Nothing
        ' Each DiffIndex reads its level from a different built-in parameter. Any DiffIndex not
        ' listed here leaves parSET as Nothing, so the function returns -1.
        Select Case di
            Case MakeBuzaiForm.DiffIndex.Column
                parSET = e.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)

            Case MakeBuzaiForm.DiffIndex.Girder, MakeBuzaiForm.DiffIndex.Beam, MakeBuzaiForm.DiffIndex.Brace
                parSET = e.Parameter(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)

            Case MakeBuzaiForm.DiffIndex.Wall
                parSET = e.Parameter(BuiltInParameter.WALL_BASE_CONSTRAINT)

            Case MakeBuzaiForm.DiffIndex.Slab
                parSET = e.Parameter(BuiltInParameter.LEVEL_PARAM)

            Case MakeBuzaiForm.DiffIndex.Foundation
                parSET = e.Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM)

        End Select

        ' Every lookup step that comes up empty returns -1, which is also what IndexOf gives for
        ' an unknown name. A caller therefore sees the same value for a missing level as for a
        ' level absent from Tnam.Z.
        If parSET Is Nothing Then
            Return -1
        End If

        Dim pID As ElementId = parSET.AsElementId
        If pID Is Nothing Then
            Return -1
        End If

        Dim eType As Element = doc.GetElement(pID)
        If eType Is Nothing Then
            Return -1
        End If

        Dim name As String = eType.Name
        ' The level element's Name is matched exactly against Tnam.Z and its zero-based position
        ' is returned. For example, a level whose name equals Tnam.Z(3) yields 3.
        Dim num As Integer = SIRCADdata.Tnam.Z.ToList.IndexOf(name)
        Return num

    End Function

    ''' <summary>
    ''' 入力されたTnam1Indexの部位が指定されているTnam1と一致しているか
    ''' </summary>
    ''' <param name="num"></param>
    ''' <param name="di"></param>
    ''' <returns></returns>
    Friend Shared Function IsInSelectedOrigin(num As Integer, di As DiffIndex) As Boolean

        ' 指定されていないので、常に一致している
        If FilterEnabled = False Then
            Return True
        End If

        Dim flag As Boolean
        Select Case num
            ' A value of -1 means the element's level could not be placed in Tnam.Z (see
            ' FindElementTypeIndex), and such elements are always accepted.
            Case -1
                Return True
            Case Else
                ' Column, Wall, Brace and Foundation are judged only by the label of their own
                ' level. The other types may also match through the label one position below.
                Select Case di

                    ' 柱、壁、ブレース、基礎
                    Case DiffIndex.Column, DiffIndex.Wall, DiffIndex.Brace, DiffIndex.Foundation
                        flag = True

                    ' それ以外の部位
                    Case Else
                        flag = False
                End Select

                If flag Then
                    Return Labels.Contains(SIRCADdata.Tnam.ZOrigin(num))
                Else

                    ' For the other types, the label at num counts only when IncludeNeighbour is
                    ' on, while the label at num - 1 always counts. With num 5, a Labels entry
                    ' equal to ZOrigin(4) accepts the element; one equal only to ZOrigin(5)
                    ' accepts it only with IncludeNeighbour.
                    If IncludeNeighbour Then
                        If Labels.Contains(SIRCADdata.Tnam.ZOrigin(num)) Then
                            Return True
                        End If
                    End If

                    ' The label at num - 1 is consulted only from num 2 upward, so for num 0 or 1
                    ' the result rests on the IncludeNeighbour check alone.
                    If num >= 2 Then
                        If Labels.Contains(SIRCADdata.Tnam.ZOrigin(num - 1)) Then
                            Return True
                        End If
                    End If

                    Return False
                End If
        End Select
    End Function

    ''' <summary>
    ''' 傾斜角と閾値による判定を行う
    ''' </summary>
    ''' <returns></returns>
    Private Shared Function IsAngleWithinLimit(r1 As Double, r2 As Double, r3 As Double, r4 As Double, r5 As Double, r6 As Double) As Boolean
        ' StatusCode acts as a threshold in degrees. A value of 0 rejects every member, 90 accepts
        ' every member, and other values of 1 or more are compared with the computed slope.
        ' Negative values fall through to False.
        If Commons.StatusCode = 0 Then
            Return False
        ElseIf Commons.StatusCode = 90 Then
            Return True
        End If

        If Commons.StatusCode >= 1 Then
            Dim YOKO As Double = 0.0
            ' Weight is the vertical difference between r3 and r6. YOKO is passed to CalcDistance
            ' together with the (r1, r2) and (r4, r5) pairs and is then used as the horizontal
            ' run.
            Dim Weight = Math.Abs(r6 - r3)
            CalcFigure.CalcDistance(r1, r2, r4, r5, YOKO)
            ' Atan2 of rise over run gives the slope angle, which is then converted to degrees. A
            ' rise of 3 and a run of 3 gives 45, which passes a StatusCode of 30 but not one of
            ' 60. A zero run with a nonzero rise gives 90.
            Dim Tangent = Math.Atan2(Weight, YOKO)
            Dim sterad As Double = Tangent * (180 / Math.PI)

            If Math.Abs(sterad) >= Commons.StatusCode Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' コンクリートの素材Indexを返す
    ''' </summary>
    ''' <param name="polyRec">照合SIRCADの部位のPolyrec</param>
    ''' <returns></returns>
    Private Shared Function FindConcreteMaterialIndex(polyRec As Integer) As Integer

        ' num stays -1 only when neither the specific material nor the default material is found.
        Dim num As Integer = -1
        Dim mat As String = ""
        ' MaterialArray_Conc is scanned from index 1, so slot 0 is never considered. The first
        ' record with the requested PolyRec supplies ConcFC, which is formatted into the resource
        ' format string to form the search text.
        For i = 1 To UBound(SIRCADdata.MaterialArray_Conc)
            If SIRCADdata.MaterialArray_Conc(i).PolyRec = polyRec Then
                mat = String.Format(App.Resources.EncodedStringTable.DecodeAt17032Len10(), SIRCADdata.MaterialArray_Conc(i).ConcFC)
                Exit For
            End If
        Next

        If mat <> "" Then
            ' The search text is looked for as a substring of each upper-cased Revit material
            ' name, and the first material that contains it wins.
            For i = 0 To UBound(RevitUtils.con_Materials)
                If InStr(StrConv(RevitUtils.con_Materials(i).MaterialName, VbStrConv.Uppercase), mat) > 0 Then
                    num = i
                    Exit For
                End If
            Next

        End If

        ' If the PolyRec had no record, or no material name contained the text, this loop picks
        ' the material whose name exactly equals the resource default name.
        If num = -1 Then
            ' 見つからない場合はデフォルト材料
            For i = 0 To UBound(RevitUtils.con_Materials)
                If RevitUtils.con_Materials(i).MaterialName = App.Resources.EncodedStringTable.DecodeDefaultMaterialName() Then
                    num = i
                    Exit For
                End If
            Next
        End If

        Return num
    End Function

    ''' <summary>
    ''' 鉄骨の素材Indexを返す
    ''' </summary>
    ''' <param name="polyRec">照合SIRCADの部位のPolyrec</param>
    ''' <returns></returns>
    Private Shared Function GetSteelMaterialIndex(polyRec As Integer, di As DiffIndex, Optional xb As Integer = -1, Optional isSmall As Boolean = True) As Integer
        Dim mat As String = ""
        ' Each DiffIndex reads a different slot of the matching record's MM array: Column uses
        ' MM(1), or MM(2) when xb is 1; Girder uses MM(3); Brace prefers MM(3). Any other
        ' DiffIndex leaves mat empty.
        If di = DiffIndex.Column Then
            Dim max As Integer = UBound(SIRCADdata.MaterialArray_Steel)
            For i = 1 To max
                If SIRCADdata.MaterialArray_Steel(i).PolyRec = polyRec Then
                    If xb = 1 Then
                        mat = GetSMat(SIRCADdata.MaterialArray_Steel(i).MM(2))
                    Else
                        mat = GetSMat(SIRCADdata.MaterialArray_Steel(i).MM(1))
                    End If
                    Exit For
                End If
            Next

        ElseIf di = DiffIndex.Girder Then
            Dim max As Integer = UBound(SIRCADdata.MaterialArray_Steel)
            For i = 1 To max
                If SIRCADdata.MaterialArray_Steel(i).PolyRec = polyRec Then
                    mat = GetSMat(SIRCADdata.MaterialArray_Steel(i).MM(3))
                    Exit For
                End If
            Next
        ElseIf di = DiffIndex.Brace Then
            Dim max As Integer = UBound(SIRCADdata.MaterialArray_Steel)
            For i = 1 To max
                If SIRCADdata.MaterialArray_Steel(i).PolyRec = polyRec Then
                    If SIRCADdata.MaterialArray_Steel(i).MM(3) <> "" Then
                        mat = GetSMat(SIRCADdata.MaterialArray_Steel(i).MM(3))
                    Else
                        ' When MM(3) is empty, the first non-empty MM entry is used instead. If
                        ' every entry is empty, an empty string is passed to GetSMat.
                        mat = GetSMat(If(SIRCADdata.MaterialArray_Steel(i).MM.FirstOrDefault(Function(x) x <> ""), ""))
                    End If
                    Exit For
                End If

            Next

            ' This fallback applies when no steel record has this PolyRec or when GetSMat produced
            ' an empty name. A small brace (isSmall, the default) then takes the VBS material, and
            ' any other brace takes the BRAC material.
            If mat = "" Then
                If isSmall Then
                    mat = GetSMat(SIRCADdata.VBS.MAT)
                Else
                    mat = GetSMat(SIRCADdata.BRAC.MAT)
                End If

            End If
        End If

        ' Steel Materialsの中から素材Indexを探す
        Dim max_ As Integer = UBound(RevitUtils.steel_Materials)
        For i = 0 To max_
            ' Names are compared without regard to case by upper-casing both sides. The first
            ' match is returned, and -1 means no steel material has this name. When mat is empty,
            ' only a material with an empty name can match.
            If RevitUtils.steel_Materials(i).MaterialName.ToUpper = mat.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' 入力されたTnam1が指定されているTnam1と一致しているか
    ''' </summary>
    ''' <param name="tnam1"></param>
    ''' <returns></returns>
    Private Shared Function IsInFilterList(di As DiffIndex, tnam1 As String, tnam2 As Integer) As Boolean
        ' tnam1 is upper-cased before the lookup, so DifferenceRows entries must be stored in
        ' upper case to be found.
        If DifferenceRows(di).Contains(tnam1.ToUpper) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Rebuilds the shared BraceCandidates from scratch on every call, discarding earlier results.
    ''' Its slots are indexed by the integer value of DiffIndex.
    ''' </summary>
    Friend Shared Sub CollectMembers()

        ' 照合用の部位一覧を作成する
        Dim doc As Autodesk.Revit.DB.Document = RevitData.RevitCommandData.Application.ActiveUIDocument.Document

        ' 部位の種類ごとのListを作成する
        BraceCandidates = Enumerable.Repeat(Of List(Of BuzaiItem))(New List(Of BuzaiItem), [Enum].GetValues(GetType(DiffIndex)).Length).ToList
        ' Only family types whose upper-cased symbol name equals a KNAM in MappingTable are
        ' collected below. The KNAM values are not upper-cased here, so they must already be in
        ' upper case to match.
        Dim familyNames As List(Of String) = Commons.MappingTable.Select(Function(x) x.Value.Tnam1.KNAM).ToList
        Dim lastIndex As Integer = [Enum].GetValues(GetType(DiffIndex)).Length - 1

        ' Iterating from 0 to lastIndex assumes the DiffIndex values run consecutively from 0.
        ' Select Case compares the integer di directly with the enum members.
        For di = 0 To lastIndex
            BraceCandidates(di) = New List(Of MakeBuzaiForm.BuzaiItem)

            Select Case di

                ' ********** 柱 **********
                Case DiffIndex.Column
                    ' Columns are collected when any of the four column flags is on. The R flags
                    ' admit concrete columns and the S flags admit steel ones; columns of any
                    ' other material are skipped.
                    If ConvertSIRCADSettingData.RChaiFlag = True OrElse ConvertSIRCADSettingData.RPhaiFlag = True OrElse ConvertSIRCADSettingData.SChaiFlag = True OrElse ConvertSIRCADSettingData.SPhaiFlag = True Then
                        Dim fam1_Fi = New FilteredElementCollector(doc)
                        Dim fil = New ElementCategoryFilter(BuiltInCategory.OST_StructuralColumns)
                        Dim elements = fam1_Fi.WherePasses(fil).WhereElementIsNotElementType.ToElements
                        Dim fiins = elements.OfType(Of FamilyInstance)().Where(Function(x) x.StructuralType = StructuralType.Column AndAlso familyNames.Contains(x.Symbol.Name.ToUpper)).ToList
                        For Each f In fiins

                            If f.StructuralMaterialType = StructuralMaterialType.Concrete Then
                                If ConvertSIRCADSettingData.RChaiFlag = False AndAlso ConvertSIRCADSettingData.RPhaiFlag = False Then
                                    Continue For
                                End If
                            ElseIf f.StructuralMaterialType = StructuralMaterialType.Steel Then
                                If ConvertSIRCADSettingData.SChaiFlag = False AndAlso ConvertSIRCADSettingData.SPhaiFlag = False Then
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If

                            Dim newItem = New BuzaiItem With {.Instance = f}

                            Dim BuzaiObj = newItem
                            ' Slanted columns take both endpoints straight from their location
                            ' curve. Vertical columns have only a point, so their two ends are
                            ' rebuilt from the levels.
                            If f.IsSlantedColumn Then
                                '' Stands for the Lines Model

                                Dim Curve As LocationCurve = TryCast(f.Location, LocationCurve)
                                If Curve Is Nothing Then
                                    Continue For
                                End If

                                Dim StartPoint As XYZ = Curve.Curve.GetEndPoint(0)
                                Dim EndPoint As XYZ = Curve.Curve.GetEndPoint(1)
                                BuzaiObj.Point1 = StartPoint
                                BuzaiObj.Point2 = EndPoint
                            Else
                                '' Stands for the Instance Model

                                Dim Location_point As LocationPoint = TryCast(f.Location, LocationPoint)
                                If Location_point Is Nothing Then
                                    Continue For
                                End If

                                Dim LevelObj1 As Level = TryCast(doc.GetElement(f.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM).AsElementId), Level)
                                Dim LevelObj2 As Level = TryCast(doc.GetElement(f.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId), Level)
                                Dim AddedHeight As Double = f.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM).AsDouble
                                Dim AddedHeights As Double = f.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble

                                ' Each Z is rebuilt as level elevation plus offset. A base level
                                ' at 0 with offset 0.5 and a top level at 10 with offset -0.5 give
                                ' a Point1 Z of 0.5, a Point2 Z of 9.5 and a MiddlePoint Z of 5.
                                Dim initXYZ = New XYZ(Location_point.Point.X, Location_point.Point.Y, 0)
                                BuzaiObj.Point1 = initXYZ + (XYZ.BasisZ * (LevelObj1.Elevation + AddedHeight))
                                BuzaiObj.Point2 = initXYZ + (XYZ.BasisZ * (LevelObj2.Elevation + AddedHeights))
                            End If
                            BuzaiObj.MiddlePoint = (BuzaiObj.Point1 + BuzaiObj.Point2) / 2
                            BraceCandidates(di).Add(BuzaiObj)
                        Next
                    End If

                ' ********** 梁 G, B, VB **********
                Case DiffIndex.Girder, DiffIndex.Beam, DiffIndex.Brace

                    ' Girder, Beam and Brace share one framing collection. Each of them is skipped
                    ' outright when neither of its own two flags is on.
                    Select Case di
                        Case DiffIndex.Girder
                            If ConvertSIRCADSettingData.RGhaiFlag = False AndAlso ConvertSIRCADSettingData.SGhaiFlag = False Then
                                Continue For
                            End If

                        Case DiffIndex.Beam
                            If ConvertSIRCADSettingData.RBhaiFlag = False AndAlso ConvertSIRCADSettingData.SBhaiFlag = False Then
                                Continue For
                            End If

                        Case DiffIndex.Brace
                            If ConvertSIRCADSettingData.VBhaiFlag = False AndAlso ConvertSIRCADSettingData.BchaiFlag = False Then
                                Continue For
                            End If
                    End Select

                    ' 構造フレームを取得する
                    Dim fam1_Fi = New FilteredElementCollector(doc)
                    Dim fil = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFraming)
                    Dim elements = fam1_Fi.WherePasses(fil).WhereElementIsNotElementType.ToElements
                    Dim fiins = elements.OfType(Of FamilyInstance)().Where(Function(x) familyNames.Contains(x.Symbol.Name.ToUpper)).ToList
                    Dim ss As List(Of FamilyInstance) = Nothing

                    Select Case di
                        Case DiffIndex.Girder
                            ' The integer value of the family's "Mullions" parameter separates the
                            ' three kinds: 0 for Girder, 1 for Beam and 2 for Brace. Framing with
                            ' any other value is not collected.
                            ss = fiins.Where(Function(x) x.Symbol.Family.GetParameters("Mullions").FirstOrDefault.AsInteger = 0).ToList
                        Case DiffIndex.Beam
                            ss = fiins.Where(Function(x) x.Symbol.Family.GetParameters("Mullions").FirstOrDefault.AsInteger = 1).ToList
                        Case DiffIndex.Brace
                            ss = fiins.Where(Function(x) x.Symbol.Family.GetParameters("Mullions").FirstOrDefault.AsInteger = 2).ToList
                    End Select


                    For Each f In ss

                        ' Concrete framing needs the R flag of its kind, and concrete braces are
                        ' always skipped. Steel framing needs the S flag of its kind, or for
                        ' braces either VBhaiFlag or BchaiFlag. Framing of any other material is
                        ' skipped.
                        If f.StructuralMaterialType = StructuralMaterialType.Concrete Then
                            Select Case di
                                Case DiffIndex.Girder

                                    If ConvertSIRCADSettingData.RGhaiFlag = False Then
                                        Continue For
                                    End If

                                Case DiffIndex.Beam

                                    If ConvertSIRCADSettingData.RBhaiFlag = False Then
                                        Continue For
                                    End If

                                Case DiffIndex.Brace
                                    Continue For

                            End Select
                        ElseIf f.StructuralMaterialType = StructuralMaterialType.Steel Then
                            Select Case di
                                Case DiffIndex.Girder
                                    If ConvertSIRCADSettingData.SGhaiFlag = False Then
                                        Continue For
                                    End If

                                Case DiffIndex.Beam

                                    If ConvertSIRCADSettingData.SBhaiFlag = False Then
                                        Continue For
                                    End If

                                Case DiffIndex.Brace

                                    If ConvertSIRCADSettingData.VBhaiFlag = False AndAlso ConvertSIRCADSettingData.BchaiFlag = False Then
                                        Continue For
                                    End If

                            End Select
                        Else
                            Continue For
                        End If

                        ' Stands for the Lines Model

                        Dim Curve As LocationCurve = TryCast(f.Location, LocationCurve)
                        ' Framing without a location curve has no endpoints to compare, so it is
                        ' skipped.
                        If Curve Is Nothing Then
                            Continue For
                        End If

                        Dim newItem = New BuzaiItem With {.Instance = f}

                        Dim BuzaiObj = newItem
                        Dim StartPoint As XYZ = Curve.Curve.GetEndPoint(0)
                        Dim EndPoint As XYZ = Curve.Curve.GetEndPoint(1)
                        BuzaiObj.Point1 = StartPoint
                        BuzaiObj.Point2 = EndPoint
                        BuzaiObj.MiddlePoint = (BuzaiObj.Point1 + BuzaiObj.Point2) / 2
                        BraceCandidates(di).Add(BuzaiObj)
                    Next


                ' ******** 壁 **********
                Case DiffIndex.Wall
                    ' Every wall is taken when WWhaiFlag is set, with no familyNames check, as
                    ' long as it has a location curve.
                    If ConvertSIRCADSettingData.WWhaiFlag = True Then
                        Dim fam1_Fi = New FilteredElementCollector(doc)
                        Dim fil = New ElementCategoryFilter(BuiltInCategory.OST_Walls)
                        Dim elements = fam1_Fi.WherePasses(fil).WhereElementIsNotElementType.ToElements
                        Dim fiins = elements.OfType(Of Wall)().ToList
                        For Each f In fiins


                            Dim Curve As LocationCurve = TryCast(f.Location, LocationCurve)
                            If Curve Is Nothing Then
                                Continue For
                            End If

                            Dim newItem = New BuzaiItem With {.Instance = f}

                            Dim BuzaiObj = newItem
                            Dim StartPoint As XYZ = Curve.Curve.GetEndPoint(0)
                            Dim EndPoint As XYZ = Curve.Curve.GetEndPoint(1)
                            BuzaiObj.Point1 = StartPoint
                            BuzaiObj.Point2 = EndPoint
                            Dim val = f.Parameter(BuiltInParameter.WALL_BASE_OFFSET).AsDouble

                            ' Both curve ends are raised by the wall's base offset.
                            BuzaiObj.Point1 += New XYZ(0, 0, val)
                            BuzaiObj.Point2 += New XYZ(0, 0, val)
                            ' An element id of -1 in WALL_HEIGHT_TYPE marks a wall with no top
                            ' level. Its top is then the base level elevation plus the base offset
                            ' plus the unconnected height, for example 3 + 0.2 + 2.8 = 6.
                            ' Otherwise the top is the top level's elevation plus the top offset.
                            Dim topLevelId = f.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).AsElementId
                            ' 上部レベルが指定されていない場合
                            If topLevelId.IntegerValue = -1 Then
                                Dim val_unconnect = f.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble

                                Dim LevelObj1 As Level = TryCast(doc.GetElement(f.LevelId), Level)

                                BuzaiObj.Wall_TopZ = LevelObj1.Elevation + val + val_unconnect

                            Else
                                Dim LevelObj1 As Level = TryCast(doc.GetElement(topLevelId), Level)
                                Dim val_level = f.Parameter(BuiltInParameter.WALL_TOP_OFFSET).AsDouble
                                BuzaiObj.Wall_TopZ = LevelObj1.Elevation + val_level

                            End If
                            BraceCandidates(di).Add(BuzaiObj)
                        Next

                    End If

                ' ******** スラブ **********
                Case DiffIndex.Slab
                    ' Floors carry an outline from GetFloorOutline instead of endpoints, and a
                    ' floor is kept only when that outline has at least one point.
                    If ConvertSIRCADSettingData.SLhaiFlag = True Then
                        Dim fam1_Fi = New FilteredElementCollector(doc)
                        Dim fil = New ElementCategoryFilter(BuiltInCategory.OST_Floors)
                        Dim elements = fam1_Fi.WherePasses(fil).WhereElementIsNotElementType.ToElements
                        Dim fiins = elements.OfType(Of Floor)().ToList

                        For Each f In fiins
                            Dim newItem = New BuzaiItem With {.Instance = f}
                            newItem.Slab_Points = GetFloorOutline(f, doc)
                            Dim BuzaiObj = newItem
                            If BuzaiObj.Slab_Points.Count = 0 Then
                                Continue For
                            End If
                            BraceCandidates(di).Add(BuzaiObj)
                        Next
                    End If

                ' * * * * * * * * * 基礎、クイ * * * * * * * * * * * *

                Case DiffIndex.Foundation
                    ' Foundations need the global KisoKuiFlg and at least one of KisoFlag and
                    ' KuiFlag.
                    If GlobalClass.KisoKuiFlg = False Then
                        Continue For
                    End If

                    If ConvertSIRCADSettingData.KisoFlag = False AndAlso ConvertSIRCADSettingData.KuiFlag = False Then
                        Continue For
                    End If

                    Dim fam1_Fi = New FilteredElementCollector(doc)
                    Dim fil = New ElementCategoryFilter(BuiltInCategory.OST_StructuralFoundation)
                    Dim elements = fam1_Fi.WherePasses(fil).WhereElementIsNotElementType.ToElements
                    Dim fiins = elements.OfType(Of FamilyInstance)().Where(Function(x) x.StructuralType = StructuralType.Footing AndAlso familyNames.Contains(x.Symbol.Name.ToUpper)).ToList
                    For Each f In fiins

                        ' The instance has already passed the familyNames filter, so a
                        ' MappingTable entry with this KNAM exists. Its key becomes tnam1, and if
                        ' several entries share the KNAM, the first one is used.
                        Dim tnam1 = Commons.MappingTable.FirstOrDefault(Function(x) x.Value.Tnam1.KNAM = f.Symbol.Name.ToUpper).Key

                        ' Whether the key contains the resource text decides the kind. Such
                        ' entries need KuiFlag and are stored with IsPile set to True; all others
                        ' need KisoFlag.
                        If tnam1.Contains(App.Resources.EncodedStringTable.DecodeText303()) Then
                            If ConvertSIRCADSettingData.KuiFlag = False Then
                                Continue For
                            End If
                        Else
                            If ConvertSIRCADSettingData.KisoFlag = False Then
                                Continue For
                            End If
                        End If

                        ' 配置点を取得する
                        Dim foundationLocation As LocationPoint = TryCast(f.Location, LocationPoint)
                        If foundationLocation Is Nothing Then
                            ' 点情報がない場合
                            Continue For
                        End If

                        ' Foundations store only Point1, the placement point. Those without a
                        ' LocationPoint were skipped above.
                        Dim newItem = New BuzaiItem With {.Instance = f}

                        Dim BuzaiObj = newItem
                        BuzaiObj.Point1 = foundationLocation.Point
                        BuzaiObj.IsPile = tnam1.Contains(App.Resources.EncodedStringTable.DecodeText303())
                        BraceCandidates(di).Add(BuzaiObj)
                    Next
            End Select

        Next


    End Sub
End Class
