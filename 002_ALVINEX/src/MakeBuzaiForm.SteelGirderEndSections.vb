' Works out where a steel member runs and how its end sections are shaped, fills in missing end
' lengths from solid geometry, and writes the resulting type values onto a Revit family symbol and
' instance. ArrangeSections takes one polygon from SIRCADdata.PolygonArrayNew and may move its end
' points onto matching columns in HashiraItemsA. It then builds left, centre and right section
' records from SIRCADdata.SGS, picks a slope value from SGH.DELNG, and picks a join type by
' probing neighbouring SGhai cells. ComputeLengths uses ClassifySolid and ComputeSolidLength to
' fill SGS.LLL and SGS.RLL, which ArrangeSections reads, so it must run first to have any effect.
' ApplyFamilyParameters writes dimension and material parameters, each group gated by ConvertFlags
' or forceAll.
Imports System.Runtime.InteropServices

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Structure
Imports ALVINEX.RevitData
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

#Region "2次元部材作成　柱　ハイチ"
    ''' <summary>
    ''' Returns the member's end points, join type and slope type through ByRef arguments, and fills
    ''' sections(1) to sections(3). The sections array is used even though it is Optional, so a
    ''' caller must pass an array that reaches index 3 or the section writes will fail.
    ''' </summary>
    Private Sub ArrangeSections(ByVal polyIndex As Integer, ByRef startX As Double, ByRef startY As Double, ByRef startZ As Double,
                                ByRef endX As Double, ByRef endY As Double, ByRef endZ As Double, ByVal level As Integer,
                                ByRef joinType As String, ByRef slopeType As String,
                                Optional ByRef sections As SHariDanmenStructure() = Nothing)
        Dim pointFilter As PointIndexFilter = Nothing
        Dim gridX As Integer = 0
        Dim gridY As Integer = 0
        Dim gridZ As Integer = 0
        Dim gridR As Integer = 0
        Dim px As Double = 0
        Dim py As Double = 0
        Dim pz As Double = 0
        pointFilter = New PointIndexFilter(pointFilter)

        ' Each end point is the polygon's stored coordinate plus the Revit origin passed through
        ' ConvertTool.inch2mm, so everything later in this method works in that shifted frame.
        startX = SIRCADdata.PolygonArrayNew(polyIndex).SinSx + ConvertTool.inch2mm(RevitData.RevitOriginX)
        startY = SIRCADdata.PolygonArrayNew(polyIndex).SinSy + ConvertTool.inch2mm(RevitData.RevitOriginY)
        startZ = SIRCADdata.PolygonArrayNew(polyIndex).SinSz + ConvertTool.inch2mm(RevitData.RevitOriginZ)
        endX = SIRCADdata.PolygonArrayNew(polyIndex).SinEx + ConvertTool.inch2mm(RevitData.RevitOriginX)
        endY = SIRCADdata.PolygonArrayNew(polyIndex).SinEy + ConvertTool.inch2mm(RevitData.RevitOriginY)
        endZ = SIRCADdata.PolygonArrayNew(polyIndex).SinEz + ConvertTool.inch2mm(RevitData.RevitOriginZ)
        ' HaiRec is handed to ScadTool.AGhiRec below; of the grid indices it returns, only gridZ
        ' is used here, to pick the column level.
        Dim haiRec As Integer = SIRCADdata.PolygonArrayNew(polyIndex).HaiRec

        ' Only polygons picked here are snapped onto columns, and the test depends on
        ' QuavoniaFlag. Section setup and join detection below run for every polygon.
        Dim isTarget As Boolean = False
        If SCNPCheck.QuavoniaFlag = 1 Then
            If SIRCADdata.PolygonArrayNew(polyIndex).HaiFile = EncodedStringTable.Decode10482_12() Then isTarget = True
        Else
            ' In this mode a polygon qualifies only when both hold: its StaFile differs from the
            ' table value and its LineID is not 3202.
            If SIRCADdata.PolygonArrayNew(polyIndex).StaFile <> EncodedStringTable.DecodeStaFileText() AndAlso SIRCADdata.PolygonArrayNew(polyIndex).LineID <> 3202 Then isTarget = True
        End If

        If isTarget Then
            ScadTool.AGhiRec(haiRec, gridX, gridY, gridZ, gridR)
            ' The filter bounds are read from SGH after AGhiRec runs. Where is evaluated lazily,
            ' so these bounds must not change while startMatches and endMatches are being walked.
            pointFilter.StartX = SIRCADdata.SGH.STX
            pointFilter.StartY = SIRCADdata.SGH.STY
            pointFilter.EndX = SIRCADdata.SGH.ENX
            pointFilter.EndY = SIRCADdata.SGH.ENY
            ' A list that is Nothing becomes one default element. Its all-zero coordinates fail
            ' the test below, so nothing is snapped on this call or on later calls until the first
            ' element is filled.
            If HashiraItemsA Is Nothing Then
                ReDim HashiraItemsA(0)
            Else
                ' A first element with all six base and top coordinates at zero counts as an empty
                ' column list, and all snapping is skipped.
                If Not (HashiraItemsA(0).CBx = 0 AndAlso HashiraItemsA(0).CBy = 0 AndAlso HashiraItemsA(0).CBz = 0 AndAlso HashiraItemsA(0).CTx = 0 AndAlso HashiraItemsA(0).CTy = 0 AndAlso HashiraItemsA(0).CTz = 0) Then
                    Dim startMatches As IEnumerable(Of HashiraHaiti) = HashiraItemsA.Where(New Func(Of HashiraHaiti, Boolean)(AddressOf pointFilter.MatchesStartPoint))
                    Dim endMatches As IEnumerable(Of HashiraHaiti) = HashiraItemsA.Where(New Func(Of HashiraHaiti, Boolean)(AddressOf pointFilter.MatchesEndPoint))
                    Dim found As Boolean = False

                    '始点側の柱
                    For Each columnItem As HashiraHaiti In startMatches
                        ' Columns whose Z2 equals the member's gridZ are preferred. The loop below
                        ' falls back to columns whose Z equals gridZ, and only the first match is
                        ' used.
                        If columnItem.Z2 = gridZ Then
                            ' The new start point is the XY point that CalcVertical gives for the
                            ' column's CT coordinates against the current line, with Z from
                            ' CalcZpoint. The end point is passed first here, as the fixed point.
                            CalcFigure.CalcVertical(columnItem.CTx, columnItem.CTy, startX, startY, endX, endY, px, py)
                            CalcFigure.CalcZpoint(endX, endY, endZ, startX, startY, startZ, px, py, pz)
                            startX = px
                            startY = py
                            startZ = pz
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        For Each columnItem As HashiraHaiti In startMatches
                            If columnItem.Z = gridZ Then
                                CalcFigure.CalcVertical(columnItem.CTx, columnItem.CTy, startX, startY, endX, endY, px, py)
                                CalcFigure.CalcZpoint(endX, endY, endZ, startX, startY, startZ, px, py, pz)
                                startX = px
                                startY = py
                                startZ = pz
                                found = True
                                Exit For
                            End If
                        Next
                    End If

                    '終点側の柱
                    found = False
                    ' The end side runs after the start side has already moved, so its
                    ' CalcVertical line starts from the snapped start point.
                    For Each columnItem As HashiraHaiti In endMatches
                        If columnItem.Z2 = gridZ Then
                            CalcFigure.CalcVertical(columnItem.CTx, columnItem.CTy, startX, startY, endX, endY, px, py)
                            ' The argument order is reversed from the start side: the start point
                            ' is now the fixed point and the end point is replaced.
                            CalcFigure.CalcZpoint(startX, startY, startZ, endX, endY, endZ, px, py, pz)
                            endX = px
                            endY = py
                            endZ = pz
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        For Each columnItem As HashiraHaiti In endMatches
                            If columnItem.Z = gridZ Then
                                CalcFigure.CalcVertical(columnItem.CTx, columnItem.CTy, startX, startY, endX, endY, px, py)
                                CalcFigure.CalcZpoint(startX, startY, startZ, endX, endY, endZ, px, py, pz)
                                endX = px
                                endY = py
                                endZ = pz
                                found = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If

        '中央断面
        sections(2).LHH = SIRCADdata.SGS.CHH
        ' In the centre record the left flange and web come from LTF/LTW and the right ones from
        ' RTF/RTW. If the solid loop below visits section 2, it overwrites the left side with
        ' CTF/CTW.
        sections(2).LBB = SIRCADdata.SGS.CBB
        sections(2).LTF = SIRCADdata.SGS.LTF
        sections(2).LTW = SIRCADdata.SGS.LTW
        sections(2).LRR = SIRCADdata.SGS.CRR
        sections(2).RHH = SIRCADdata.SGS.CHH
        sections(2).RBB = SIRCADdata.SGS.CBB
        sections(2).RTF = SIRCADdata.SGS.RTF
        sections(2).RTW = SIRCADdata.SGS.RTW
        sections(2).RRR = SIRCADdata.SGS.CRR
        ' All three records start hidden. Only the solid loop and the uniform-section check below
        ' turn any of them on.
        sections(2).Visible = False
        sections(2).KouzaiType = SIRCADdata.SGS.CTP

        '左断面
        sections(1).LHH = SIRCADdata.SGS.LHH
        sections(1).LBB = SIRCADdata.SGS.LBB
        sections(1).LTF = SIRCADdata.SGS.LTF
        sections(1).LTW = SIRCADdata.SGS.LTW
        sections(1).LRR = SIRCADdata.SGS.LRR
        sections(1).RHH = SIRCADdata.SGS.CHH
        sections(1).RBB = SIRCADdata.SGS.CBB
        sections(1).RTF = SIRCADdata.SGS.LTF
        sections(1).RTW = SIRCADdata.SGS.LTW
        sections(1).RRR = SIRCADdata.SGS.LRR
        sections(1).Length = SIRCADdata.SGS.LLL
        sections(1).Length2 = SIRCADdata.SGS.LLL2
        ' The left record starts with the left offset. When the loop makes it visible, the offsets
        ' are swapped: section 1 gets RSUIHEI and section 3 gets LSUIHEI.
        sections(1).Yori = SIRCADdata.SGH.LSUIHEI
        sections(1).Visible = False
        sections(1).KouzaiType = SIRCADdata.SGS.LTP

        '右断面
        sections(3).LHH = SIRCADdata.SGS.CHH
        sections(3).LBB = SIRCADdata.SGS.CBB
        sections(3).LTF = SIRCADdata.SGS.RTF
        sections(3).LTW = SIRCADdata.SGS.RTW
        sections(3).LRR = SIRCADdata.SGS.RRR
        sections(3).RHH = SIRCADdata.SGS.RHH
        sections(3).RBB = SIRCADdata.SGS.RBB
        sections(3).RTF = SIRCADdata.SGS.RTF
        sections(3).RTW = SIRCADdata.SGS.RTW
        sections(3).RRR = SIRCADdata.SGS.RRR
        sections(3).Length = SIRCADdata.SGS.RLL
        sections(3).Length2 = SIRCADdata.SGS.RLL2
        sections(3).Yori = SIRCADdata.SGH.RSUIHEI
        sections(3).Visible = False
        sections(3).KouzaiType = SIRCADdata.SGS.RTP

        ' sectionCount counts passes of the loop, not visible sections. A SolidNum of 6 visits
        ' solids 1 and 4, giving 2; a SolidNum of 9 gives 3.
        Dim sectionCount As Integer = 0
        Dim solidCount As Integer = SIRCADdata.PolygonArrayNew(polyIndex).SolidNum
        For solidIndex As Integer = 1 To solidCount Step 3
            Dim pointFlagValue As Integer = CInt(SIRCADdata.PolygonArrayNew(polyIndex).SolidN(solidIndex).PointFlag)
            ' PointFlag (after CInt rounding) is used directly as the section index, with 0 mapped
            ' to the centre. Its values must stay within the bounds of sections.
            Dim sectionIndex As Integer = pointFlagValue
            If sectionIndex = 0 Then sectionIndex = 2
            ' Sections are shown only when none of CTP, LTP or RTP equals the DecodeText327 value.
            ' sectionCount still grows in that case.
            If Not (SIRCADdata.SGS.CTP = EncodedStringTable.DecodeText327() Or SIRCADdata.SGS.LTP = EncodedStringTable.DecodeText327() Or SIRCADdata.SGS.RTP = EncodedStringTable.DecodeText327()) Then
                sections(sectionIndex).Visible = True
                Select Case sectionIndex
                    Case 1
                        sections(sectionIndex).Yori = SIRCADdata.SGH.RSUIHEI
                    Case 3
                        sections(sectionIndex).Yori = SIRCADdata.SGH.LSUIHEI
                End Select
                Select Case sectionIndex
                    Case 1
                        ' The visited record's left-side dimensions are reloaded from the matching
                        ' left, centre or right SGS values.
                        sections(sectionIndex).LHH = SIRCADdata.SGS.LHH
                        sections(sectionIndex).LBB = SIRCADdata.SGS.LBB
                        sections(sectionIndex).LTF = SIRCADdata.SGS.LTF
                        sections(sectionIndex).LTW = SIRCADdata.SGS.LTW
                        sections(sectionIndex).LRR = SIRCADdata.SGS.LRR
                    Case 2
                        sections(sectionIndex).LHH = SIRCADdata.SGS.CHH
                        sections(sectionIndex).LBB = SIRCADdata.SGS.CBB
                        sections(sectionIndex).LTF = SIRCADdata.SGS.CTF
                        sections(sectionIndex).LTW = SIRCADdata.SGS.CTW
                        sections(sectionIndex).LRR = SIRCADdata.SGS.CRR
                    Case 3
                        sections(sectionIndex).LHH = SIRCADdata.SGS.RHH
                        sections(sectionIndex).LBB = SIRCADdata.SGS.RBB
                        sections(sectionIndex).LTF = SIRCADdata.SGS.RTF
                        sections(sectionIndex).LTW = SIRCADdata.SGS.RTW
                        sections(sectionIndex).LRR = SIRCADdata.SGS.RRR
                End Select
            End If
            sectionCount += 1
        Next

        '全断面が同じ場合は中央断面のみ
        If (SIRCADdata.SGS.CHH = SIRCADdata.SGS.LHH And SIRCADdata.SGS.CHH = SIRCADdata.SGS.RHH) AndAlso
           (SIRCADdata.SGS.CBB = SIRCADdata.SGS.LBB And SIRCADdata.SGS.CBB = SIRCADdata.SGS.RBB) AndAlso
           (SIRCADdata.SGS.CTW = SIRCADdata.SGS.LTW And SIRCADdata.SGS.CTW = SIRCADdata.SGS.RTW) AndAlso
           (SIRCADdata.SGS.CTF = SIRCADdata.SGS.LTF And SIRCADdata.SGS.CTF = SIRCADdata.SGS.RTF) AndAlso
           (SIRCADdata.SGS.CRR = SIRCADdata.SGS.LRR And SIRCADdata.SGS.CRR = SIRCADdata.SGS.RRR) AndAlso
           SIRCADdata.SGS.LLL = 0 AndAlso SIRCADdata.SGS.RLL = 0 Then
            ' When every height, width, web, flange and radius agrees across the three positions
            ' and both end lengths are zero, only the centre is shown, even if the loop turned the
            ' ends on.
            sections(1).Visible = False
            sections(3).Visible = False
            sections(2).Visible = True
        End If

        ' The sign of DELNG chooses between three slope values. With exactly two loop passes, the
        ' end on the other side takes centre dimensions, and its length is half of |DELNG| minus
        ' the opposite end's length.
        slopeType = EncodedStringTable.DecodeFlatSlopeText()
        If SIRCADdata.SGH.DELNG = 0 Then
            slopeType = EncodedStringTable.DecodeFlatSlopeText()
        ElseIf SIRCADdata.SGH.DELNG > 0 Then
            slopeType = EncodedStringTable.Decode3824_2()
            If sectionCount = 2 Then
                sections(3).LBB = SIRCADdata.SGS.CBB
                sections(3).LHH = SIRCADdata.SGS.CHH
                sections(3).LTF = SIRCADdata.SGS.CTF
                sections(3).LTW = SIRCADdata.SGS.CTW
                sections(3).LRR = SIRCADdata.SGS.CRR
                ' Example: DELNG = 600 and sections(1).Length = 200 give sections(3).Length = (600
                ' − 200) / 2 = 200.
                sections(3).Length = (Math.Abs(SIRCADdata.SGH.DELNG) - sections(1).Length) / 2
            End If
        Else
            slopeType = EncodedStringTable.DecodeDownSlopeText()
            If sectionCount = 2 Then
                sections(1).LBB = SIRCADdata.SGS.CBB
                sections(1).LHH = SIRCADdata.SGS.CHH
                sections(1).LTF = SIRCADdata.SGS.CTF
                sections(1).LTW = SIRCADdata.SGS.CTW
                sections(1).LRR = SIRCADdata.SGS.CRR
                ' Example: DELNG = −500 and sections(3).Length = 100 give sections(1).Length =
                ' (500 − 100) / 2 = 200.
                sections(1).Length = (Math.Abs(SIRCADdata.SGH.DELNG) - sections(3).Length) / 2
            End If
        End If

        Dim cellStartX As Integer = SIRCADdata.SGH.STX
        Dim cellStartY As Integer = SIRCADdata.SGH.STY
        Dim cellEndX As Integer = SIRCADdata.SGH.ENX
        Dim cellEndY As Integer = SIRCADdata.SGH.ENY
        ' axisDir is 1 when the member's start and end share an X grid index, and 0 otherwise. It
        ' also selects the last index of SGhai.
        Dim axisDir As Integer = 0
        Dim hasNextY As Boolean = False
        Dim hasPrevY As Boolean = False
        Dim hasNextX As Boolean = False
        Dim hasPrevX As Boolean = False
        ' joinType stays empty unless the two- or three-pass test and the SGS.Type test below both
        ' succeed.
        joinType = ""
        If cellStartX = cellEndX Then
            axisDir = 1
        Else
            axisDir = 0
        End If

        If (sectionCount = 3 OrElse sectionCount = 2) AndAlso
           (SIRCADdata.SGS.Type = EncodedStringTable.DecodeText326() OrElse SIRCADdata.SGS.Type = EncodedStringTable.DecodeText344() OrElse SIRCADdata.SGS.Type = EncodedStringTable.DecodeWallTypeText() OrElse SIRCADdata.SGS.Type = EncodedStringTable.DecodeText345()) Then
            If axisDir = 1 Then
                ' A neighbour counts as present when any of STX, STY, ENX or ENY in its SGhai cell
                ' is nonzero. At the far Y edge (endY ≥ Nspy + 1) only the previous cell (startY −
                ' 1) is probed. This edge is tested before startY = 1, so on a one-span grid only
                ' this branch runs.
                If cellEndY >= SIRCADdata.Nspy + 1 Then
                    If SIRCADdata.SGhai(cellStartX, cellStartY - 1, level, axisDir).STX = 0 AndAlso SIRCADdata.SGhai(cellStartX, cellStartY - 1, level, axisDir).STY = 0 AndAlso SIRCADdata.SGhai(cellStartX, cellStartY - 1, level, axisDir).ENX = 0 AndAlso SIRCADdata.SGhai(cellStartX, cellStartY - 1, level, axisDir).ENY = 0 Then
                        hasNextY = False
                        hasPrevY = False
                    Else
                        hasNextY = False
                        hasPrevY = True
                    End If
                ElseIf cellStartY = 1 Then
                    ' At the first row only the cell at the member's own end index is probed, as
                    ' the next neighbour.
                    If SIRCADdata.SGhai(cellEndX, cellEndY, level, axisDir).STX = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellEndY, level, axisDir).STY = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellEndY, level, axisDir).ENX = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellEndY, level, axisDir).ENY = 0 Then
                        hasNextY = False
                        hasPrevY = False
                    Else
                        hasNextY = True
                        hasPrevY = False
                    End If
                Else
                    ' In interior rows both sides are probed: previous at (startX, startY − 1) and
                    ' next at (endX, endY).
                    If SIRCADdata.SGhai(cellStartX, cellStartY - 1, level, axisDir).STX = 0 AndAlso SIRCADdata.SGhai(cellStartX, cellStartY - 1, level, axisDir).STY = 0 AndAlso SIRCADdata.SGhai(cellStartX, cellStartY - 1, level, axisDir).ENX = 0 AndAlso SIRCADdata.SGhai(cellStartX, cellStartY - 1, level, axisDir).ENY = 0 Then
                        hasPrevY = False
                    Else
                        hasPrevY = True
                    End If
                    If SIRCADdata.SGhai(cellEndX, cellEndY, level, axisDir).STX = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellEndY, level, axisDir).STY = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellEndY, level, axisDir).ENX = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellEndY, level, axisDir).ENY = 0 Then
                        hasNextY = False
                    Else
                        hasNextY = True
                    End If
                End If

                ' The four previous/next combinations each map to one table value. The X axis
                ' below uses the same mapping.
                If hasPrevY AndAlso hasNextY Then
                    joinType = EncodedStringTable.Decode23630_6()
                ElseIf hasPrevY AndAlso Not hasNextY Then
                    joinType = EncodedStringTable.Decode14350_6()
                ElseIf Not hasPrevY AndAlso Not hasNextY Then
                    joinType = EncodedStringTable.Decode23478_6()
                ElseIf Not hasPrevY AndAlso hasNextY Then
                    joinType = EncodedStringTable.Decode23488_6()
                End If
            Else
                ' Along X the start edge is tested before the far edge. The next cell is (endX,
                ' startY) and the previous cell is (startX − 1, startY).
                If cellStartX = 1 Then
                    If SIRCADdata.SGhai(cellEndX, cellStartY, level, axisDir).STX = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellStartY, level, axisDir).STY = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellStartY, level, axisDir).ENX = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellStartY, level, axisDir).ENY = 0 Then
                        hasNextX = False
                        hasPrevX = False
                    Else
                        hasNextX = True
                        hasPrevX = False
                    End If
                ElseIf cellEndX >= SIRCADdata.Nspx + 1 Then
                    If SIRCADdata.SGhai(cellStartX - 1, cellStartY, level, axisDir).STX = 0 AndAlso SIRCADdata.SGhai(cellStartX - 1, cellStartY, level, axisDir).STY = 0 AndAlso SIRCADdata.SGhai(cellStartX - 1, cellStartY, level, axisDir).ENX = 0 AndAlso SIRCADdata.SGhai(cellStartX - 1, cellStartY, level, axisDir).ENY = 0 Then
                        hasNextX = False
                        hasPrevX = False
                    Else
                        hasNextX = False
                        hasPrevX = True
                    End If
                Else
                    If SIRCADdata.SGhai(cellEndX, cellStartY, level, axisDir).STX = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellStartY, level, axisDir).STY = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellStartY, level, axisDir).ENX = 0 AndAlso SIRCADdata.SGhai(cellEndX, cellStartY, level, axisDir).ENY = 0 Then
                        hasNextX = False
                    Else
                        hasNextX = True
                    End If
                    If SIRCADdata.SGhai(cellStartX - 1, cellStartY, level, axisDir).STX = 0 AndAlso SIRCADdata.SGhai(cellStartX - 1, cellStartY, level, axisDir).STY = 0 AndAlso SIRCADdata.SGhai(cellStartX - 1, cellStartY, level, axisDir).ENX = 0 AndAlso SIRCADdata.SGhai(cellStartX - 1, cellStartY, level, axisDir).ENY = 0 Then
                        hasPrevX = False
                    Else
                        hasPrevX = True
                    End If
                End If

                If hasPrevX AndAlso hasNextX Then
                    joinType = EncodedStringTable.Decode23630_6()
                ElseIf Not hasNextX AndAlso hasPrevX Then
                    joinType = EncodedStringTable.Decode14350_6()
                ElseIf Not hasNextX AndAlso Not hasPrevX Then
                    joinType = EncodedStringTable.Decode23478_6()
                ElseIf hasNextX AndAlso Not hasPrevX Then
                    joinType = EncodedStringTable.Decode23488_6()
                End If
            End If

            ' The first three join values are kept. The remaining value is reassigned only when
            ' the X flags show a previous neighbour and no next one. The X flags stay False on the
            ' Y axis.
            Select Case joinType
                Case EncodedStringTable.Decode23630_6()
                Case EncodedStringTable.Decode14350_6()
                Case EncodedStringTable.Decode23478_6()
                Case Else
                    If Not hasNextX AndAlso hasPrevX Then joinType = EncodedStringTable.Decode23488_6()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 unless the polygon, the solid and at least nine XYZ points exist. Otherwise it
    ''' returns the 3D distance between the midpoint of XYZ(3)–XYZ(4) and the midpoint of
    ''' XYZ(7)–XYZ(8), narrowed to Single.
    ''' </summary>
    Private Function ComputeSolidLength(ByVal i As Integer, ByVal polyNo As Integer) As Single
        ComputeSolidLength = 0

        If SIRCADdata.PolygonArrayNew.Length > i Then
            If SIRCADdata.PolygonArrayNew(i).SolidN.Length > polyNo Then
                ' Example: XYZ(3) = (0,0,0) and XYZ(4) = (0,100,0) give a midpoint of (0,50,0).
                ' XYZ(7) = (300,0,0) and XYZ(8) = (300,100,0) give (300,50,0), so the result is
                ' 300.
                If SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ.Length > 8 Then
                    '寸法の取得をおこなう
                    ComputeSolidLength = CalcFigure.PointPointDist3D(((SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(3).X + SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(4).X) / 2), ((SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(3).Y + SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(4).Y) / 2), ((SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(3).Z + SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(4).Z) / 2), ((SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(7).X + SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(8).X) / 2), ((SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(7).Y + SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(8).Y) / 2), ((SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(7).Z + SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).XYZ(8).Z) / 2))
                    Exit Function
                End If
            End If
        End If
    End Function
#End Region

#Region "鉄骨部材　部材長さの取得"
    ''' <summary>
    ''' Fills SGS.LLL and SGS.RLL for polygon i from solid geometry when they are not positive. Any
    ''' exception is caught and dropped, which leaves whatever lengths were already written.
    ''' </summary>
    Private Sub ComputeLengths(ByVal i As Integer)
        Try
            Dim leftflag As Boolean = True
            Dim rightflag As Boolean = True
            Dim Shimolefti As Integer = 0
            Dim Shimorighti As Integer = 0

            ' End lengths are derived only for end types listed here.
            Dim AryChkList() As String = {
                                          EncodedStringTable.DecodeAt124Len2(), EncodedStringTable.Decode268_4(),
                                          EncodedStringTable.Decode11228_4(), EncodedStringTable.Decode5860_4(),
                                          EncodedStringTable.DecodeElementTypeText()
                                           }


            ' With a SolidNum above 3 other than 6 or 9, no solid is classified. Both flags stay
            ' True and both indices stay 0, so solid 0 is measured.
            If SIRCADdata.PolygonArrayNew(i).SolidNum > 3 Then

                ' Solids 2, 5 and 8 are the third solid of each group of three. Later calls
                ' overwrite the index chosen by earlier ones.
                If SIRCADdata.PolygonArrayNew(i).SolidNum = 6 Then '両端に始まりの柱が一つある場合
                    '左の始まりの柱のPointflagをチェック
                    Call ClassifySolid(i, 2, leftflag, rightflag, Shimolefti, Shimorighti)
                    '右の始まりの柱のPointflagをチェック
                    Call ClassifySolid(i, 5, leftflag, rightflag, Shimolefti, Shimorighti)

                ElseIf SIRCADdata.PolygonArrayNew(i).SolidNum = 9 Then  ''初めの柱が二つある場合

                    ''左の始まりの柱のPointflagをチェック
                    Call ClassifySolid(i, 2, leftflag, rightflag, Shimolefti, Shimorighti)
                    ''右の始まりの柱のPointflagをチェック
                    Call ClassifySolid(i, 5, leftflag, rightflag, Shimolefti, Shimorighti)
                    '中の初めの柱のPointflagをチェック
                    Call ClassifySolid(i, 8, leftflag, rightflag, Shimolefti, Shimorighti)

                End If

                ' An existing positive LLL is never replaced; only zero or negative values are
                ' filled.
                If SIRCADdata.SGS.LLL <= 0 AndAlso AryChkList.Contains(SIRCADdata.SGS.LTP) Then
                    If leftflag = True Then
                        SIRCADdata.SGS.LLL = ComputeSolidLength(i, Shimolefti)
                    End If
                End If

                If SIRCADdata.SGS.RLL <= 0 AndAlso AryChkList.Contains(SIRCADdata.SGS.RTP) Then
                    If rightflag = True Then
                        SIRCADdata.SGS.RLL = ComputeSolidLength(i, Shimorighti)
                    End If
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Sorts one solid by the last character of its rounded PointFlag. A match with the left value
    ''' records polyNo as the left index, and a match with DecodeText344 records it as the right
    ''' index. A match with DecodeText343, or any other character, changes nothing.
    ''' </summary>
    Private Sub ClassifySolid(ByVal i As Integer, ByVal polyNo As Integer, ByRef leftflag As Boolean, ByRef rightflag As Boolean, ByRef leftpointnum As Integer, ByRef rightpointnum As Integer)
        Dim restPoint As Double = SIRCADdata.PolygonArrayNew(i).SolidN(polyNo).PointFlag
        ' CInt rounds to the nearest even integer on a tie, so 12.5 becomes "12" and 13.5 becomes
        ' "14". A negative flag such as −3 becomes "-3" and still ends in "3".
        Dim str As String = CInt(restPoint).ToString()

        If BasicTool.Right(str, 1) = EncodedStringTable.DecodeLeftFlagText() Then
            leftflag = True
            leftpointnum = polyNo
        ElseIf BasicTool.Right(str, 1) = EncodedStringTable.DecodeText343() Then
        ElseIf BasicTool.Right(str, 1) = EncodedStringTable.DecodeText344() Then
            rightflag = True
            rightpointnum = polyNo
        End If


    End Sub

    ''' <summary>
    ''' Each value goes through RevitUtils with OriFamName as the family argument. Fgo is written
    ''' only when forceAll is set; Kai1 is always written.
    ''' </summary>
    Private Sub ApplyFamilyParameters(ByVal symbol As FamilySymbol,
                   ByVal instance As FamilyInstance,
                   ByVal typeParam As BBBS_TypeParam,
                   ByVal forceAll As Boolean)

        'タイプパラメータの設定
        If forceAll = True Then RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.DecodeAt996Len4(), typeParam.Fgo, typeParam.OriFamName)

        ' The same Kai1 value is written under two different parameter names.
        RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode8490_4(), typeParam.Kai1, typeParam.OriFamName)

        RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode8428_4(), typeParam.Kai1, typeParam.OriFamName)

        ' Section dimensions and shape strings are written only when ConvertFlags(2) or forceAll
        ' is set.
        If ConvertFlags(2) = True OrElse forceAll = True Then
            If SCNPCheck.QuavoniaFlag = 1 Then
                ' Radii below 1 are cleared, so 0.4 becomes 0 while 1 stays 1. typeParam is
                ' changed in place; whether the caller sees the change depends on whether
                ' BBBS_TypeParam is a class or a structure.
                If typeParam.R < 1 Then typeParam.R = 0
                If typeParam.Left_R < 1 Then typeParam.Left_R = 0
                If typeParam.Right_R < 1 Then typeParam.Right_R = 0
            End If
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeAt124Len2(), typeParam.H, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeAt94Len2(), typeParam.B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeAt1284Len4(), typeParam.tw, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeAt1146Len4(), typeParam.tf, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeAt96Len2(), typeParam.R, False, typeParam.OriFamName)

            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1882_4(), typeParam.Left_H, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode23378_4(), typeParam.Left_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1864_6(), typeParam.Left_tw, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1810_6(), typeParam.Left_tf, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1760_4(), typeParam.Left_R, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1690_4(), typeParam.Right_H, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode23258_4(), typeParam.Right_B, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1664_6(), typeParam.Right_tw, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1654_6(), typeParam.Right_tf, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1518_4(), typeParam.Right_R, False, typeParam.OriFamName)

            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode1498_12(), typeParam.Danmen_Keizyo, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode1398_14(), typeParam.S_Danmem_Keizyo, typeParam.OriFamName)

            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode1290_12(), typeParam.C_Danmen_Keizyo, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(symbol, instance, EncodedStringTable.Decode1176_14(), typeParam.E_Danmen_Keizyo, typeParam.OriFamName)

            ' When the family name contains the Decode268_4 value, it is rewritten with the
            ' DecodeAt124Len2 value and mapped through Commons.MapFamilyName. If the result equals
            ' the symbol's family, the three radii just written are set to 0 again, using the
            ' rewritten name.
            If typeParam.OriFamName.Contains(EncodedStringTable.Decode268_4()) Then
                Dim dSampleName As String = typeParam.OriFamName.Replace(EncodedStringTable.Decode268_4(), EncodedStringTable.DecodeAt124Len2())
                Dim dKaisyakuName As String = Commons.MapFamilyName(dSampleName)
                If dKaisyakuName = symbol.FamilyName Then
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.DecodeAt96Len2(), 0, False, dSampleName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1760_4(), 0, False, dSampleName)
                    RevitUtils.SetParameter_Number3(symbol, instance, EncodedStringTable.Decode1518_4(), 0, False, dSampleName)
                End If
            End If


        End If
        ' The four material parameters are written only when ConvertFlags(6) or forceAll is set.
        If ConvertFlags(6) = True OrElse forceAll = True Then
            ''材質
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode4_8(), typeParam.Steel_Zaisyu, typeParam.OriFamName)
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode4500_14(), typeParam.S_Steel_Zaisyu, typeParam.OriFamName)
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode718_12(), typeParam.C_Steel_Zaisyu, typeParam.OriFamName)
            RevitUtils.SetParameter_Material(symbol, instance, EncodedStringTable.Decode652_14(), typeParam.E_Steel_Zaisyu, typeParam.OriFamName)


        End If


    End Sub
End Class
