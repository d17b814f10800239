' Reconciles structural members already placed in a Revit model against incoming SIRCAD members
' when the conversion runs in difference mode. For each member, ReconcileInstance looks up a
' candidate in BraceCandidates by start point. AdjustEndpoints (or AdjustGridPoints) then maps the
' incoming coordinates onto the grid, and the member's ends are compared within MatchTolerance to
' decide whether the existing instance is kept and retyped or deleted. Each decision is logged
' through paralist. CreateSharedParameters binds text shared parameters to Project Information,
' and the small helpers format points, measure distances and copy points.
Imports Autodesk.Revit.DB
Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites startpoint and endpoint in place, picking a mapping from ConvertFlags(5) and
    ''' ConvertFlags(1). The member vector is taken in mm before either point moves, so the new
    ''' endpoint keeps the original length and direction. MakeGridForm positions are read at x-1 and
    ''' y-1, while SIRCADdata.BasicGrid is read at x and y directly. Results are converted back to
    ''' inches. When both flags are False, the points are left as they are and only converror is
    ''' raised.
    ''' </summary>
    Private Shared Sub AdjustEndpoints(ByRef startpoint As XYZ, ByRef endpoint As XYZ, ByRef converror As Boolean, ByVal origin As XYZ, ByVal endorigin As XYZ, ByVal polygonIndex As Integer, ByVal x As Integer, ByVal y As Integer)
        Dim choosegridxy As Boolean = ConvertFlags(5)
        Dim usesiricad As Boolean = ConvertFlags(1)
        Dim len As XYZ = ConvertTool.inch2mm(endpoint - startpoint)

        If choosegridxy = True AndAlso usesiricad = True Then
            Return
        ElseIf choosegridxy = True AndAlso usesiricad = False Then
            ' The start is snapped to the MakeGridForm grid intersection, and its Z is carried
            ' over in mm. It is then shifted by the polygon's SinSx/SinSy offset from the
            ' BasicGrid base point.
            startpoint = New XYZ(MakeGridForm.XGridPositions(x - 1).Item2, MakeGridForm.YGridPositions(y - 1).Item2, ConvertTool.inch2mm(startpoint.Z))
            Dim currentBasePoint As XYZ = New XYZ(SIRCADdata.BasicGrid.Xpos(x), SIRCADdata.BasicGrid.Ypos(y), 0)
            Dim cp As XYZ = New XYZ(SIRCADdata.PolygonArrayNew(polygonIndex).SinSx, SIRCADdata.PolygonArrayNew(polygonIndex).SinSy, 0)
            Dim distFromcp As XYZ = cp - currentBasePoint
            startpoint = startpoint + distFromcp
            endpoint = startpoint + len
            startpoint = ConvertTool.mm2inch(startpoint)
            endpoint = ConvertTool.mm2inch(endpoint)
        ElseIf choosegridxy = False AndAlso usesiricad = True Then
            ' The existing instance's origin is measured against the MakeGridForm grid
            ' intersection. That offset is then reapplied on top of the BasicGrid position plus
            ' the Revit origin.
            Dim offsetPos As XYZ = New XYZ(ConvertTool.inch2mm(origin.X), ConvertTool.inch2mm(origin.Y), 0)
            Dim originFromEpoint As XYZ = New XYZ(MakeGridForm.XGridPositions(x - 1).Item2, MakeGridForm.YGridPositions(y - 1).Item2, 0)
            Dim originFromBpoint As XYZ = offsetPos - originFromEpoint
            startpoint = New XYZ(SIRCADdata.BasicGrid.Xpos(x), SIRCADdata.BasicGrid.Ypos(y), ConvertTool.inch2mm(startpoint.Z))
            startpoint = startpoint + ConvertTool.inch2mm(New XYZ(RevitData.RevitOriginX, RevitData.RevitOriginY, 0))
            startpoint = startpoint + originFromBpoint
            endpoint = startpoint + len
            startpoint = ConvertTool.mm2inch(startpoint)
            endpoint = ConvertTool.mm2inch(endpoint)
        ElseIf choosegridxy = False AndAlso usesiricad = False Then
            converror = True
        End If

    End Sub
    ''' <summary>
    ''' Only acts in Difference mode; any other mode returns False with ret Nothing and canplace
    ''' True. True is returned from the early filter exits. False is returned after the full match
    ''' or creation path. startpoint and endpoint are ByVal, so the coordinate adjustment below
    ''' changes only local copies.
    ''' </summary>
    Private Shared Function ReconcileInstance(doc As Document, diffIdx As DiffIndex, startGridX As Integer, startGridY As Integer, endGridX As Integer, endGridY As Integer, levelIndex As Integer, polygonIndex As Integer, sinz As Double, edinz As Double, startpoint As XYZ, endpoint As XYZ, ByRef ret As FamilyInstance, ByRef paralist As List(Of String), ByRef fs As FamilySymbol, ByRef canplace As Boolean) As Boolean
        Dim dp As BuzaiItem
        ret = Nothing
        canplace = True
        '削除及び変更の場合
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            ' Matching uses Point1 alone, so the first candidate whose start point is almost equal
            ' is taken even if its end point differs.
            dp = BraceCandidates(diffIdx).Find(Function(s)
                                                   Dim matched As Boolean = s.Point1.IsAlmostEqualTo(startpoint)
                                                   Return matched
                                               End Function)

            If Not dp Is Nothing Then
                Dim fi As FamilyInstance = TryCast(dp.Instance, FamilyInstance)
                Dim word As String = fi.Symbol.Name
                '図面上にある場合
                Dim ret_pleace As Boolean = IsInFilterList(diffIdx, word.ToUpper, levelIndex)
                ' A symbol name found in the filter list for this level keeps the existing
                ' instance untouched.
                If ret_pleace Then
                    ret = fi
                    Return True
                End If

                '図面上にない場合は既存コンポーネントは削除
                BraceCandidates(diffIdx).RemoveAll(Function(e)
                                                       Return e.Point1.IsAlmostEqualTo(startpoint) AndAlso e.Point2.IsAlmostEqualTo(endpoint)
                                                   End Function)

                'SICADにある場合
                Dim ret_pleace2 As Boolean = IsInSelectedOrigin(levelIndex, diffIdx)
                ' Outside the selected origin, ret is Nothing, but the instance is not deleted
                ' here.
                If Not ret_pleace2 Then
                    'SICADにない場合
                    '消す
                    ret = Nothing
                    Return True
                End If

                Dim converror As Boolean = False

                '座標の入れ替え
                If diffIdx = DiffIndex.Column Then
                    AdjustEndpoints(startpoint, endpoint, converror, dp.Point1, dp.Point2, polygonIndex, startGridX, startGridY)
                Else
                    AdjustGridPoints(startpoint, endpoint, converror, dp.Point1, dp.Point2, polygonIndex, startGridX, startGridY, endGridX, endGridY, levelIndex)
                End If

                Dim needmove As Boolean = True
                ' needmove True means keep the existing instance. With a conversion error it is
                ' always kept. Otherwise both ends must lie within MatchTolerance.
                If converror = True Then
                    needmove = True
                Else
                    If diffIdx <> DiffIndex.Girder AndAlso diffIdx <> DiffIndex.Beam Then
                        Dim d1 = MeasureDistance(dp.Point1, startpoint)
                        Dim d2 = MeasureDistance(dp.Point2, endpoint)
                        needmove = d1 <= MatchTolerance AndAlso d2 <= MatchTolerance
                    Else
                        Dim d1 = MeasureDistance(dp.Point1, startpoint, True)
                        Dim d2 = MeasureDistance(dp.Point2, endpoint, True)
                        needmove = d1 <= MatchTolerance AndAlso d2 <= MatchTolerance
                    End If
                End If
                Dim usesicad As ElementId = fi.Id
                If needmove = True Then
                    ' A kept instance is switched to fs only when its type differs, and canplace
                    ' False tells the caller not to place a new one.
                    If Not fi.Symbol.Id = fs.Id Then
                        fi.ChangeTypeId(fs.Id)
                    End If
                    ret = fi
                    canplace = False
                Else
                    '既存を消してから新しい部材を使用する
                    ret = Nothing
                    doc.Delete(fi.Id)
                    BraceCandidates(diffIdx).Remove(dp)
                    canplace = True
                End If
                ' Three log lines are written: the action with the element id, the candidate's
                ' original ends in mm, and the adjusted incoming ends in mm.
                paralist.Add(String.Format(My.Resources.Str_Usesilicad_Success, If(needmove = True, My.Resources.Str_Moved, My.Resources.Str_Deleted), usesicad))
                paralist.Add(String.Format(My.Resources.Str_Comparedsourcecoord_Format, FormatPoint(dp.Point1, True), FormatPoint(dp.Point2, True)))
                paralist.Add(String.Format(My.Resources.Str_Changedsilicadcoord_Format, FormatPoint(startpoint, True), FormatPoint(endpoint, True)))
            Else
                Dim middlePoint As XYZ
                '作成の場合
                Dim word As String = fs.Name
                ' For a new member, a filtered type name, an origin outside the selection, or
                ' ConvertFlags(7) being False each stop creation with True.
                Dim ret_pleace As Boolean = IsInFilterList(diffIdx, word.ToUpper, levelIndex)
                If ret_pleace Then
                    ret = Nothing
                    Return True
                End If
                'SICADにある場合
                Dim ret_pleace2 As Boolean = IsInSelectedOrigin(levelIndex, diffIdx)
                If ret_pleace2 = False Then
                    ret = Nothing
                    Return True
                End If
                If Not ConvertFlags(7) Then
                    ret = Nothing
                    Return True
                End If
                canplace = True
                ' The logged points replace Z with sinz and edinz while keeping the incoming X and
                ' Y.
                Dim sicadsp As XYZ = New XYZ(startpoint.X, startpoint.Y, sinz)
                Dim siicadep As XYZ = New XYZ(endpoint.X, endpoint.Y, edinz)
                paralist.Add(My.Resources.Str_CreateComponent)
                paralist.Add(String.Format(My.Resources.Str_NewColumnBeam_Point, FormatPoint(sicadsp, True), FormatPoint(siicadep, True)))
                '新規作成したいコンーーネントの中点
                middlePoint = (startpoint + endpoint) / 2
                '作成する縦梁のあるリストから中点が一番近いLookPointを取得
                Dim looks = BraceCandidates(diffIdx).Select(Function(a)
                                                                Dim looksPoint As BuzaiItem = a
                                                                Return (looksPoint, looksPoint.MiddlePoint.DistanceTo(middlePoint))
                                                            End Function).ToList
                '最も近い形状の距離
                If looks.Any Then
                    Dim min = looks.Min(Function(b) b.Item2)
                    '同じ距離の形状
                    Dim ls = looks.Find(Function(f)
                                            Return f.Item2 = min
                                        End Function)
                    Dim looksPoint As BuzaiItem = ls.Item1
                    ' The logged distances compare each end of the new member, with its replaced
                    ' Z, to the nearest candidate's ends, converted to mm.
                    paralist.Add(String.Format(My.Resources.Str_NearestComponent_Coordinates_Distance, FormatPoint(looksPoint.Point1, True), FormatPoint(looksPoint.Point2, True), ConvertTool.inch2mm(sicadsp.DistanceTo(looksPoint.Point1)), ConvertTool.inch2mm(siicadep.DistanceTo(looksPoint.Point2)), looksPoint.Instance.Id))
                End If
            End If
            Return False
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns False after rolling back if any step throws. This includes a Nothing file, group or
    ''' definition reached through a member access. The Set result held in param does not affect the
    ''' return value.
    ''' </summary>
    Friend Shared Function CreateSharedParameters(doc As Document) As Boolean
        Dim tran As Transaction = New Transaction(doc, My.Resources.Str_MakeBuzai_DeleteRebarShape)
        Dim ret As Boolean = True
        Dim param As Boolean = True
        Try
            tran.Start()
            Dim currentDef As DefinitionFile = doc.Application.OpenSharedParameterFile
            Dim grps As DefinitionGroups = currentDef.Groups
            ' The group must already exist in the shared parameter file; only the definitions
            ' inside it are created on demand.
            Dim def As DefinitionGroup = grps.Item(My.Resources.Str_DiffDefinitionGroup)
            Dim categories As CategorySet = doc.Application.Create.NewCategorySet
            categories.Insert(doc.Settings.Categories(BuiltInCategory.OST_ProjectInformation))
            Dim binding As InstanceBinding = doc.Application.Create.NewInstanceBinding(categories)

            ' def 定義を取得,無ければ新規作成する.
            For Each name As String In RequiredNames
                Dim det = def.Definitions.Item(name)
                If det Is Nothing Then
                    ' Missing names are created as visible text parameters, then read back so the
                    ' new definition can be bound.
                    Dim opt As ExternalDefinitionCreationOptions = New ExternalDefinitionCreationOptions(name, SpecTypeId.String.Text)
                    opt.Visible = True
                    def.Definitions.Create(opt)
                    det = def.Definitions.Item(name)
                End If
                doc.ParameterBindings.Insert(det, binding)
            Next
            ' Regenerating before LookupParameter lets the bindings just inserted show up on
            ' ProjectInfo.
            doc.Regenerate()

            Dim info As ProjectInfo = doc.ProjectInformation
            For i As Integer = 0 To RequiredNames.Count - 1
                Dim sharedParameterElement As Parameter = info.LookupParameter(RequiredNames(i))
                If sharedParameterElement Is Nothing Then
                    Continue For
                End If
                ' Only the first required name receives a value: the job name followed by the
                ' current date and time as text.
                If i = 0 Then
                    Dim deletedate = $"{SIRCADdata.JobName}{Now}"
                    param = sharedParameterElement.Set(deletedate)
                End If
            Next
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' With Tritty True the point is converted to mm first. Components are joined with commas using
    ''' the default ToString of each Double.
    ''' </summary>
    Friend Shared Function FormatPoint(point As XYZ, Optional Tritty As Boolean = True) As String
        Dim p As XYZ = If(Tritty = True, ConvertTool.inch2mm(point), point)
        Dim x As String = p.X.ToString
        Dim y As String = p.Y.ToString
        Dim z As String = p.Z.ToString
        Dim str As String = $"{x},{y},{z})"
        Return str
    End Function
    ''' <summary>
    ''' With bool True, both Z values are zeroed, giving plan distance. For example, A(0,0,0) and
    ''' B(3,4,10) give 5 instead of about 11.18.
    ''' </summary>
    Friend Shared Function MeasureDistance(ByVal A As XYZ, ByVal B As XYZ, Optional bool As Boolean = False) As Double
        Dim po1 As XYZ = If(bool = True, New XYZ(A.X, A.Y, 0), A)
        Dim po2 As XYZ = If(bool = True, New XYZ(B.X, B.Y, 0), B)
        Return po1.DistanceTo(po2)
    End Function
    Friend Shared Function CopyPoint(pd As XYZ) As XYZ
        Return New XYZ(pd.X, pd.Y, pd.Z)
    End Function
    ''' <summary>
    ''' Holds the points, element id, member kind and label for one change entry.
    ''' </summary>
    Friend Class ChangeRecord
        Friend Points As List(Of XYZ)
        Friend ElementRef As ElementId
        Friend Index As DiffIndex
        Friend Label As String

        Public Sub New()

        End Sub
    End Class
    ''' <summary>
    ''' Describes one existing model member. Point1 and Point2 are the ends matched in
    ''' ReconcileInstance, and MiddlePoint is used for the nearest-member search. Instance is cast
    ''' to FamilyInstance when matched.
    ''' </summary>
    Friend Class BuzaiItem
        Friend Property Point1 As XYZ = New XYZ
        Friend Property Point2 As XYZ = New XYZ
        Friend Property Instance As Element = Nothing
        Friend Property Wall_TopZ As Double = 0
        Friend Property Slab_Points As List(Of XYZ) = Nothing
        Friend Property IsPile As Boolean = False
        Friend Property MiddlePoint As XYZ = New XYZ
    End Class

End Class
