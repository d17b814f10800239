' Turns one SIRCAD polygon record into Revit walls and can also cut rectangular openings into
' them. TryBuildWall reads the polygon's source record to get a floor number, a grid bounding box
' and a plain-wall flag. It exits early when no grid cell of that box falls in the convert area;
' otherwise it resolves the wall type and hands off to CreateWallElements and, when OOhaiFlag is
' set, to CreateOpenings. CreateWallElements builds a four-point mid-plane profile for each solid.
' It either reuses a matched existing wall (Difference mode) or creates a profile wall with an
' associated analytical panel, then sets base and top constraints. The newWall and wallCreated
' values it passes back by reference decide which wall CreateOpenings cuts and how opening heights
' are offset, while shared state lives in SIRCADdata, RevitData and the progress label GuageLbl2.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits Form


#Region "Slab,Wall,Opening......Difference"
    ''' <summary>
    ''' Returns True both when walls were processed and when the polygon lies wholly outside the
    ''' convert area. It returns False only when the station kind is unknown, the wall type cannot
    ''' be obtained, or wall creation throws. polygonIndex is ByRef but is only read here.
    ''' </summary>
    Private Function TryBuildWall(ByRef polygonIndex As Integer) As Boolean
        Dim uiApp As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        ' wallSet is replaced by the result of CreateWallElements and is only forwarded to
        ' CreateOpenings.
        Dim wallSet As ElementSet = uiApp.Application.Create.NewElementSet()

        ' newWall and wallCreated are filled by reference in CreateWallElements; after its loop
        ' newWall holds the wall of the last solid processed, and that wall becomes the opening
        ' host.
        Dim newWall As Autodesk.Revit.DB.Wall = Nothing
        Dim haiFile As String = SIRCADdata.PolygonArrayNew(polygonIndex).HaiFile
        Dim haiRec As Integer = SIRCADdata.PolygonArrayNew(polygonIndex).HaiRec
        Dim staFile As String = SIRCADdata.PolygonArrayNew(polygonIndex).StaFile
        Dim staRec As Integer = SIRCADdata.PolygonArrayNew(polygonIndex).StaRec

        Dim sinSx As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SinSx
        Dim sinSy As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SinSy
        Dim sinEx As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SinEx
        Dim sinEy As Double = SIRCADdata.PolygonArrayNew(polygonIndex).SinEy

        ' indexA, indexB, floorNo and subIndex are filled by the ScadTool lookups below; floorNo
        ' later picks the levels and the convert-area layer.
        Dim indexA As Integer = 0
        Dim indexB As Integer = 0
        Dim floorNo As Integer = 0
        Dim subIndex As Integer = 0
        Dim partFlag As String
        ' isPlainWall keeps its False default wherever a branch below leaves it unset, for example
        ' a matching PartFlag with all four side values at zero, or the third record kind.
        Dim isPlainWall As Boolean = False
        Dim wallCreated As Boolean = False
        Dim inArea As Boolean = False
        ' minX..maxX and minY..maxY form the grid bounding box that is scanned for the convert
        ' area; if haiFile matches no case they stay 0, and only cell (0,0) on floor 0 is checked.
        Dim minX As Integer = 0
        Dim maxX As Integer = 0
        Dim minY As Integer = 0
        Dim maxY As Integer = 0

        ' Each case loads the matching record into a shared SIRCADdata field and orders its start
        ' and end grid coordinates so that min is not above max.
        Select Case haiFile
            Case EncodedStringTable.DecodeText307()
                ScadTool.AGhiRec(haiRec, indexA, indexB, floorNo, subIndex)
                SIRCADdata.WWH = SIRCADdata.WWhai(indexA, indexB, floorNo, subIndex)
                partFlag = SIRCADdata.WWH.PartFlag
                ' With the matching PartFlag, a positive KOSIDE or TAREDE wins over a positive
                ' LSODEDE or RSODEDE; any other PartFlag counts as a plain wall.
                If partFlag = EncodedStringTable.DecodeAt94Len2() Then
                    If SIRCADdata.WWH.KOSIDE > 0 Or SIRCADdata.WWH.TAREDE > 0 Then
                        isPlainWall = False
                    ElseIf SIRCADdata.WWH.LSODEDE > 0 Or SIRCADdata.WWH.RSODEDE > 0 Then
                        isPlainWall = True
                    End If
                Else
                    isPlainWall = True
                End If
                minX = SIRCADdata.WWH.STX : maxX = SIRCADdata.WWH.ENX : minY = SIRCADdata.WWH.STY : maxY = SIRCADdata.WWH.ENY
                ' Swaps reversed ends so the scan loops below run upward; for example, STX 7 and
                ' ENX 3 give minX 3 and maxX 7.
                If minX > maxX Then minX = SIRCADdata.WWH.ENX : maxX = SIRCADdata.WWH.STX
                If minY > maxY Then minY = SIRCADdata.WWH.ENY : maxY = SIRCADdata.WWH.STY

            Case EncodedStringTable.DecodeXWallFile()
                Dim memberIndex As Integer = 0
                Dim recordIndex As Integer = 0
                Dim groupIndex As Integer = 0
                Dim firstRec As Integer = 0
                Dim lastRec As Integer = 0
                ' XWnum holds a record count per group, and the running totals give each group a
                ' 1-based record range. Example XWnum = {0, 3, 2}: group 1 spans 1..3 and group 2
                ' spans 4..5, so haiRec 5 gives memberIndex 2 and recordIndex 5 - 4 + 1 = 2.
                For groupIndex = 0 To UBound(SIRCADdata.XWnum)
                    If SIRCADdata.XWnum(groupIndex) > 0 Then
                        firstRec = lastRec + 1
                    Else
                        ' An empty group gets the one-value range lastRec..lastRec, which an
                        ' earlier group ending at the same total reaches first.
                        firstRec = lastRec
                    End If
                    lastRec = lastRec + SIRCADdata.XWnum(groupIndex)
                    If firstRec <= haiRec AndAlso haiRec <= lastRec Then
                        memberIndex = groupIndex : recordIndex = haiRec - firstRec + 1
                        Exit For
                    End If
                Next
                ' If no range contains haiRec, memberIndex and recordIndex stay 0 and record (0,
                ' 0) is read.
                floorNo = memberIndex
                SIRCADdata.XWH = SIRCADdata.XWhai(floorNo, recordIndex)

                ' Any nonzero DW, UW, RW or LW marks the wall as not plain.
                If SIRCADdata.XWH.DW = 0 AndAlso SIRCADdata.XWH.UW = 0 AndAlso SIRCADdata.XWH.RW = 0 AndAlso SIRCADdata.XWH.LW = 0 Then
                    isPlainWall = True
                Else
                    isPlainWall = False
                End If
                minX = SIRCADdata.XWH.STX : maxX = SIRCADdata.XWH.ENX : minY = SIRCADdata.XWH.STY : maxY = SIRCADdata.XWH.ENY
                If minX > maxX Then minX = SIRCADdata.XWH.ENX : maxX = SIRCADdata.XWH.STX
                If minY > maxY Then minY = SIRCADdata.XWH.ENY : maxY = SIRCADdata.XWH.STY

            Case EncodedStringTable.DecodeText308()
                ScadTool.AIndNode(haiRec, indexA, indexB, floorNo)
                ' subIndex follows the longer direction of the polygon's start/end span. For
                ' example, start (0,0) and end (100,5000) give spanX 100 < spanY 5000, so subIndex
                ' is 1; equal spans give 0. The record itself is read with three indices only.
                Dim spanX As Double = Math.Abs(sinEx - sinSx)
                Dim spanY As Double = Math.Abs(sinEy - sinSy)

                If spanX < spanY Then
                    subIndex = 1
                Else
                    subIndex = 0
                End If

                SIRCADdata.YUKAH = SIRCADdata.YUKAhai(indexA, indexB, floorNo)
                minX = SIRCADdata.YUKAH.STX : maxX = SIRCADdata.YUKAH.ENX : minY = SIRCADdata.YUKAH.STY : maxY = SIRCADdata.YUKAH.ENY
                If minX > maxX Then minX = SIRCADdata.YUKAH.ENX : maxX = SIRCADdata.YUKAH.STX
                If minY > maxY Then minY = SIRCADdata.YUKAH.ENY : maxY = SIRCADdata.YUKAH.STY

            Case EncodedStringTable.DecodeWallTNFile()
                ' AIndNodeTN resolves floorNo and subIndex straight from haiFile and haiRec; the
                ' plain-wall test then works the same way as in the first case.
                ScadTool.AIndNodeTN(haiFile, haiRec, floorNo, subIndex)

                SIRCADdata.WWTH = SIRCADdata.WWThai(floorNo, subIndex)
                partFlag = SIRCADdata.WWTH.PartFlag
                If partFlag = EncodedStringTable.DecodeAt94Len2() Then
                    If SIRCADdata.WWTH.KOSIDE > 0 Or SIRCADdata.WWTH.TAREDE > 0 Then
                        isPlainWall = False
                    ElseIf SIRCADdata.WWTH.LSODEDE > 0 Or SIRCADdata.WWTH.RSODEDE > 0 Then
                        isPlainWall = True
                    End If
                Else
                    isPlainWall = True
                End If

                minX = SIRCADdata.WWTH.STX : maxX = SIRCADdata.WWTH.ENX : minY = SIRCADdata.WWTH.STY : maxY = SIRCADdata.WWTH.ENY
                If minX > maxX Then minX = SIRCADdata.WWTH.ENX : maxX = SIRCADdata.WWTH.STX
                If minY > maxY Then minY = SIRCADdata.WWTH.ENY : maxY = SIRCADdata.WWTH.STY
        End Select

        Dim ix As Integer = 0
        Dim iy As Integer = 0
        Dim levelNo As Integer = floorNo
        ' Scans every grid cell of the bounding box on floor levelNo and stops at the first one
        ' that CheckConvertArea accepts for the Wall category.
        For ix = minX To maxX
            For iy = minY To maxY
                If ScadTool.CheckConvertArea(ix, iy, levelNo, SIRCADdata.ConvAllSkeleton, DiffIndex.Wall) Then
                    inArea = True
                End If
                If inArea = True Then Exit For
            Next
            If inArea = True Then Exit For
        Next

        ' A wall wholly outside the convert area is skipped but still returns True, the same
        ' result as a processed wall.
        If inArea = False Then
            Return True
        End If


        ' The station file name, with spaces removed by NoSpc, selects which station table staRec
        ' indexes. For the second kind only ATU is copied into WWS, so the other fields of WWS
        ' keep whatever values they already had.
        Dim staKind As String = MyboxLib.NoSpc(staFile)
        Select Case staKind
            Case EncodedStringTable.DecodeText309()
                SIRCADdata.WWS = SIRCADdata.WWWsta(staRec)
            Case EncodedStringTable.DecodeText310()
                SIRCADdata.BWS = SIRCADdata.BWWsta(staRec)
                SIRCADdata.WWS.ATU = SIRCADdata.BWS.ATU
            Case Else
                Return False
        End Select

        Dim wallType As WallType = Nothing
        RevitData.BuzaiFlag = EncodedStringTable.DecodeText355()
        Dim failed As Boolean = False
        Try
            ' Each step shows a status text in GuageLbl2 and calls DoEvents so the form can
            ' repaint while the Revit work runs on the same thread.
            GuageLbl2.Text = ""
            GuageLbl2.Visible = True
            GuageLbl2.Text = "Wall Type..."
            GuageLbl2.Refresh()
            Application.DoEvents()

            wallType = GetOrCreateWallType(uiApp, polygonIndex, floorNo, staFile)

            GuageLbl2.Visible = False
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()
            ' A missing type returns False from inside the Try; the label is already hidden at
            ' that point.
            If wallType Is Nothing Then
                Return False
            End If

        Catch
            ' Any exception from the type lookup is swallowed and turned into a False result.
            Application.DoEvents()
            failed = True

        End Try
        If failed Then
            Return False
        End If

        failed = False
        Dim panelId As ElementId = Nothing
        Dim panelPoints As New List(Of XYZ)

        Try
            GuageLbl2.Text = ""
            GuageLbl2.Visible = True
            GuageLbl2.Text = "Make Buzai..."
            GuageLbl2.Refresh()
            Application.DoEvents()

            ' Exceptions that CreateWallElements logs and rethrows end here as False. A Nothing
            ' result from Difference mode is not an exception, so it falls through with wallSet
            ' set to Nothing.
            wallSet = CreateWallElements(uiApp, doc, wallType, polygonIndex, floorNo, newWall, isPlainWall, wallCreated, panelId, panelPoints)

            GuageLbl2.Visible = False
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()
        Catch

            Application.DoEvents()
            failed = True

        End Try
        If failed Then Return False

        ' Openings are cut only when OOhaiFlag is set. Any exception while cutting them is
        ' ignored, so the wall result stays True.
        If ConvertSIRCADSettingData.OOhaiFlag = True Then
            Try

                CreateOpenings(uiApp, doc, wallSet, polygonIndex, floorNo, newWall, wallCreated, panelId, panelPoints)

            Catch

            End Try
            GuageLbl2.Visible = False
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()
            Application.DoEvents()
        End If


        Return True
    End Function

    ''' <summary>
    ''' Cuts rectangular openings into hostWall, one for each solid of each opening polygon found
    ''' for this wall's source record. In Difference mode it first deletes the openings the wall
    ''' already hosts; if the wall's type is filtered or the floor is not selected, it returns
    ''' without touching anything.
    ''' </summary>
    Private Sub CreateOpenings(ByVal uiApp As UIApplication, ByVal doc As Document, ByVal wallSet As ElementSet, ByVal polygonIndex As Integer, ByVal floorNo As Integer, ByVal hostWall As Wall, ByVal wallCreated As Boolean, ByVal panelId As ElementId, ByVal panelPoints As List(Of XYZ))
        Dim haiFile As String = SIRCADdata.PolygonArrayNew(polygonIndex).HaiFile
        Dim haiRec As Integer = SIRCADdata.PolygonArrayNew(polygonIndex).HaiRec

        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then

            ' hostWall is dereferenced here, so a Nothing host throws; its upper-cased type name
            ' is checked against the filter list.
            If IsInFilterList(DiffIndex.Wall, (hostWall.WallType.Name).ToUpper, floorNo) Then
                Return
            End If
            If IsInSelectedOrigin(floorNo, DiffIndex.Wall) = False Then
                Return
            End If
            ' Collects the rectangular wall openings whose Host is this wall, so that the loop
            ' below recreates them from the current polygon data rather than adding to them.
            Dim hostOpenings = From MyOpening In New FilteredElementCollector(doc).WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_SWallRectOpening)).WhereElementIsNotElementType().ToElements().OfType(Of Autodesk.Revit.DB.Opening)()
                               Where MyOpening.Host IsNot Nothing AndAlso MyOpening.Host.Id = hostWall.Id

            Dim Items As List(Of Autodesk.Revit.DB.ElementId) = (From MyOpening In hostOpenings Select MyOpening.Id).ToList
            If Items.Count > 0 Then
                doc.Delete(Items)
            End If
        End If


        '穴掘り
        Dim openingRecs As Integer() = New Integer(0) {}
        Dim failed As Boolean = False
        Try
            GuageLbl2.Text = ""
            GuageLbl2.Visible = True
            GuageLbl2.Text = "Opn_SearchRec..."
            GuageLbl2.Refresh()
            ' FindPolygonIndices returns a 1-based array whose element 0 is not used, so a UBound
            ' of 0 means there are no opening polygons and nothing is cut.
            openingRecs = FindPolygonIndices(haiFile, haiRec)
            Application.DoEvents()

            GuageLbl2.Visible = False
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()
            If UBound(openingRecs) = 0 Then
                Return
            End If
        Catch
            Application.DoEvents()
            failed = True

        End Try
        If failed Then Return

        ' Uses the same level pairing as CreateWallElements: floor Nspz+1 uses itself as top, and
        ' Nspz+2 wraps to floor 1. Only the base elevation is used below.
        Dim baseNo As Integer = floorNo
        Dim topNo As Integer = floorNo + 1
        If floorNo = SIRCADdata.Nspz + 1 Then topNo = floorNo
        If floorNo = SIRCADdata.Nspz + 2 Then topNo = 1

        Dim flagBot As Autodesk.Revit.DB.Level = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(baseNo))
        Dim flagTop As Autodesk.Revit.DB.Level = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(topNo))
        Dim Elv_bot As Double = flagBot.Elevation
        Dim Elv_Top As Double = flagTop.Elevation


        ' Each opening solid is reduced to its corners 1 and 8, which NewOpening takes as the two
        ' opposite points of the rectangle on the wall.
        For t1 As Integer = 1 To UBound(openingRecs)

            Dim Rec_Num As Integer = openingRecs(t1)
            Dim SolidA As Integer = SIRCADdata.PolygonArrayNew(Rec_Num).SolidNum '受け形状

            For s1 As Integer = 1 To SolidA
                ' Coordinates are shifted by the Revit origin in the source units before
                ' ConvertTool.mm2inch converts them, the same transform the wall profile uses.
                Dim AXsPoint As Double = ConvertTool.mm2inch(SIRCADdata.PolygonArrayNew(Rec_Num).SolidN(s1).XYZ(1).X + ConvertTool.inch2mm(RevitData.RevitOriginX))
                Dim AYsPoint As Double = ConvertTool.mm2inch(SIRCADdata.PolygonArrayNew(Rec_Num).SolidN(s1).XYZ(1).Y + ConvertTool.inch2mm(RevitData.RevitOriginY))
                Dim AXePoint As Double = ConvertTool.mm2inch(SIRCADdata.PolygonArrayNew(Rec_Num).SolidN(s1).XYZ(8).X + ConvertTool.inch2mm(RevitData.RevitOriginX))
                Dim AYePoint As Double = ConvertTool.mm2inch(SIRCADdata.PolygonArrayNew(Rec_Num).SolidN(s1).XYZ(8).Y + ConvertTool.inch2mm(RevitData.RevitOriginY))
                Dim ZsPoint As Double = 0
                Dim ZePoint As Double = 0

                ' When a wall was created or reused, Z stays absolute like the wall profile;
                ' otherwise the base level elevation is subtracted, giving a height relative to
                ' that level.
                If wallCreated = True Then
                    ZsPoint = ConvertTool.mm2inch(SIRCADdata.PolygonArrayNew(Rec_Num).SolidN(s1).XYZ(1).z + ConvertTool.inch2mm(RevitData.RevitOriginZ) + SIRCADdata.Z1level)
                    ZePoint = ConvertTool.mm2inch(SIRCADdata.PolygonArrayNew(Rec_Num).SolidN(s1).XYZ(8).z + ConvertTool.inch2mm(RevitData.RevitOriginZ) + SIRCADdata.Z1level)
                Else
                    ZsPoint = ConvertTool.mm2inch(SIRCADdata.PolygonArrayNew(Rec_Num).SolidN(s1).XYZ(1).z + ConvertTool.inch2mm(RevitData.RevitOriginZ - Elv_bot) + SIRCADdata.Z1level)
                    ZePoint = ConvertTool.mm2inch(SIRCADdata.PolygonArrayNew(Rec_Num).SolidN(s1).XYZ(8).z + ConvertTool.inch2mm(RevitData.RevitOriginZ - Elv_bot) + SIRCADdata.Z1level)
                End If

                Dim startPt As XYZ = New XYZ(AXsPoint, AYsPoint, ZsPoint)
                Dim endPt As XYZ = New XYZ(AXePoint, AYePoint, ZePoint)

                ' An exception here stops the remaining openings; TryBuildWall ignores it and then
                ' hides the label.
                Dim newOpening As Autodesk.Revit.DB.Opening = doc.Create.NewOpening(hostWall, startPt, endPt)

            Next

        Next
        System.Windows.Forms.Application.DoEvents()
        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()
    End Sub


    ''' <summary>
    ''' Builds one wall per solid of the polygon and returns them. Degenerate geometry or a creation
    ''' that yields no wall returns an empty set; a creation exception is logged and passed on. In
    ''' Difference mode it returns Nothing when the floor is not
    ''' selected or new walls are not allowed.
    ''' </summary>
    Private Function CreateWallElements(ByVal uiApp As UIApplication, ByVal doc As Document, ByVal wallType As WallType, ByVal polygonIndex As Integer, ByVal floorNo As Integer, ByRef newWall As Wall, ByVal isPlainWall As Boolean, ByRef wallCreated As Boolean, ByRef panelId As ElementId, ByRef panelPoints As List(Of XYZ)) As ElementSet

        ' wallSet collects one entry per solid that completes. The early exits return a fresh
        ' empty set or Nothing instead, so walls built for earlier solids are not in those
        ' results.
        Dim wallSet As ElementSet = uiApp.Application.Create.NewElementSet()
        Dim creationApp As Autodesk.Revit.Creation.Application = uiApp.Application.Create
        Dim creationDoc As Autodesk.Revit.Creation.Document = uiApp.ActiveUIDocument.Document.Create
        Dim solidCount As Integer = SIRCADdata.PolygonArrayNew(polygonIndex).SolidNum
        Dim solidIndex As Integer

        For solidIndex = 1 To solidCount

            '新しい壁
            newWall = Nothing
            Dim curves As IList(Of Autodesk.Revit.DB.Curve) = New List(Of Autodesk.Revit.DB.Curve)()
            Dim points As List(Of XYZ) = New List(Of XYZ)()

            Dim topZ As Double
            Dim baseZ As Double
            Dim edgeDir As XYZ
            Dim diagDir As XYZ
            Dim normal As XYZ
            Dim sideDir As XYZ

            Dim side0 As Double
            Dim side3 As Double

            Dim baseNo As Integer
            Dim topNo As Integer
            Dim baseLevel As Level
            Dim topLevel As Level

            ' Builds the four profile points as the midpoints of vertex pairs (1,2), (5,6), (8,7)
            ' and (4,3) of the eight-vertex solid, in that order, offset by the Revit origin and
            ' Z1level.
            For kk As Integer = 1 To 4
                Dim jj1 As Integer = 0 : Dim jj2 As Integer = 0
                Select Case kk
                    Case 1
                        jj1 = 1 : jj2 = 2
                    Case 2
                        jj1 = 5 : jj2 = 6
                    Case 3
                        jj1 = 8 : jj2 = 7
                    Case 4
                        jj1 = 4 : jj2 = 3
                End Select
                Dim midX As Double = (SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(solidIndex).XYZ(jj1).X + SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(solidIndex).XYZ(jj2).X) / 2
                Dim midY As Double = (SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(solidIndex).XYZ(jj1).Y + SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(solidIndex).XYZ(jj2).Y) / 2
                Dim midZ As Double = (SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(solidIndex).XYZ(jj1).z + SIRCADdata.PolygonArrayNew(polygonIndex).SolidN(solidIndex).XYZ(jj2).z) / 2

                points.Add((New XYZ(ConvertTool.mm2inch(midX + ConvertTool.inch2mm(RevitData.RevitOriginX)), ConvertTool.mm2inch(midY + ConvertTool.inch2mm(RevitData.RevitOriginY)), ConvertTool.mm2inch(midZ + ConvertTool.inch2mm(RevitData.RevitOriginZ) + SIRCADdata.Z1level))))

            Next
            ' topZ comes from points 2 and 3 and baseZ from points 0 and 1, so points 0–1 act as
            ' the bottom edge and points 2–3 as the top edge.
            topZ = Math.Max(points(2).Z, points(3).Z)
            baseZ = Math.Min(points(0).Z, points(1).Z)

            edgeDir = (points(1) - points(0)).Normalize()
            diagDir = (points(2) - points(0)).Normalize()
            normal = edgeDir.CrossProduct(diagDir).Normalize()
            sideDir = normal.CrossProduct((points(2) - points(1)).Normalize()).Normalize()
            side0 = (points(0) - points(1)).Normalize().DotProduct(sideDir)
            side3 = (points(3) - points(1)).Normalize().DotProduct(sideDir)
            If (Math.Sign(side0) * Math.Sign(side3) < 0) Then
                Dim tmp As XYZ
                tmp = points(2)
                points(2) = points(3)
                points(3) = tmp
            End If

            ' Closes the profile with four lines, the last running from point 3 back to point 0.
            ' Any edge no longer than ShortCurveTolerance aborts the whole call with an empty set,
            ' because Line.CreateBound cannot build it.
            For facePointNodeNumber As Integer = 0 To points.Count - 1
                Dim pointIndex1 As Integer = facePointNodeNumber
                Dim pointIndex2 As Integer = facePointNodeNumber + 1

                If pointIndex2 > points.Count - 1 Then
                    pointIndex2 = 0
                End If

                Dim edgeStart As XYZ = points(pointIndex1)
                Dim edgeEnd As XYZ = points(pointIndex2)

                If edgeStart.DistanceTo(edgeEnd) <= uiApp.Application.ShortCurveTolerance Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText443())
                    Return uiApp.Application.Create.NewElementSet()
                End If

                '新しい壁　最後のCurve追加
                Dim edgeLine As Line = Autodesk.Revit.DB.Line.CreateBound(edgeStart, edgeEnd)
                curves.Add(CType(edgeLine, Autodesk.Revit.DB.Curve))

            Next

            System.Windows.Forms.Application.DoEvents()

            ' The top level is the next floor, except floor Nspz+1, which tops at its own level
            ' and so gets an unconnected height below, and Nspz+2, which tops at floor 1.
            baseNo = floorNo
            topNo = floorNo + 1
            If floorNo = SIRCADdata.Nspz + 1 Then topNo = floorNo
            If floorNo = SIRCADdata.Nspz + 2 Then topNo = 1
            baseLevel = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(baseNo))
            topLevel = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(topNo))

            '新しい壁　始点、終点の追加
            Dim baseStart As New XYZ(points(0).X, points(0).Y, baseZ)
            Dim baseEnd As New XYZ(points(1).X, points(1).Y, baseZ)
            '新しい壁　StartPoint、EndPoint宣言
            Dim StartPoint As XYZ = baseStart
            Dim EndPoint As XYZ = baseEnd

            If StartPoint.DistanceTo(EndPoint) <= uiApp.Application.ShortCurveTolerance Then
                Convertlog.Log.wm(EncodedStringTable.DecodeText443())
                Return uiApp.Application.Create.NewElementSet()
            End If

            '新しい壁　高さZ変数宣言
            Dim zbottom As Double = 0.0
            Dim lt1 As Double
            Dim lt2 As Double

            '新しい壁　高さZの設定
            lt1 = points(3).Z - points(0).Z
            lt2 = points(2).Z - points(1).Z
            If lt1 > lt2 Then
                zbottom = lt1
            Else
                zbottom = lt2
            End If
            If zbottom <= uiApp.Application.ShortCurveTolerance Then
                Convertlog.Log.wm(EncodedStringTable.DecodeText444())
                Return uiApp.Application.Create.NewElementSet()
            End If

            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                Dim diffKind As DiffIndex = DiffIndex.Wall
                ' Looks for an existing wall candidate whose two points match the base line within
                ' MatchTolerance, first in the same direction and then reversed.
                Dim instanceMatchLine As BuzaiItem = BraceCandidates(diffKind).Find(Function(item) item.Point1.DistanceTo(StartPoint) <= MatchTolerance AndAlso item.Point2.DistanceTo(EndPoint) <= MatchTolerance)
                If instanceMatchLine Is Nothing Then
                    instanceMatchLine = BraceCandidates(diffKind).Find(Function(item) item.Point2.DistanceTo(StartPoint) <= MatchTolerance AndAlso item.Point1.DistanceTo(EndPoint) <= MatchTolerance)
                End If
                Dim existingWall As Wall = If(instanceMatchLine Is Nothing, Nothing, TryCast(instanceMatchLine.Instance, Wall))
                Dim typeName As String = If(existingWall IsNot Nothing, existingWall.WallType.Name.ToUpper(), wallType.Name)
                ' A filtered type leaves the wall untouched. The matched wall, or Nothing when
                ' none matched, goes into the set, and the solid is skipped without creating or
                ' changing anything.
                If IsInFilterList(diffKind, typeName.ToUpper(), floorNo) Then
                    newWall = existingWall
                    wallSet.Insert(newWall)
                    Continue For '穴ある場合
                End If

                ' With no match, a new wall is allowed only when the floor is selected and
                ' ConvertFlags(7) is on; otherwise the whole call returns Nothing and the
                ' remaining solids are skipped.
                If instanceMatchLine Is Nothing Then

                    If IsInSelectedOrigin(floorNo, diffKind) = False Then
                        Return Nothing
                    ElseIf ConvertFlags(7) = False Then
                        Return Nothing '穴掘らない、造作は書く場合
                    End If

                Else

                    ' The matched candidate is removed so that a later solid cannot match it
                    ' again.
                    BraceCandidates(diffKind).RemoveAll(Function(item) item Is instanceMatchLine)

                    If IsInSelectedOrigin(floorNo, diffKind) = False Then
                        Return Nothing
                    End If

                    ' Reuse needs both endpoints and the height (Wall_TopZ minus Point1.Z) to
                    ' match within MatchTolerance, and a reused wall has its type switched only
                    ' when it differs. Otherwise the old wall is deleted and newWall stays
                    ' Nothing, so a new wall is created below.
                    If (instanceMatchLine.Point1.DistanceTo(StartPoint) <= MatchTolerance AndAlso instanceMatchLine.Point2.DistanceTo(EndPoint) <= MatchTolerance _
                        AndAlso Math.Abs(instanceMatchLine.Wall_TopZ - instanceMatchLine.Point1.Z - zbottom) <= MatchTolerance) _
                            OrElse (instanceMatchLine.Point2.DistanceTo(StartPoint) <= MatchTolerance AndAlso instanceMatchLine.Point1.DistanceTo(EndPoint) <= MatchTolerance _
                            AndAlso Math.Abs(instanceMatchLine.Wall_TopZ - instanceMatchLine.Point1.Z - zbottom) <= MatchTolerance) Then

                        If existingWall.WallType.Id <> wallType.Id Then
                            existingWall.ChangeTypeId(wallType.Id)
                        End If
                        newWall = existingWall 'すでに書き込まれたデーター
                    Else
                        doc.Delete(existingWall.Id)
                    End If

                End If

            End If

            If newWall Is Nothing Then
                Try
                    ' Creates a structural wall from the closed profile on the base level. Any
                    ' exception is logged and passed to the caller.
                    newWall = Autodesk.Revit.DB.Wall.Create(doc, curves, wallType.Id, baseLevel.Id, True)

                Catch ex As Exception
                    Convertlog.Log.wm(ex.Message)
                    Throw
                End Try
                If newWall Is Nothing Then
                    Convertlog.Log.wm(EncodedStringTable.DecodeText445())
                    Return uiApp.Application.Create.NewElementSet()
                End If

                Convertlog.Log.wm(EncodedStringTable.DecodeText446() & wallType.Name)

                ' Builds an analytical panel on the same profile. points(0) is appended to close
                ' the list, and the last pair (point 0 to itself) has zero length and is skipped
                ' by the tolerance test, which leaves four lines.
                Dim panelCurves As New List(Of Autodesk.Revit.DB.Curve)
                points.Add(points(0))
                For iz As Integer = 0 To points.Count - 1
                    Dim iz2 As Integer

                    iz2 = iz + 1
                    If iz = points.Count - 1 Then
                        iz2 = 0
                    End If

                    If points(iz).DistanceTo(points(iz2)) <= doc.Application.ShortCurveTolerance Then
                        Continue For
                    End If
                    panelCurves.Add(CType(Autodesk.Revit.DB.Line.CreateBound(points(iz), points(iz2)), Autodesk.Revit.DB.Curve))
                Next

                Dim CurveLoop As Autodesk.Revit.DB.CurveLoop = Autodesk.Revit.DB.CurveLoop.Create(panelCurves)
                Dim Panel As Autodesk.Revit.DB.Structure.AnalyticalPanel = Autodesk.Revit.DB.Structure.AnalyticalPanel.Create(doc, CurveLoop)

                If Panel IsNot Nothing Then
                    ' The raw id is cast to BuiltInParameter, and the step is skipped if the panel
                    ' lacks that parameter.
                    Dim NewParamForProject As Autodesk.Revit.DB.Parameter = Panel.Parameter(CType(-1013453, BuiltInParameter))
                    If NewParamForProject IsNot Nothing Then
                        NewParamForProject.Set(6)
                    End If
                    ' Links the analytical panel to the physical wall; panelId and panelPoints
                    ' (five points, with the first repeated at the end) are passed back to the
                    ' caller.
                    Dim assoMgr As Autodesk.Revit.DB.Structure.AnalyticalToPhysicalAssociationManager = Autodesk.Revit.DB.Structure.AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(doc)
                    assoMgr.AddAssociation(Panel.Id, newWall.Id)
                    panelId = Panel.Id
                    panelPoints = New List(Of XYZ)(points)
                End If


            End If

            ' These constraints apply to reused walls as well as new ones, and wallCreated becomes
            ' True in either case.
            If newWall IsNot Nothing Then

                wallCreated = True

                Dim baseOffsetParam As Autodesk.Revit.DB.Parameter
                baseOffsetParam = newWall.Parameter(BuiltInParameter.WALL_BASE_OFFSET)
                If baseOffsetParam IsNot Nothing Then
                    ' The base offset is measured from the base level; for example, baseZ 3.0 on a
                    ' level at 2.0 gives 1.0. A failed Set is logged with the value converted by
                    ' inch2mm, and the work goes on.
                    If (baseOffsetParam.Set(baseZ - baseLevel.Elevation) = False) Then
                        Convertlog.Log.wm(EncodedStringTable.DecodeSetFailedPrefix() & baseOffsetParam.Definition.Name & EncodedStringTable.DecodeSetFailedValue() & ConvertTool.inch2mm(baseZ - baseLevel.Elevation).ToString())

                    End If
                End If

                ' When base and top resolve to the same level, the top is left unconnected
                ' (ElementId -1) with height zbottom. Otherwise the top is attached to topLevel
                ' with an offset that puts it at topZ.
                If baseLevel.Id = topLevel.Id Then 'Below LevelとTop Levelが同じ

                    newWall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).Set(New ElementId(-1))
                    newWall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).Set(zbottom)

                Else 'Below LevelとTop Levelが同じではない

                    newWall.Parameter(BuiltInParameter.WALL_HEIGHT_TYPE).Set(topLevel.Id)
                    newWall.Parameter(BuiltInParameter.WALL_TOP_OFFSET).Set(topZ - topLevel.Elevation)

                End If

            End If
            ' Each solid's wall, whether new or reused, is added to the result set.
            wallSet.Insert(newWall)

        Next

        Return wallSet

    End Function

#End Region

End Class
