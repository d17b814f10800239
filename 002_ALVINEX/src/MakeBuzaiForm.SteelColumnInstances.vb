' Places one steel column family instance in the Revit document from a polygon record, then
' configures it. Start and end points come from CalculateCentroid. The polygon's HaiFile decides
' whether the pin flags and angle come from the KABEpoi/KABEsta wall records, from SPH, or from
' neither, and SCS supplies the side flags and offsets. In Difference mode ReconcileInstance may
' supply or fully handle an existing instance; otherwise a new column is placed and linked to an
' analytical member. The result is then rotated and receives its flags, offsets, dx/dy, grid label
' and SCJ joint values, all read from shared form state.
Option Strict Off
Option Explicit On

Imports App.Resources
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the placed or reconciled instance, or Nothing when placement or rotation fails. With
    ''' pointMode 0 one CalculateCentroid call for side gives both endpoints. Any other pointMode
    ''' calls it for side 1 and side 2 and combines them.
    ''' </summary>
    Private Function ApplyTypeParameters(uiApp As UIApplication, doc As Document, symbol As FamilySymbol,
        polygonIndex As Integer, gridX As Integer, gridY As Integer, floorIndex As Integer, side As Integer,
        extraValue As Double, pointMode As Integer, startJoint As Integer, endJoint As Integer, typeParam As CCCS_TypeParam, isSpecial As Boolean) As FamilyInstance
        ' x1..z1 is the base point and x2..z2 the top point; they are later passed through
        ' mm2inch, so they are held in millimetres.
        Dim x1, x2, y1, y2, z1, z2, angle As Double
        If pointMode = 0 Then
            CalculateCentroid(polygonIndex, x1, x2, y1, y2, z1, z2, angle, side)
        Else
            Dim tmpX1 As Double = 0
            Dim tmpX2 As Double = 0
            Dim tmpY1 As Double = 0
            Dim tmpY2 As Double = 0
            Dim tmpZ1 As Double = 0
            Dim tmpZ2 As Double = 0
            ' The temporaries keep the two calls apart: only the end coordinates of the side 1
            ' call and the start coordinates of the side 2 call are kept, and angle keeps the side
            ' 2 value because the second call overwrites it.
            CalculateCentroid(polygonIndex, tmpX1, tmpX2, tmpY1, tmpY2, tmpZ1, tmpZ2, angle, 1)
            x2 = tmpX2
            y2 = tmpY2
            z2 = tmpZ2
            CalculateCentroid(polygonIndex, tmpX1, tmpX2, tmpY1, tmpY2, tmpZ1, tmpZ2, angle, 2)
            x1 = tmpX1
            y1 = tmpY1
            z1 = tmpZ1
        End If

        ' If HaiFile matches neither string, the pin flags stay False and angle keeps the value
        ' from CalculateCentroid.
        Dim sakuzuFlag As Long = PolygonArrayNew(polygonIndex).SakuzuFlag
        Dim haiFile As String = PolygonArrayNew(polygonIndex).HaiFile
        Dim DanPin As Boolean = False
        Dim UpPin As Boolean = False
        If NoSpc(haiFile) = EncodedStringTable.Decode8094_16() Then
            ' Takes the first KABEpoi entry whose Fugo matches KABEH.FUGO, whose record index is
            ' nonzero and for which FindAbahIndex returns a positive index. Exit For ends the
            ' whole scan at that entry, and entries without a match are passed over.
            For i0 As Integer = 1 To KABEpoi.Num
                If KABEpoi.Fugo(i0) = KABEH.FUGO And KABEpoi.Rec(i0, 1) <> 0 Then
                    Dim m As Integer = KABEpoi.Rec(i0, 1)
                    With KABEsta(m)
                        Dim abahIndex As Integer = FindAbahIndex(sakuzuFlag, KABEsta(m))
                        If abahIndex > 0 Then
                            With .MABAH(abahIndex)
                                If .DPIN = EncodedStringTable.DecodeFlagMark() Then DanPin = True
                                If .UPIN = EncodedStringTable.DecodeFlagMark() Then UpPin = True
                                ' If .Angle does not parse, TryParse sets angle to 0 rather than
                                ' leaving the earlier value.
                                Double.TryParse(.Angle, angle)
                                Exit For
                            End With
                        End If
                    End With
                End If
            Next
        ElseIf NoSpc(haiFile) = EncodedStringTable.DecodeHaiFileAlt() Then
            If SPH.PDW = EncodedStringTable.DecodeFlagMark() Then DanPin = True
            If SPH.PUP = EncodedStringTable.DecodeFlagMark() Then UpPin = True
            angle = SPH.Angle
        Else
        End If
        ' For the six listed original family names, and only when the family name lacks the
        ' prefix, angle turns by 90 degrees if mapping the name with and without the substitution
        ' gives the same result. Example: 300 becomes 390 and wraps to 30; 270 becomes 360 and is
        ' kept, since the test is strictly greater than 360.
        If Not (symbol.FamilyName.StartsWith(EncodedStringTable.Decode730_10())) Then
            If typeParam.OriFamName = EncodedStringTable.Decode15356_28() Or typeParam.OriFamName = EncodedStringTable.Decode15022_28() Or typeParam.OriFamName = EncodedStringTable.Decode13878_32() Or
                typeParam.OriFamName = EncodedStringTable.Decode13574_28() Or typeParam.OriFamName = EncodedStringTable.Decode13240_30() Or typeParam.OriFamName = EncodedStringTable.Decode13064_26() Then

                Dim mappedName As String = Commons.MapFamilyName(typeParam.OriFamName)
                Dim mappedReplaced As String = Commons.MapFamilyName(typeParam.OriFamName.Replace(EncodedStringTable.DecodeReplaceFrom(), EncodedStringTable.DecodeSeparator()))

                If mappedName = mappedReplaced Then
                    angle = angle + 90
                    If angle > 360 Then angle = angle - 360
                End If
            End If
        End If

        ' CalcMove3D recomputes the base point from both endpoints and PinAkiSunpo and writes it
        ' back into x1..z1. The UpPin case does the same for the top point, but only when
        ' startJoint is 1 or endJoint is 2.
        If DanPin Then
            CalcFigure.CalcMove3D(x1, y1, z1, x1, y1, z1,
                x2, y2, z2, PinAkiSunpo, x1, y1, z1)
        End If
        If UpPin Then
            If startJoint = 1 Or endJoint = 2 Then
                CalcFigure.CalcMove3D(x2, y2, z2, x2, y2, z2,
                    x1, y1, z1, PinAkiSunpo, x2, y2, z2)
            End If
        End If

        ' dx and dy are taken after the pin adjustments, so they reflect the moved points. They
        ' feed ShouldSkipFamily and are also written as two parameters near the end.
        Dim dx = (x2 - x1)
        Dim dy = (y2 - y1)

        Dim jmakiTop As Boolean = False
        Dim jmakiSita As Boolean = False
        Dim makiMigi As Boolean = False
        Dim makiHidari As Boolean = False
        Dim makiOmote As Boolean = False
        Dim makiUra As Boolean = False
        Dim makiTopBV As Double = 0
        Dim makiTopBH As Double = 0
        Dim makiSitaBV As Double = 0
        Dim makiSitaBH As Double = 0
        Dim pat As String = ""
        Dim xkei As String = ""
        ' Side 1 reads the T fields of SCS.Dan(1) and any other side reads the B fields. Only the
        ' fourth pattern uses ClassifyMemberSection, which also fills makiOmote and makiUra. A
        ' pattern matching none of the strings leaves every flag False and every offset 0.
        If side = 1 Then
            pat = SCS.Dan(1).TPat
            xkei = SCS.Dan(1).TXKEI
        Else
            pat = SCS.Dan(1).BPAT
            xkei = SCS.Dan(1).BXKEI
        End If
        If pat = EncodedStringTable.Decode106_2() Then
            ComputeSideOffsets(polygonIndex, pat, jmakiTop, jmakiSita, makiMigi, makiHidari, makiTopBV, makiTopBH, makiSitaBV, makiSitaBH, side)
        ElseIf pat = EncodedStringTable.DecodePattern2() Then
            ComputeSideOffsets(polygonIndex, pat, jmakiTop, jmakiSita, makiMigi, makiHidari, makiTopBV, makiTopBH, makiSitaBV, makiSitaBH, side)
        ElseIf pat = EncodedStringTable.Decode10814_4() Or pat = EncodedStringTable.Decode10406_4() Then
            ComputeSideOffsets(polygonIndex, pat, jmakiTop, jmakiSita, makiMigi, makiHidari, makiTopBV, makiTopBH, makiSitaBV, makiSitaBH, side)
        ElseIf pat = EncodedStringTable.DecodePattern4() Then
            If xkei = EncodedStringTable.DecodeAt124Len2() Or xkei = EncodedStringTable.Decode268_4() Or xkei = EncodedStringTable.Decode5860_4() Then
                ClassifyMemberSection(polygonIndex, pat, jmakiTop, jmakiSita, makiMigi, makiHidari, makiOmote, makiUra, makiTopBV, makiTopBH, makiSitaBV, makiSitaBH, side)
            ElseIf xkei = EncodedStringTable.Decode6880_4() Then
                ClassifyMemberSection(polygonIndex, pat, jmakiTop, jmakiSita, makiMigi, makiHidari, makiOmote, makiUra, makiTopBV, makiTopBH, makiSitaBV, makiSitaBH, side)
            Else
                ClassifyMemberSection(polygonIndex, pat, jmakiTop, jmakiSita, makiMigi, makiHidari, makiOmote, makiUra, makiTopBV, makiTopBH, makiSitaBV, makiSitaBH, side)
            End If
        Else
        End If

        Dim iz As Integer = floorIndex
        ' cx and cz are the start and end heights measured from their floors' Zpos, shifted by
        ' Z1level, and PlaceColumn receives them as offsets. Example: z1 = 3500, Zpos(iz) = 3000
        ' and Z1level = 0 give cx = 500.
        Dim cx As Double = z1 - BasicGrid.Zpos(iz) + Z1level

        ' The top floor comes from TKai, but it becomes the floor above floorIndex when TKai is 0,
        ' or for special columns whose HaiFile matches the wall-record string.
        Dim iz2 As Integer
        If isSpecial Then
            iz2 = SPH.TKai
        Else
            iz2 = SCH.TKai
        End If
        If isSpecial AndAlso NoSpc(haiFile) = EncodedStringTable.Decode8094_16() Then
            iz2 = floorIndex + 1
        End If
        If iz2 = 0 Then
            iz2 = floorIndex + 1
        End If
        Dim cz As Double = z2 - BasicGrid.Zpos(iz2) + Z1level

        Dim baseLevel As Level = RevitUtils.GetLevel(uiApp, Tnam.Z(iz))
        Dim topLevel As Level = RevitUtils.GetLevel(uiApp, Tnam.Z(iz2))

        Dim p As XYZ
        ' Both points are raised by Z1level before conversion, unlike cx and cz.
        p = New XYZ(ConvertTool.mm2inch(x1), ConvertTool.mm2inch(y1), ConvertTool.mm2inch(z1 + Z1level))
        Dim p2xyz As XYZ
        p2xyz = New XYZ(ConvertTool.mm2inch(x2), ConvertTool.mm2inch(y2), ConvertTool.mm2inch(z2 + Z1level))

        ' Revit requires a FamilySymbol to be active before instances of it can be placed.
        If Not symbol.IsActive Then
            symbol.Activate()
        End If

        Dim ins As FamilyInstance = Nothing
        Dim diffMsgs As New List(Of String)

        ' A True result from ReconcileInstance returns its instance untouched. When diff comes
        ' back False for a point-based instance, the instance's current rotation about Z, in
        ' degrees, is subtracted so the later rotation only adds the difference. Example: a target
        ' of 90 and an existing 30 give a rotation of 60.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            Dim diff As Boolean = True
            If ReconcileInstance(doc, DiffIndex.Column, gridX, gridY, gridX, gridY, floorIndex, polygonIndex, baseLevel.Elevation, topLevel.Elevation, p, p2xyz, ins, diffMsgs, symbol, diff) Then
                Return ins
            End If

            If diff = False Then
                If TypeOf ins.Location Is LocationPoint Then
                    Dim rot As Double = XYZ.BasisX.AngleOnPlaneTo(ins.HandOrientation, XYZ.BasisZ) * 180 / Math.PI
                    angle = angle - rot
                Else
                End If
            End If
        End If
        Dim skipFlag As Boolean
        ' Only when reconciliation supplied no instance is a new column placed, logged and given
        ' an analytical member; a reused instance skips all of this.
        If ins Is Nothing Then
            skipFlag = ShouldSkipFamily(symbol, dx, dy, typeParam.OriFamName)
            ' The column is placed at the base and top levels' elevations with cx and cz as
            ' offsets, keeping the plan positions of p and p2xyz.
            ins = RevitUtilsCommand.PlaceColumn(New XYZ(p.X, p.Y, baseLevel.Elevation), symbol, baseLevel, topLevel, ConvertTool.mm2inch(cx), ConvertTool.mm2inch(cz), skipFlag, New XYZ(p2xyz.X, p2xyz.Y, topLevel.Elevation))
            doc.Regenerate()
            If ins Is Nothing Then
                Convertlog.Log.wm(EncodedStringTable.Decode19228_54())
                Return Nothing
            End If
            If SCNPCheck.QuavoniaFlag = 1 Then
                Convertlog.Log.wm(String.Format(EncodedStringTable.Decode840_78(), symbol.Name, ins.Id))
            Else
                Convertlog.Log.wm(String.Format(EncodedStringTable.Decode310_52(), symbol.Name))
            End If
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                For Each msg As String In diffMsgs
                    Convertlog.Log.wm(msg)
                Next
            End If

            If ins IsNot Nothing Then

                doc.Regenerate()

                Dim startPoint As XYZ = p
                Dim endPoint As XYZ = p2xyz

                ' Unlike the column placement, the analytical line runs between p and p2xyz at
                ' their actual heights. The association manager then links it to the new column.
                Dim analyticalMember As AnalyticalMember = AnalyticalMember.Create(doc, Line.CreateBound(startPoint, endPoint))

                If analyticalMember IsNot Nothing Then
                    Dim modelParam As Parameter = analyticalMember.Parameter(BuiltInParameter.STRUCTURAL_ANALYTICAL_MODEL)

                    If modelParam IsNot Nothing Then
                        modelParam.Set(1)
                    End If

                    Dim associationManager As AnalyticalToPhysicalAssociationManager = AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(doc)
                    associationManager.AddAssociation(analyticalMember.Id, ins.Id)

                End If

            End If
        End If

        ' Rounds to two decimals by adding 0.5 and truncating. Example: 45.126 becomes 4513.1,
        ' then 4513, then 45.13.
        If angle <> 0 Then
            angle = Int(angle * 100 + 0.5) / 100
        End If

        If angle <> 0 Then
            ' A point-based column is rotated about a vertical axis through its location point; a
            ' failed rotation logs and returns Nothing. A column with another location type
            ' instead gets the negated angle in radians on its bend direction parameter, when that
            ' parameter exists and is writable.
            If TypeOf ins.Location Is LocationPoint Then
                Dim loc As LocationPoint = ins.Location
                Dim basePoint As XYZ = loc.Point
                Dim pt2 As XYZ = New XYZ(basePoint.X, basePoint.Y, basePoint.Z + 1)
                Dim axis As Line = Line.CreateBound(basePoint, pt2)
                If Not ins.Location.Rotate(axis, ConvertTool.Ang2Rad(angle)) Then
                    Convertlog.Log.wm(EncodedStringTable.Decode30506_32())
                    Return Nothing
                End If
            Else
                Dim angPara As Parameter = ins.Parameter(BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE)
                If angPara IsNot Nothing AndAlso angPara.IsReadOnly = False Then
                    angPara.Set(-ConvertTool.Ang2Rad(angle))
                End If
            End If
        End If

        Dim flagValue As Integer = 0
        ' Each side flag is written as a number, 1 when set and 0 otherwise. Writing 0 explicitly
        ' also clears values on a reconciled instance.
        If makiHidari Then
            flagValue = 1
        End If
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode9908_14(), flagValue, False, typeParam.OriFamName)

        flagValue = 0
        If makiMigi Then
            flagValue = 1
        End If
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode9838_10(), flagValue, False, typeParam.OriFamName)

        flagValue = 0
        If jmakiSita Then
            flagValue = 1
        End If
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode9754_14(), flagValue, False, typeParam.OriFamName)

        flagValue = 0
        If jmakiTop Then
            flagValue = 1
        End If
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode9614_16(), flagValue, False, typeParam.OriFamName)

        ' The offsets and dx/dy are written unconverted, in the same units CalculateCentroid and
        ' ComputeSideOffsets produced.
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode9494_10(), makiTopBV, False, typeParam.OriFamName)
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode9340_10(), makiTopBH, False, typeParam.OriFamName)
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode9274_10(), makiSitaBV, False, typeParam.OriFamName)
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode9188_10(), makiSitaBH, False, typeParam.OriFamName)
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode108_4(), dx, False, typeParam.OriFamName)
        RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode13570_4(), dy, False, typeParam.OriFamName)

        ' Steel material is set only in normal mode with ConvertFlags(6) set. It is skipped when
        ' QuavoniaFlag is 1 and the family name contains the marker.
        If (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal) Then
            If ConvertFlags(6) Then
                If (SCNPCheck.QuavoniaFlag = 1 AndAlso typeParam.OriFamName.Contains(EncodedStringTable.Decode11552_6())) Then
                Else
                    RevitUtils.SetParameter_Steel(ins, GetSteelMaterialIndex(polygonIndex, DiffIndex.Column, side, True))
                End If

            End If
        End If


        ' The grid label is written only when both grid indices are positive, and it is built as
        ' prefix, gridX, separator, gridY, floor separator and iz.
        If gridX > 0 AndAlso gridY > 0 Then
            RevitUtils.SetParameter_String3(symbol, ins, EncodedStringTable.Decode30186_14(), EncodedStringTable.Decode9154_6() & gridX.ToString & EncodedStringTable.DecodeSeparator() & gridY.ToString & EncodedStringTable.DecodeFloorSeparator() & iz.ToString, typeParam.OriFamName)
        End If
        ' When the SCJ.JOIF mark is set, the first parameter takes SCJ.JOIL and the second takes
        ' 1. Otherwise both are set to 0.
        If SCJ.JOIF = EncodedStringTable.DecodeFlagMark() Then
            RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode7616_8(), SCJ.JOIL, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode7542_10(), 1, False, typeParam.OriFamName)
        Else
            RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode7616_8(), 0, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(symbol, ins, EncodedStringTable.Decode7542_10(), 0, False, typeParam.OriFamName)
        End If

        ' Family-level parameters are applied only in Normal mode, so Difference runs leave them
        ' as they were.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then ApplyParametersToFamily(symbol, ins, typeParam, True)

        Return ins
    End Function

End Class
