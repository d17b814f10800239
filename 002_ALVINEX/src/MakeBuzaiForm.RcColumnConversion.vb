' Turns one column record, or one post record, from SIRCADdata into a placed Revit family
' instance. PlaceBuzai finds the record's grid position and picks the dimension tables. It can
' record rebar host data and set up cover types, then gets the bottom and top points from the
' solid. When SystemType is 3 it also handles slope by splitting or rotating, and it appends the
' points to HashiraItemsB. For members at least 100 tall, both methods call ResolveColumnSymbol,
' then PlaceColumnInstance, and show progress in GuageLbl2; shorter members are only logged. Both
' overwrite shared SIRCADdata fields such as RCS on every call, and they return False only when
' symbol or instance creation yields Nothing.
Imports System.Math
Imports App.Resources
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' forRebar turns on the area filter and the rebar bookkeeping. A True result also covers
    ''' members that were skipped for being outside the conversion area.
    ''' </summary>
    Private Function PlaceBuzai(ByRef index As Integer, ByVal forRebar As Boolean) As Boolean
        Dim uiApp As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        Dim haiRec As Integer = SIRCADdata.PolygonArrayNew(index).HaiRec
        Dim staFile As String = SIRCADdata.PolygonArrayNew(index).StaFile
        Dim staRec As Integer = SIRCADdata.PolygonArrayNew(index).StaRec
        Dim fgoName As String = SIRCADdata.PolygonArrayNew(index).FgoName
        Dim isFoundation As Boolean = False
        Dim ix As Integer = 0
        Dim iy As Integer = 0
        Dim iz As Integer = 0
        Dim slopeDir As Integer = 0
        Dim splitOffset1 As Double = 0
        Dim splitOffset2 As Double = 0
        Dim splitOffset3 As Double = 0
        Dim splitOffset4 As Double = 0
        Dim splitOffset5 As Double = 0
        Dim splitOffset6 As Double = 0
        Dim splitFlag1 As Boolean = False
        Dim splitFlag2 As Boolean = False
        Dim splitFlag3 As Boolean = False
        Dim splitFlag4 As Boolean = False
        Dim sizeX As Double = 0
        Dim sizeX2 As Double = 0
        Dim sizeY As Double = 0
        Dim sizeY2 As Double = 0

        ' Fills ix, iy and iz from haiRec. These grid indices key every later table lookup, the
        ' neighbour beam match and the HashiraItemsB entry.
        ScadTool.AIndToriz(haiRec, ix, iy, iz)

        ' A record whose StaFile equals the foundation value takes its dimensions from the FCC
        ' tables. Any other record takes them from the RC tables, which also set RCH, whose Angle
        ' is used by the rotation step below.
        If staFile = EncodedStringTable.FoundationStaFile() Then
            isFoundation = True
            '適用する寸法の選定
            SIRCADdata.FCCH = SIRCADdata.FCChai(ix, iy)
            SIRCADdata.RCS = SIRCADdata.FCCsta(staRec)
        Else
            '適用する寸法の選定
            SIRCADdata.RCH = SIRCADdata.RChai(ix, iy, iz)
            SIRCADdata.RCF = SIRCADdata.RCfks(ix, iy, iz)
            SIRCADdata.RCS = SIRCADdata.RCsta(staRec)
        End If

        sizeX = SIRCADdata.RCS.Dx
        sizeY = SIRCADdata.RCS.Dy

        ' sizeX and sizeY may later be replaced by extents measured from rotated points. sizeX2
        ' and sizeY2 keep the RCS section values, and both pairs are passed to
        ' ResolveColumnSymbol.
        sizeX2 = SIRCADdata.RCS.Dx
        sizeY2 = SIRCADdata.RCS.Dy

        Dim bottomX As Double
        Dim topX As Double
        Dim bottomY As Double
        Dim topY As Double
        Dim bottomZ As Double
        Dim topZ As Double
        Dim extent As Double
        Dim beamNo As Integer
        Dim polyCount As Integer
        Dim lineId As Integer
        Dim solidNum As Integer
        Dim haiFile As String
        Dim beamHaiRec As Integer
        Dim beamX As Integer
        Dim beamY As Integer
        Dim beamZ As Integer
        Dim resultA As Double
        Dim resultB As Double
        Dim splitResult As Integer
        Dim itemCount As Integer
        Dim inArea As Boolean

        If forRebar Then
            inArea = False
            ' With forRebar set, members outside the conversion area return True at once, so
            ' nothing is recorded or placed for them.
            If ScadTool.CheckConvertArea(ix, iy, iz, SIRCADdata.ConvAllSkeleton, DiffIndex.Column) Then inArea = True
            If inArea = False Then Return True
            '柱情報記録
            SIRCADdata.ColInfoForRebarN = SIRCADdata.ColInfoForRebarN + 1
            If UBound(SIRCADdata.ColInfoForRebar) < SIRCADdata.ColInfoForRebarN Then
                ReDim Preserve SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN + 10)
            End If
            ' A foundation entry starts and ends at the same grid point with host type FCC. A
            ' column entry ends one level up (iz + 1) with host type CCC.
            If staFile = EncodedStringTable.FoundationStaFile() Then
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).STX = ix
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).STY = iy
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).STZ = iz
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).ENX = ix
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).ENY = iy
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).ENZ = iz
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).HType = ScadPolyStructure.HostType.FCC
            Else
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).STX = ix
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).STY = iy
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).STZ = iz
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).ENX = ix
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).ENY = iy
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).ENZ = iz + 1
                SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).HType = ScadPolyStructure.HostType.CCC
            End If

            Dim columnCover As Integer
            Dim beamCover As Integer
            Dim coverName As String
            Dim notFound As Boolean

            ' Cover distances are held in mm and converted to Revit inches only when a new cover
            ' type is created.
            columnCover = ColumnCoverDistance
            beamCover = BeamCoverDistance

            coverName = EncodedStringTable.Decode3828_14()

            notFound = True
            ' Looks for a cover type with this name in rctSet. If none is found, the first type in
            ' the set is duplicated under the name, given the column cover distance and added. If
            ' rctSet is empty, ColumnCoverType keeps its earlier value.
            For Each coverType As RebarCoverType In RevitData.rctSet
                If coverType.Name = coverName Then
                    ColumnCoverType = coverType
                    notFound = False
                    Exit For
                End If
            Next

            If notFound Then
                '複製生成
                For Each coverType As RebarCoverType In RevitData.rctSet
                    ColumnCoverType = CType(coverType.Duplicate(coverName), RebarCoverType)
                    ColumnCoverType.CoverDistance = ConvertTool.mm2inch(columnCover)
                    RevitData.rctSet.Add(ColumnCoverType)
                    Exit For
                Next
            End If

            Dim coverName2 As String
            Dim notFound2 As Boolean
            ' Decodes the same name as the column lookup above, so this search runs against a set
            ' that may already hold the type found or added there.
            coverName2 = EncodedStringTable.Decode3828_14()

            notFound2 = True
            For Each coverType As RebarCoverType In RevitData.rctSet
                If coverType.Name = coverName2 Then
                    BeamCoverType = coverType
                    notFound2 = False
                    Exit For
                End If
            Next

            If notFound2 Then
                '複製生成
                For Each coverType As RebarCoverType In RevitData.rctSet
                    BeamCoverType = CType(coverType.Duplicate(coverName2), RebarCoverType)
                    BeamCoverType.CoverDistance = ConvertTool.mm2inch(beamCover)
                    RevitData.rctSet.Add(BeamCoverType)
                    Exit For
                Next
            End If
        End If

        bottomX = 0
        topX = 0
        bottomY = 0
        topY = 0
        bottomZ = 0
        topZ = 0
        extent = 0
        '傾斜梁情報の取得
        beamNo = 0
        ' Only records 1 to Polygon3DArrayNewNum are scanned; the arrays are 1-based here.
        polyCount = SIRCADdata.Polygon3DArrayNewNum
        lineId = 0
        solidNum = 0
        haiFile = ""
        beamHaiRec = 0
        beamX = 0
        beamY = 0
        beamZ = 0
        resultA = 0
        resultB = 0
        splitResult = 0

        Dim dx As Double
        Dim dy As Double

        ' Only under SystemType 3, looks for a beam polygon that has solids, LineID 2102 and a
        ' HaiFile matching the beam value. Its grid position must equal ix, iy and iz + 1, so it
        ' sits directly above this column.
        If GlobalClass.SystemType = 3 Then
            For beamNo = 1 To polyCount
                lineId = SIRCADdata.PolygonArrayNew(beamNo).LineID
                solidNum = SIRCADdata.PolygonArrayNew(beamNo).SolidNum
                haiFile = SIRCADdata.PolygonArrayNew(beamNo).HaiFile
                beamHaiRec = SIRCADdata.PolygonArrayNew(beamNo).HaiRec
                If solidNum > 0 Then
                    If lineId = 2102 Then
                        If MyboxLib.NoSpc(haiFile) = EncodedStringTable.BeamHaiFile() Then
                            ScadTool.AIndToriz(beamHaiRec, beamX, beamY, beamZ)
                            If beamX = ix And beamY = iy And beamZ = iz + 1 Then
                                ' Fills the beam's bottom and top points and extent; the X and Y
                                ' differences between them show whether it is sloped.
                                ComputeSolidBounds(beamNo, bottomX, topX, bottomY, topY, bottomZ, topZ, extent)
                                dx = topX - bottomX
                                dy = topY - bottomY
                                slopeDir = 0
                                ' Any X or Y offset larger than 1e-6 marks the member as sloped
                                ' (-1) before the direction is classified.
                                If Abs(dx) > 0.000001 Or Abs(dy) > 0.000001 Then slopeDir = -1
                                ' With FlangeIndex 1, the points are shifted by the Revit origin
                                ' (converted from inches to mm) and the slope direction is coded.
                                ' The codes are 1 for +X only, 2 for -X only, 3 for +Y only, 4 for
                                ' -Y only and 5 for both. For example, dx 50 and dy 0 gives 1,
                                ' while dx 30 and dy -20 gives 5.
                                If FlangeIndex = 1 And slopeDir <> 0 Then
                                    bottomX = bottomX - ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    bottomY = bottomY - ConvertTool.inch2mm(RevitData.RevitOriginY)
                                    bottomZ = bottomZ - ConvertTool.inch2mm(RevitData.RevitOriginZ)
                                    topX = topX - ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    topY = topY - ConvertTool.inch2mm(RevitData.RevitOriginY)
                                    topZ = topZ - ConvertTool.inch2mm(RevitData.RevitOriginZ)
                                    If dx > 0.000001 And Abs(dy) <= 0.000001 Then slopeDir = 1
                                    If -dx > 0.000001 And Abs(dy) <= 0.000001 Then slopeDir = 2
                                    If Abs(dx) <= 0.000001 And dy > 0.000001 Then slopeDir = 3
                                    If Abs(dx) <= 0.000001 And -dy > 0.000001 Then slopeDir = 4
                                    If Abs(dx) > 0.000001 And Abs(dy) > 0.000001 Then slopeDir = 5
                                    ' Passes True and this column's index along with the beam
                                    ' number. Whatever splitResult holds afterwards decides
                                    ' whether the column's own slope is examined below.
                                    SplitPolygonSolid(beamNo, slopeDir, bottomX, topX, bottomY, topY, bottomZ, topZ, sizeX, sizeY, _
                                        splitOffset1, splitOffset2, splitOffset3, splitOffset4, splitOffset5, splitOffset6, _
                                        splitFlag1, splitFlag2, splitFlag3, splitFlag4, True, splitResult, index, resultA, resultB)
                                End If
                                ' Stops at the first matching beam even when no split ran, so
                                ' later matches are never considered.
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        End If

        Dim dx2 As Double
        Dim dy2 As Double
        Dim poly3D As ScadPolyStructure.Polygon3DStructure

        ' With no split result, the column's own solid gives the bounds, and the same slope test
        ' and FlangeIndex 1 classification are applied to it.
        If splitResult = 0 Then
            '傾斜した柱の場合の処理
            '図心値2点保持座標値
            ComputeSolidBounds(index, bottomX, topX, bottomY, topY, bottomZ, topZ, extent)
            dx2 = topX - bottomX
            dy2 = topY - bottomY
            slopeDir = 0
            If Abs(dx2) > 0.000001 OrElse Abs(dy2) > 0.000001 Then slopeDir = -1
            If GlobalClass.SystemType = 3 Then
                If FlangeIndex = 1 AndAlso slopeDir <> 0 Then
                    bottomX = bottomX - ConvertTool.inch2mm(RevitData.RevitOriginX)
                    bottomY = bottomY - ConvertTool.inch2mm(RevitData.RevitOriginY)
                    bottomZ = bottomZ - ConvertTool.inch2mm(RevitData.RevitOriginZ)
                    topX = topX - ConvertTool.inch2mm(RevitData.RevitOriginX)
                    topY = topY - ConvertTool.inch2mm(RevitData.RevitOriginY)
                    topZ = topZ - ConvertTool.inch2mm(RevitData.RevitOriginZ)
                    If dx2 > 0.000001 And Abs(dy2) <= 0.000001 Then slopeDir = 1
                    If -dx2 > 0.000001 And Abs(dy2) <= 0.000001 Then slopeDir = 2
                    If Abs(dx2) <= 0.000001 And dy2 > 0.000001 Then slopeDir = 3
                    If Abs(dx2) <= 0.000001 And -dy2 > 0.000001 Then slopeDir = 4
                    If Abs(dx2) > 0.000001 And Abs(dy2) > 0.000001 Then slopeDir = 5
                    ' Here the split call passes False and 0 instead of a column index, since the
                    ' polygon being split is the column itself.
                    SplitPolygonSolid(index, slopeDir, bottomX, topX, bottomY, topY, bottomZ, topZ, sizeX, sizeY, _
                        splitOffset1, splitOffset2, splitOffset3, splitOffset4, splitOffset5, splitOffset6, _
                        splitFlag1, splitFlag2, splitFlag3, splitFlag4, False, splitResult, 0, resultA, resultB)
                ElseIf FlangeIndex = 0 AndAlso slopeDir <> 0 Then
                    ' With FlangeIndex 0 and a slope, the record is copied into a local structure,
                    ' and solid 1's points are rotated by -RCH.Angle. No origin shift is applied
                    ' on this path.
                    Dim solidIdx As Integer = 0
                    Dim ptIdx As Integer = 0
                    Dim srcX As Double = 0
                    Dim srcY As Double = 0
                    Dim srcZ As Double = 0
                    Dim rotX As Double = 0
                    Dim rotY As Double = 0
                    Dim rotZ As Double = 0
                    poly3D.LineID = SIRCADdata.PolygonArrayNew(index).LineID
                    poly3D.SolidNum = SIRCADdata.PolygonArrayNew(index).SolidNum
                    poly3D.SakuzuFlag = SIRCADdata.PolygonArrayNew(index).SakuzuFlag
                    poly3D.HaiFile = SIRCADdata.PolygonArrayNew(index).HaiFile
                    poly3D.HaiRec = SIRCADdata.PolygonArrayNew(index).HaiRec
                    poly3D.Det3DRec = SIRCADdata.PolygonArrayNew(index).Det3DRec
                    poly3D.StaFile = SIRCADdata.PolygonArrayNew(index).StaFile
                    poly3D.StaRec = SIRCADdata.PolygonArrayNew(index).StaRec
                    poly3D.Buzai1 = SIRCADdata.PolygonArrayNew(index).Buzai1
                    poly3D.FgoID = SIRCADdata.PolygonArrayNew(index).FgoID
                    poly3D.FgoName = SIRCADdata.PolygonArrayNew(index).FgoName
                    poly3D.Buzai2 = SIRCADdata.PolygonArrayNew(index).Buzai2
                    poly3D.SinSx = SIRCADdata.PolygonArrayNew(index).SinSx
                    poly3D.SinSy = SIRCADdata.PolygonArrayNew(index).SinSy
                    poly3D.SinSz = SIRCADdata.PolygonArrayNew(index).SinSz
                    poly3D.SinEx = SIRCADdata.PolygonArrayNew(index).SinEx
                    poly3D.SinEy = SIRCADdata.PolygonArrayNew(index).SinEy
                    poly3D.SinEz = SIRCADdata.PolygonArrayNew(index).SinEz
                    ' Only solid 1 is filled (loop 1 To 1), even though the array is sized to
                    ' SolidNum.
                    ReDim poly3D.SolidN(poly3D.SolidNum)
                    For solidIdx = 1 To 1
                        poly3D.SolidN(solidIdx).PointNum = SIRCADdata.PolygonArrayNew(index).SolidN(solidIdx).PointNum
                        poly3D.SolidN(solidIdx).PointFlag = SIRCADdata.PolygonArrayNew(index).SolidN(solidIdx).PointFlag
                        poly3D.SolidN(solidIdx).PointNot = SIRCADdata.PolygonArrayNew(index).SolidN(solidIdx).PointNot
                        If poly3D.SolidN(solidIdx).PointNum > 0 Then
                            ReDim poly3D.SolidN(solidIdx).XYZ(poly3D.SolidN(solidIdx).PointNum)
                            ' CInt rounds halves to even, so PointNum 8 gives 4, 7 gives 4 and 5
                            ' gives 2. Only the first halfCount points are rotated, and the rest
                            ' of XYZ keeps default zeros.
                            Dim halfCount As Integer = CInt(poly3D.SolidN(solidIdx).PointNum / 2)
                            For ptIdx = 1 To halfCount
                                srcX = SIRCADdata.PolygonArrayNew(index).SolidN(solidIdx).XYZ(ptIdx).X
                                srcY = SIRCADdata.PolygonArrayNew(index).SolidN(solidIdx).XYZ(ptIdx).Y
                                srcZ = SIRCADdata.PolygonArrayNew(index).SolidN(solidIdx).XYZ(ptIdx).z
                                ' The axis runs from the bottom point to a point 1000 above it, so
                                ' the rotation is about a vertical line through the column base.
                                CalcFigure.AxisRotate(srcX, srcY, srcZ, bottomX, bottomY, bottomZ, bottomX, bottomY, bottomZ + 1000.0#, _
                                    -SIRCADdata.RCH.Angle, rotX, rotY, rotZ)
                                poly3D.SolidN(solidIdx).XYZ(ptIdx).X = rotX
                                poly3D.SolidN(solidIdx).XYZ(ptIdx).Y = rotY
                                poly3D.SolidN(solidIdx).XYZ(ptIdx).z = rotZ
                            Next
                        End If
                    Next
                    If poly3D.SolidN(1).PointNum > 0 Then
                        ' sizeX is measured between rotated points 1 and 2, and sizeY between
                        ' points 1 and 3. Point 3 holds a rotated value only when halfCount is at
                        ' least 3, for example PointNum 6.
                        sizeX = Abs(poly3D.SolidN(1).XYZ(1).X - poly3D.SolidN(1).XYZ(2).X)
                        sizeY = Abs(poly3D.SolidN(1).XYZ(1).Y - poly3D.SolidN(1).XYZ(3).Y)
                    End If
                End If
            End If
        End If

        itemCount = 0
        ' HashiraItemsB grows by one entry per call and starts at index 0 when it is Nothing. The
        ' stored bottom and top points are origin-shifted only on the FlangeIndex 1 slope paths.
        If HashiraItemsB Is Nothing Then
            itemCount = 0
        Else
            itemCount = UBound(HashiraItemsB) + 1
        End If
        ReDim Preserve HashiraItemsB(itemCount)
        With HashiraItemsB(itemCount)
            .X = ix
            .Y = iy
            .Z = iz
            .CBx = bottomX
            .CBy = bottomY
            .CBz = bottomZ
            .CTx = topX
            .CTy = topY
            .CTz = topZ
        End With

        ' The RevitData flag is set to the column value before the symbol and instance calls
        ' below.
        RevitData.BuzaiFlag = EncodedStringTable.ColumnBuzaiFlag()

        ' Members shorter than 100 between bottom and top Z (the bounds are in mm) are not placed
        ' but logged. For example, bottomZ 3000 and topZ 3080 gives 80, which is logged.
        If topZ - bottomZ >= 100.0# Then
            GuageLbl2.Text = ""
            GuageLbl2.Visible = True
            GuageLbl2.Text = EncodedStringTable.PlacingColumnText()
            GuageLbl2.Refresh()

            Dim typeParam As New CCCRC_TypeParam

            ' DoEvents lets the form repaint the label before the Revit work runs.
            System.Windows.Forms.Application.DoEvents()

            ' Receives the working sizes, the section sizes, the slope code and the split result.
            ' A Nothing symbol returns False before the label is cleared, so the label stays
            ' visible.
            Dim symbol As FamilySymbol = ResolveColumnSymbol(doc, SIRCADdata.RCS, index, iz, sizeX, sizeY, sizeX2, sizeY2, slopeDir, forRebar, typeParam, splitResult, isFoundation, False)
            If symbol Is Nothing Then Return False

            GuageLbl2.Visible = False
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()

            GuageLbl2.Text = ""
            GuageLbl2.Visible = True
            GuageLbl2.Text = EncodedStringTable.CreatingColumnText()
            GuageLbl2.Refresh()

            System.Windows.Forms.Application.DoEvents()

            ' Places the instance at grid ix, iy, iz with the slope code. The final False
            ' separates column placement from the post call, which passes True.
            Dim instance As FamilyInstance = PlaceColumnInstance(uiApp, doc, symbol, index, ix, iy, iz, slopeDir, isFoundation, typeParam, False)
            If instance Is Nothing Then Return False

            ' Foundation instances are registered under a key formatted from ix, iy and iz. Only
            ' the first instance for a key is kept.
            If staFile = EncodedStringTable.FoundationStaFile() Then
                If Not RevitData.FoundationLinkList.ContainsKey(String.Format(EncodedStringTable.FoundationKeyFormat(), ix, iy, iz)) Then
                    RevitData.FoundationLinkList.Add(String.Format(EncodedStringTable.FoundationKeyFormat(), ix, iy, iz), instance)
                End If
            End If
            ' Stores the new element id in the ColInfoForRebar entry created for this call by the
            ' increment above.
            If forRebar Then SIRCADdata.ColInfoForRebar(SIRCADdata.ColInfoForRebarN).Eid = instance.Id
        Else
            ' The log line names the level iz, the FgoName and the grid ix and iy of the skipped
            ' short column.
            Convertlog.Log.WriteLine(EncodedStringTable.ShortColumnLogText() & CStr(iz) & fgoName & EncodedStringTable.DecodeText208() & _
                CStr(ix) & EncodedStringTable.DecodeText209() & CStr(iy) & EncodedStringTable.Decode2768_24())
        End If

        ' Clears and hides the progress label on both the placed and the logged path.
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()
        GuageLbl2.Visible = False

        Return True

    End Function

    ''' <summary>
    ''' Places a post. It has no slope or split handling, no rebar bookkeeping and no HashiraItemsB
    ''' entry, and its level index is the group number found from PPnum.
    ''' </summary>
    Private Function PlacePPBuzai(ByRef index As Integer) As Boolean
        Dim uiApp As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = uiApp.ActiveUIDocument.Document
        Dim haiRec As Integer = SIRCADdata.PolygonArrayNew(index).HaiRec
        Dim staRec As Integer = SIRCADdata.PolygonArrayNew(index).StaRec
        Dim fgoName As String = SIRCADdata.PolygonArrayNew(index).FgoName

        Dim sizeX As Double = 0
        Dim sizeX2 As Double = 0
        Dim sizeY As Double = 0
        Dim sizeY2 As Double = 0
        Dim groupNo As Integer = 0
        Dim itemNo As Integer = 0
        Dim ppIdx As Integer = 0
        Dim firstNo As Integer = 0
        Dim lastNo As Integer = 0
        Dim inArea As Boolean
        Dim bottomX As Double
        Dim topX As Double
        Dim bottomY As Double
        Dim topY As Double
        Dim bottomZ As Double
        Dim topZ As Double
        Dim extent As Double
        Dim slopeDir As Integer

        ' PPnum holds item counts per group from index 1, and the loop walks the running ranges to
        ' find the group holding haiRec. For example, PPnum 3, 0, 2 gives ranges 1–3, an empty
        ' group, then 4–5, so haiRec 5 yields group 3, item 2. If nothing matches, both stay 0.
        Dim ppCount As Integer = UBound(SIRCADdata.PPnum)
        For ppIdx = 1 To ppCount
            If SIRCADdata.PPnum(ppIdx) > 0 Then
                firstNo = lastNo + 1
            Else
                firstNo = lastNo
            End If
            lastNo = lastNo + SIRCADdata.PPnum(ppIdx)

            If firstNo <= haiRec And haiRec <= lastNo Then
                groupNo = ppIdx
                itemNo = haiRec - firstNo + 1
                Exit For
            End If
        Next

        '適用する寸法の選定
        SIRCADdata.RPH = SIRCADdata.PPhai(groupNo, itemNo)
        ' RCS is taken from the RP tables by staRec, overwriting the value left by any earlier
        ' column call.
        SIRCADdata.RCS = SIRCADdata.RPsta(staRec)

        inArea = False
        ' The area check uses the post's STX and STY from the RPH record, with groupNo in the
        ' level position.
        If ScadTool.CheckConvertArea(SIRCADdata.RPH.STX, SIRCADdata.RPH.STY, groupNo, _
                                     SIRCADdata.ConvAllSkeleton, DiffIndex.Column) Then inArea = True
        If inArea = False Then Return True

        sizeX = SIRCADdata.RCS.Dx
        sizeY = SIRCADdata.RCS.Dy

        sizeX2 = SIRCADdata.RCS.Dx
        sizeY2 = SIRCADdata.RCS.Dy

        bottomX = 0
        topX = 0
        bottomY = 0
        topY = 0
        bottomZ = 0
        topZ = 0
        extent = 0
        '図心値2点保持座標値
        ComputeSolidBounds(index, bottomX, topX, bottomY, topY, bottomZ, topZ, extent)

        ' Posts are always placed with slope code 0, whatever the bounds show.
        slopeDir = 0

        If topZ - bottomZ >= 100.0# Then
            GuageLbl2.Text = ""
            GuageLbl2.Visible = True
            GuageLbl2.Text = EncodedStringTable.PlacingPostText()
            GuageLbl2.Refresh()

            Dim typeParam As New CCCRC_TypeParam

            System.Windows.Forms.Application.DoEvents()

            ' groupNo is passed where PlaceBuzai passes iz, split result and foundation are fixed
            ' at 0 and False, and the last argument is True for posts.
            Dim symbol As FamilySymbol = ResolveColumnSymbol(doc, SIRCADdata.RCS, index, groupNo, sizeX, sizeY, sizeX2, sizeY2, slopeDir, False, typeParam, 0, False, True)
            If symbol Is Nothing Then Return False

            GuageLbl2.Visible = False
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()

            GuageLbl2.Text = ""
            GuageLbl2.Visible = True
            GuageLbl2.Text = EncodedStringTable.CreatingPostText()
            GuageLbl2.Refresh()

            System.Windows.Forms.Application.DoEvents()

            ' Grid X and Y are passed as 0, with groupNo as the level and True marking post
            ' placement.
            Dim instance As FamilyInstance = PlaceColumnInstance(uiApp, doc, symbol, index, 0, 0, groupNo, _
                slopeDir, False, typeParam, True)
            If instance Is Nothing Then Return False
        Else
            ' Short posts are logged by FgoName only, since no grid indices are known for them
            ' here.
            Convertlog.Log.WriteLine(EncodedStringTable.ShortPostLogText() & fgoName & EncodedStringTable.ShortPostLogSuffix())
        End If

        ' Hides the label after placement or logging; the early False returns above skip this.
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()
        GuageLbl2.Visible = False

        Return True

    End Function

End Class
