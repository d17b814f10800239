' Creates one Revit beam instance for converted member record nn and then sets its offsets and
' parameters. PlaceMemberInstance gets end points and sections from ArrangeSections. For some
' member files it replaces the plan end points with solid vertex data and shortens the ends by the
' pin clearance. It then derives the height offsets from the grid Z positions. In Difference mode
' an existing instance found by ReconcileInstance is returned untouched; otherwise the beam is
' placed on level2, paired with a new analytical member and given offsets, insertion-point values,
' end flags, loads, grid names and family parameters. KIND (0, 1 or 2) picks the data record (SGJ,
' KOBAH or YUKAH) that supplies the end values.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Math
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the placed or reused FamilyInstance, or Nothing if PlaceBeam fails. Reads member nn
    ''' from the shared SIRCADdata state, and also reads the SGJ/KOBAH/YUKAH/RGH/SGH records
    ''' selected for the current member. NGIND is used both as the grid Z index and in the level
    ''' lookup. The four grid indices only feed ReconcileInstance and the label and grid-name
    ''' parameters.
    ''' </summary>
    Private Function PlaceMemberInstance(ByVal uiApp As UIApplication,
                                         ByVal doc As Document,
                                         ByVal strFamilySymbol As FamilySymbol,
                                         ByVal nn As Integer,
                                         ByVal NGIND As Integer,
                                         ByVal KIND As Byte,
                                         ByVal GAXind As Integer,
                                         ByVal GAYind As Integer,
                                         ByVal GBXind As Integer,
                                         ByVal GBYind As Integer,
                                         ByVal btp As BBBS_TypeParam,
                                         ByVal bIsStructralFraming As Boolean
                                         ) As FamilyInstance

        ' fm (the member's file key) chooses which end-correction branch runs below. fflg is
        ' passed to FindKobhIndex to pick the matching entry.
        Dim fm As String = SIRCADdata.PolygonArrayNew(nn).HaiFile
        Dim fflg As Long = SIRCADdata.PolygonArrayNew(nn).SakuzuFlag

        ' All six end coordinates start at zero and are passed to ArrangeSections, which fills
        ' them together with ghan. The code below treats them as millimetre end points.
        Dim gX1 As Double = 0.0#
        Dim gX2 As Double = 0.0#
        Dim gY1 As Double = 0.0#
        Dim gY2 As Double = 0.0#
        Dim gZ1 As Double = 0.0#
        Dim gZ2 As Double = 0.0#

        ' Index 0 of ghan is never read; entries 1 to 3 are used, with 2 and 3 feeding the
        ' insertion-point values further down.
        Dim ghan(3) As SHariDanmenStructure
        Dim GHA1 As String = ""
        Dim GHA2 As String = ""

        Call ArrangeSections(nn, gX1, gY1, gZ1, gX2, gY2, gZ2,
                             NGIND, GHA1, GHA2, ghan)

        Dim S_isKaburi As Boolean = False
        Dim E_isKaburi As Boolean = False

        '-------------------------
        ' Conside Node Corection
        '-------------------------
        If fm = KOBAJU_tanNaS Then
            ' Checks every KABEpoi entry whose Fugo equals the current KABEH.FUGO and whose
            ' Rec(pnk, 1) is non-zero. The S/E flags are only ever set to True and never cleared,
            ' so when several entries match, any one can turn a flag on, and the last match's
            ' coordinates stand.
            Dim pnkNum As Integer = SIRCADdata.KABEpoi.Num

            For pnk = 1 To pnkNum
                If (SIRCADdata.KABEpoi.Fugo(pnk) = SIRCADdata.KABEH.FUGO) AndAlso SIRCADdata.KABEpoi.Rec(pnk, 1) <> 0 Then
                    Dim KABExSTAind As Integer = SIRCADdata.KABEpoi.Rec(pnk, 1)
                    Dim KB_KBXS As ScadSTAStructure.KABExSTA = SIRCADdata.KABEsta(KABExSTAind)
                    ' A kbh of 0 or less means no matching entry for fflg, and the end points keep
                    ' their ArrangeSections values.
                    Dim kbh As Integer = FindKobhIndex(fflg, KB_KBXS)
                    If kbh > 0 Then
                        Dim KBXKH As ScadSTAStructure.KABExKOBARIH = KB_KBXS.KOBH(kbh)

                        If KBXKH.SPIN = WritePin Then
                            S_isKaburi = True
                        End If
                        If KBXKH.EPIN = WritePin Then
                            E_isKaburi = True
                        End If

                        ' When Danmen is WritePin, the end points come from solid 3 (if there are
                        ' 3 solids) or solid 2 (if there are 4); otherwise they come from solid 1.
                        ' Any other SolidNum leaves the coordinates unchanged.
                        If KBXKH.Danmen = WritePin Then
                            If SIRCADdata.PolygonArrayNew(nn).SolidNum = 3 Then
                                ' (3)
                                If SIRCADdata.PolygonArrayNew(nn).SolidN(1).PointNum >= 8 Then
                                    ' The start is the midpoint of vertices 3 and 4 and the end is
                                    ' the midpoint of vertices 7 and 8, shifted by the Revit
                                    ' origin converted to mm. For example, vertex X values of 100
                                    ' and 300 with a zero origin give gX1 = 200. Only the vertex
                                    ' count of SolidN(1) is checked before these reads.
                                    gX1 = (SIRCADdata.PolygonArrayNew(nn).SolidN(3).XYZ(3).X + SIRCADdata.PolygonArrayNew(nn).SolidN(3).XYZ(4).X) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    gY1 = (SIRCADdata.PolygonArrayNew(nn).SolidN(3).XYZ(3).Y + SIRCADdata.PolygonArrayNew(nn).SolidN(3).XYZ(4).Y) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                    gX2 = (SIRCADdata.PolygonArrayNew(nn).SolidN(3).XYZ(7).X + SIRCADdata.PolygonArrayNew(nn).SolidN(3).XYZ(8).X) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    gY2 = (SIRCADdata.PolygonArrayNew(nn).SolidN(3).XYZ(7).Y + SIRCADdata.PolygonArrayNew(nn).SolidN(3).XYZ(8).Y) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                End If
                            ElseIf SIRCADdata.PolygonArrayNew(nn).SolidNum = 4 Then
                                ' (4)
                                If SIRCADdata.PolygonArrayNew(nn).SolidN(1).PointNum >= 8 Then
                                    gX1 = (SIRCADdata.PolygonArrayNew(nn).SolidN(2).XYZ(3).X + SIRCADdata.PolygonArrayNew(nn).SolidN(2).XYZ(4).X) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    gY1 = (SIRCADdata.PolygonArrayNew(nn).SolidN(2).XYZ(3).Y + SIRCADdata.PolygonArrayNew(nn).SolidN(2).XYZ(4).Y) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                    gX2 = (SIRCADdata.PolygonArrayNew(nn).SolidN(2).XYZ(7).X + SIRCADdata.PolygonArrayNew(nn).SolidN(2).XYZ(8).X) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    gY2 = (SIRCADdata.PolygonArrayNew(nn).SolidN(2).XYZ(7).Y + SIRCADdata.PolygonArrayNew(nn).SolidN(2).XYZ(8).Y) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                End If
                            ElseIf SIRCADdata.PolygonArrayNew(nn).SolidNum = 2 Then
                                ' (2)
                                gX1 = SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(2).X + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                gY1 = SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(2).Y + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                gX2 = SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(1).X + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                gY2 = SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(1).Y + ConvertTool.inch2mm(RevitData.RevitOriginY)
                            End If
                        Else
                            If SIRCADdata.PolygonArrayNew(nn).SolidNum = 3 Then
                                ' (3)
                                If SIRCADdata.PolygonArrayNew(nn).SolidN(1).PointNum >= 8 Then
                                    gX1 = (SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(3).X + SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(4).X) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    gY1 = (SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(3).Y + SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(4).Y) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                    gX2 = (SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(7).X + SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(8).X) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    gY2 = (SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(7).Y + SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(8).Y) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                End If
                            ElseIf SIRCADdata.PolygonArrayNew(nn).SolidNum = 4 Then
                                ' (4)
                                If SIRCADdata.PolygonArrayNew(nn).SolidN(1).PointNum >= 8 Then
                                    gX1 = (SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(3).X + SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(4).X) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    gY1 = (SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(3).Y + SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(4).Y) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                    gX2 = (SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(7).X + SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(8).X) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                    gY2 = (SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(7).Y + SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(8).Y) / 2.0 + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                End If
                            ElseIf SIRCADdata.PolygonArrayNew(nn).SolidNum = 2 Then
                                ' (2)
                                gX1 = SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(2).X + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                gY1 = SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(2).Y + ConvertTool.inch2mm(RevitData.RevitOriginY)
                                gX2 = SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(1).X + ConvertTool.inch2mm(RevitData.RevitOriginX)
                                gY2 = SIRCADdata.PolygonArrayNew(nn).SolidN(1).XYZ(1).Y + ConvertTool.inch2mm(RevitData.RevitOriginY)
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf fm = KOBAJU_tanNo Then
            ' Here the right-side value sets the end flag and the left-side value sets the start
            ' flag.
            If SIRCADdata.KOBAH.SIGR = WritePin Then
                E_isKaburi = True
            End If
            If SIRCADdata.KOBAH.SIGL = WritePin Then
                S_isKaburi = True
            End If
        End If

        If S_isKaburi = True Then
            ' CalcMove3D gets the start point, the end point and SIRCADdata.PinAkiSunpo, and
            ' writes its result back into gX1, gY1 and gZ1. The end-point call that follows
            ' therefore uses the already shifted start.
            CalcFigure.CalcMove3D(gX1, gY1, gZ1, gX1, gY1, gZ1, gX2, gY2, gZ2, SIRCADdata.PinAkiSunpo, gX1, gY1, gZ1)
        End If

        If E_isKaburi = True Then
            CalcFigure.CalcMove3D(gX2, gY2, gZ2, gX2, gY2, gZ2, gX1, gY1, gZ1, SIRCADdata.PinAkiSunpo, gX2, gY2, gZ2)
        End If

        Dim GhanDataCount As Integer = 0
        For j = 1 To 3
            If ghan(j).Visible = True Then
                GhanDataCount += 1
            End If
        Next

        ' Preparing for Beam Revit Element.
        Dim nx As Integer = NGIND
        Dim ny As Integer = NGIND
        Dim of1 As Double = 0
        Dim of2 As Double = 0

        ' For the special index Nspz + 2, offsets are measured from grid Z 1 corrected by Z0level.
        ' Example: gZ1 = 3500, Zpos(1) = 0, Z0level = -200 and Z1level = 100 give of1 = 3500 - 200
        ' + 100 = 3400.
        If NGIND = SIRCADdata.Nspz + 2 Then
            of1 = gZ1 - (SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level) + SIRCADdata.Z1level
            of2 = gZ2 - (SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level) + SIRCADdata.Z1level
        Else
            ' Otherwise the offset is measured from the grid's own Z position. Example: gZ1 =
            ' 3500, Zpos(nx) = 3000 and Z1level = 100 give of1 = 600. of1 and of2 are applied only
            ' in the height-offset block further down.
            of1 = gZ1 - SIRCADdata.BasicGrid.Zpos(nx) + SIRCADdata.Z1level
            of2 = gZ2 - SIRCADdata.BasicGrid.Zpos(ny) + SIRCADdata.Z1level
        End If

        ' Both levels come from the same index, so level1 and level2 resolve from the same name.
        Dim level1 As Autodesk.Revit.DB.Level = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(nx))
        Dim level2 As Autodesk.Revit.DB.Level = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(ny))

        ' Z1level is added so the points carry absolute heights. Placement below uses only their X
        ' and Y and takes Z from level2.
        Dim girderStartPoint As XYZ = ConvertTool.mm2inch(New XYZ(gX1, gY1, (gZ1 + SIRCADdata.Z1level)))
        Dim girderEndPoint As XYZ = ConvertTool.mm2inch(New XYZ(gX2, gY2, (gZ2 + SIRCADdata.Z1level)))

        ' A family symbol has to be active before the Revit API can place an instance of it.
        If Not strFamilySymbol.IsActive Then
            strFamilySymbol.Activate()
        End If

        '----------------------------------------------------------------------------------------------------------
        ' If "Difference" is selected, Check Existing Girders Element.
        ' If One of the Girder Element Is existing, Don't make it, and take the element.
        '----------------------------------------------------------------------------------------------------------
        Dim targetGirderBeam As FamilyInstance = Nothing
        ' Starts as True, so outside Difference mode the height offsets further down are always
        ' written. In Difference mode it goes to ReconcileInstance together with instancelogs.
        Dim CheckFamiliyAlreadyExist As Boolean = True
        Dim instancelogs As List(Of String) = New List(Of String)
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            ' KIND 0 compares against SGJ entries; every other KIND compares against Girder
            ' entries.
            Dim diff2Girder As DiffIndex = If(KIND = 0, DiffIndex.SGJ, DiffIndex.Girder)
            Dim existingInstance As Boolean = ReconcileInstance(doc, diff2Girder, GAXind, GAYind, GBXind, GBYind, NGIND, nn, level2.Elevation, level2.Elevation, girderStartPoint, girderEndPoint, targetGirderBeam, instancelogs, strFamilySymbol, CheckFamiliyAlreadyExist)
            ' A match returns at once, so none of the offset or parameter writes below touch a
            ' reused instance.
            If existingInstance = True Then
                Return targetGirderBeam
            End If
        End If


        '=========================================================================================================
        '
        ' Make Girder (梁)
        '
        '=========================================================================================================
        If targetGirderBeam Is Nothing Then

            ' Both ends are placed at level2's elevation. The real end heights come later from the
            ' of1/of2 offset parameters.
            targetGirderBeam = RevitUtilsCommand.PlaceBeam(girderStartPoint.X, girderStartPoint.Y, level2.Elevation, girderEndPoint.X, girderEndPoint.Y, level2.Elevation, level1, level2, strFamilySymbol)
            ' Regenerating after placement lets the new instance's parameters be read and set in
            ' the steps below.
            doc.Regenerate()
            ' On failure, the symbol name and both end points (mm, with Z1level added) are logged
            ' and Nothing is returned.
            If targetGirderBeam Is Nothing Then
                Convertlog.Log.wm(String.Format(My.Resources.MakeBuzai_String21, strFamilySymbol.Name, gX1, gY1, (gZ1 + SIRCADdata.Z1level), gX2, gY2, (gZ2 + SIRCADdata.Z1level)))
                Return Nothing
            Else
                If (SCNPCheck.QuavoniaFlag = 1) Then
                    Convertlog.Log.wm(String.Format(My.Resources.MakeBuzai_String22, strFamilySymbol.Name, targetGirderBeam.Id))
                Else
                    Convertlog.Log.wm(String.Format(My.Resources.MakeBuzai_String23, strFamilySymbol.Name))
                End If
            End If

            ' Write Log
            If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                ' The Difference-mode log lines from ReconcileInstance are written only once a new
                ' beam has been created.
                For Each v In instancelogs
                    Convertlog.Log.wm(v)
                Next
            End If


            ' Physical Beam to Analytical Beam
            If Not targetGirderBeam Is Nothing Then
                doc.Regenerate()

                Dim S1 As XYZ = girderStartPoint
                Dim S2 As XYZ = girderEndPoint

                ' 線の生成
                Dim LOC As Line = Line.CreateBound(S1, S2)
                Dim DcMember As AnalyticalMember = Nothing

                DcMember = AnalyticalMember.Create(doc, LOC)

                If Not DcMember Is Nothing Then
                    ' This built-in parameter is set to 0 for structural framing and to 4
                    ' otherwise, and only when the analytical member exposes it.
                    Dim SetPara As Parameter = DcMember.Parameter(CType(-1013453, BuiltInParameter))

                    If Not SetPara Is Nothing Then
                        If bIsStructralFraming = True Then
                            SetPara.Set(0)
                        Else
                            SetPara.Set(4)
                        End If

                    End If
                    ' Associating the analytical member with the physical beam ties the two
                    ' elements together in the document.
                    Dim m_AnalyticalToPhysicalAssociationmManager As AnalyticalToPhysicalAssociationManager = AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(doc)
                    m_AnalyticalToPhysicalAssociationmManager.AddAssociation(DcMember.Id, targetGirderBeam.Id)
                End If
            End If
        End If
        ' BeamMove
        Dim bm2 As Parameter = Nothing
        ' ConvertFlags(4) forces the offset update even when the flag is False.
        If ConvertFlags(4) OrElse CheckFamiliyAlreadyExist = True Then

            bm2 = targetGirderBeam.Parameter(CType(-1001571, BuiltInParameter))
            If Not bm2 Is Nothing Then
                ' Each end offset is written only when the stored value, converted back to mm,
                ' differs from of1 by more than 0.00001. This avoids redundant sets, and a
                ' rejected Set is logged with the parameter name and value.
                If Abs(ConvertTool.inch2mm(bm2.AsDouble) - of1) > 0.00001 Then
                    If bm2.Set(ConvertTool.mm2inch(of1)) = False Then
                        Convertlog.Log.wm(My.Resources.AdjustHeightUEHA & bm2.Definition.Name & My.Resources.AdjustHeightValue & of1)
                    End If
                End If
            End If
            ' Same check and write for the end-side offset using of2.
            bm2 = targetGirderBeam.Parameter(CType(-1001572, BuiltInParameter))
            If Not bm2 Is Nothing Then
                If Abs(ConvertTool.inch2mm(bm2.AsDouble) - of2) > 0.00001 Then
                    If bm2.Set(ConvertTool.mm2inch(of2)) = False Then
                        Convertlog.Log.wm(My.Resources.AdjustHeightUEHA & bm2.Definition.Name & My.Resources.AdjustHeightValue & of2)
                    End If
                End If
            End If
        End If

        Dim reversInsertPoint As Boolean
        ' reversInsertPoint ends up True when the RGH X coordinates are equal or when STY < ENY.
        ' Example: STX = 5, ENX = 2, STY = 1, ENY = 3 gives True; STX = 1, ENX = 4, STY = 5, ENY =
        ' 2 gives False.
        If (SIRCADdata.RGH.STX <> SIRCADdata.RGH.ENX) Then
            If SIRCADdata.RGH.STX >= SIRCADdata.RGH.ENX OrElse SIRCADdata.RGH.STY >= SIRCADdata.RGH.ENY Then
                reversInsertPoint = SIRCADdata.RGH.STX > SIRCADdata.RGH.ENX AndAlso SIRCADdata.RGH.STY < SIRCADdata.RGH.ENY
            Else
                reversInsertPoint = True
            End If
        Else
            reversInsertPoint = True
        End If

        ' The two insertion-point parameters, named by EncodedStringTable, get the Yori values of
        ' sections 3 and 2. Both are negated when reversInsertPoint is True.
        If reversInsertPoint Then
            RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, EncodedStringTable.Decode24262_4(), -ghan(3).Yori, False, btp.OriFamName)
            RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, EncodedStringTable.Decode21846_4(), -ghan(2).Yori, False, btp.OriFamName)
        Else
            RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, EncodedStringTable.Decode24262_4(), ghan(3).Yori, False, btp.OriFamName)
            RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, EncodedStringTable.Decode21846_4(), ghan(2).Yori, False, btp.OriFamName)
        End If

        ' The start-side value is parsed with Val from the record chosen by KIND, so non-numeric
        ' text gives 0. A KIND outside 0 to 2, or a read-only parameter, leaves it unchanged.
        Dim bOffsetZParameter As Parameter = targetGirderBeam.Parameter(CType(-1001515, BuiltInParameter))
        If Not bOffsetZParameter Is Nothing AndAlso bOffsetZParameter.IsReadOnly = False Then
            If KIND = 0 Then
                bOffsetZParameter.Set(Val(SIRCADdata.SGJ.SIGL))
            ElseIf KIND = 1 Then
                bOffsetZParameter.Set(Val(SIRCADdata.KOBAH.SIGL))
            ElseIf KIND = 2 Then
                bOffsetZParameter.Set(Val(SIRCADdata.YUKAH.SIGL))
            End If
        End If

        ' Same as above for the end side, using the SIGR values.
        Dim bOffsetZ2Parameter As Parameter = targetGirderBeam.Parameter(CType(-1001516, BuiltInParameter))
        If Not bOffsetZ2Parameter Is Nothing AndAlso bOffsetZ2Parameter.IsReadOnly = False Then
            If KIND = 0 Then
                bOffsetZ2Parameter.Set(Val(SIRCADdata.SGJ.SIGR))
            ElseIf KIND = 1 Then
                bOffsetZ2Parameter.Set(Val(SIRCADdata.KOBAH.SIGR))
            ElseIf KIND = 2 Then
                bOffsetZ2Parameter.Set(Val(SIRCADdata.YUKAH.SIGR))
            End If
        End If

        Dim OfZ As Double = 0.0
        Dim OfX As Double = 0.0

        ' OfZ and OfX start at 0 before GetPinOffsets for this KIND. Their final values are
        ' converted to model units and written, and each rejected Set is logged.
        GetPinOffsets(OfZ, OfX, KIND)

        Dim bYmoveParameter As Parameter = targetGirderBeam.Parameter(CType(-1152359, BuiltInParameter))
        If Not bYmoveParameter Is Nothing Then
            If Not bYmoveParameter.Set(ConvertTool.mm2inch(OfZ)) Then
                Convertlog.Log.wm(String.Format(My.Resources.GIRDER_YOFFSET1, bYmoveParameter.Definition.Name, OfZ))
            End If
        End If
        bYmoveParameter = targetGirderBeam.Parameter(CType(-1152360, BuiltInParameter))
        If Not bYmoveParameter Is Nothing Then
            If Not bYmoveParameter.Set(ConvertTool.mm2inch(OfX)) Then
                Convertlog.Log.wm(String.Format(My.Resources.GIRDER_YOFFSET1, bYmoveParameter.Definition.Name, OfX))
            End If
        End If

        '-------------------------
        ' General configuration.
        '-------------------------
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then
            ' Length parameters and steel material are only written in Normal mode.
            Call SetLengthParameters(strFamilySymbol, targetGirderBeam, btp.OriFamName, KIND, ghan)

            If ConvertFlags(6) Then
                ' Under QuavoniaFlag 1, families whose name contains either encoded string keep
                ' their steel material.
                If Not (SCNPCheck.QuavoniaFlag = 1 AndAlso (btp.OriFamName.Contains(EncodedStringTable.Decode5608_12()) OrElse btp.OriFamName.Contains(EncodedStringTable.Decode5844_14()))) Then
                    ' GetSteelMaterialIndex is always queried with the Girder diff index, whatever
                    ' KIND is.
                    RevitUtils.SetParameter_Steel(targetGirderBeam, GetSteelMaterialIndex(nn, DiffIndex.Girder, -1, True))
                End If
            End If

        End If

        ' The label uses a different format and argument order per KIND: GAX, GAY, GBX, GBY for
        ' KIND 0 and GAX, GBX, GAY, GBY for the others.
        If KIND = 0 Then
            RevitUtils.SetParameter_String3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG661, String.Format(My.Resources.GGGG662,
    GAXind, GAYind, GBXind, GBYind, NGIND), btp.OriFamName)
        Else
            RevitUtils.SetParameter_String3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG661, String.Format(My.Resources.GGGG663,
    GAXind, GBXind, GAYind, GBYind, NGIND), btp.OriFamName)
        End If

        ' ==============================
        '
        ' Jyou Load and Hu Load string
        '
        ' ==============================
        If KIND = 0 Then
            ' With QuavoniaFlag 1 a load is written only when its length is at least 1 and its
            ' flag is WritePin. Otherwise only the flag matters. The value and its 1.0/0.0 marker
            ' are always written as a pair.
            If SCNPCheck.QuavoniaFlag = 1 Then
                If SIRCADdata.SGJ.JOLL >= 1 Then
                    If SIRCADdata.SGJ.JOLF = WritePin Then
                        RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG664, SIRCADdata.SGJ.JOLL, False, btp.OriFamName)
                        RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG665, 1.0, False, btp.OriFamName)
                    Else
                        RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG664, 0.0, False, btp.OriFamName)
                        RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG665, 0.0, False, btp.OriFamName)
                    End If
                Else
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG664, 0.0, False, btp.OriFamName)
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG665, 0.0, False, btp.OriFamName)
                End If
                ' The right-side load pair follows the same rule as the left, using JORL and JORF.
                If SIRCADdata.SGJ.JORL >= 1 Then
                    If SIRCADdata.SGJ.JORF = WritePin Then
                        RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG666, SIRCADdata.SGJ.JORL, False, btp.OriFamName)
                        RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG667, 1.0, False, btp.OriFamName)
                    Else
                        RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG666, 0.0, False, btp.OriFamName)
                        RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG667, 0.0, False, btp.OriFamName)
                    End If
                Else
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG666, 0.0, False, btp.OriFamName)
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG667, 0.0, False, btp.OriFamName)
                End If

            Else

                If SIRCADdata.SGJ.JOLF = WritePin Then
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG664, SIRCADdata.SGJ.JOLL, False, btp.OriFamName)
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG665, 1.0, False, btp.OriFamName)
                Else
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG664, 0.0, False, btp.OriFamName)
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG665, 0.0, False, btp.OriFamName)
                End If
                If SIRCADdata.SGJ.JORF = WritePin Then
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG666, SIRCADdata.SGJ.JORL, False, btp.OriFamName)
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG667, 1.0, False, btp.OriFamName)
                Else
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG666, 0.0, False, btp.OriFamName)
                    RevitUtils.SetParameter_Number3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG667, 0.0, False, btp.OriFamName)
                End If

            End If
        End If


        If SCNPCheck.QuavoniaFlag = 1 Then
            Dim pSL As Autodesk.Revit.DB.Parameter = Nothing
            Dim pSR As Autodesk.Revit.DB.Parameter = Nothing

            Dim SL As Integer = 0
            Dim SR As Integer = 0

            ' For KIND 0 the SIGL/SIGR values are written as they are. For KIND 1 and 2 they are
            ' inverted: a value of 1 becomes 0 and anything else becomes 1, so "0" or "2" both
            ' give 1.
            If KIND = 0 Then
                pSL = targetGirderBeam.LookupParameter(My.Resources.GGGG668)
                pSR = targetGirderBeam.LookupParameter(My.Resources.GGGG669)
                SL = CInt(Val(SIRCADdata.SGJ.SIGL))
                SR = CInt(Val(SIRCADdata.SGJ.SIGR))

            ElseIf KIND = 1 Then
                pSL = targetGirderBeam.LookupParameter(My.Resources.GGGG670)
                pSR = targetGirderBeam.LookupParameter(My.Resources.GGGG671)
                SL = If(Val(SIRCADdata.KOBAH.SIGL) = 1, 0, 1)
                SR = If(Val(SIRCADdata.KOBAH.SIGR) = 1, 0, 1)
            ElseIf KIND = 2 Then
                pSL = targetGirderBeam.LookupParameter(My.Resources.GGGG670)
                pSR = targetGirderBeam.LookupParameter(My.Resources.GGGG671)
                SL = If(Val(SIRCADdata.YUKAH.SIGL) = 1, 0, 1)
                SR = If(Val(SIRCADdata.YUKAH.SIGR) = 1, 0, 1)
            End If

            ' Each flag is written only if the parameter exists on the instance and is writable.
            If Not pSL Is Nothing Then
                If pSL.IsReadOnly = False Then
                    pSL.Set(SL)
                End If
            End If

            If Not pSR Is Nothing Then
                If pSR.IsReadOnly = False Then
                    pSR.Set(SR)
                End If
            End If

            ' Scaling is set on the family type, not the instance, so it affects every instance of
            ' this symbol. It is 1 when the family name contains GGGG672 and 2 otherwise.
            If btp.OriFamName.Contains(My.Resources.GGGG672) OrElse btp.OriFamName.Contains(My.Resources.GGGG673) Then
                Dim pS As Autodesk.Revit.DB.Parameter = targetGirderBeam.Symbol.LookupParameter(My.Resources.GGGG674)
                Dim dScalingX As Integer = If(btp.OriFamName.Contains(My.Resources.GGGG672), 1, 2)
                If Not pS Is Nothing Then
                    If pS.IsReadOnly = False Then
                        pS.Set(dScalingX)
                    End If
                End If
            End If

        End If

        If KIND = 0 Then
            Dim strGAX As String
            Dim strGBX As String
            Dim strGAY As String
            Dim strGBY As String
            ' Grid names are filled only when DELNG is 0. An index of 0, or one not below the name
            ' list's Count, gives an empty name; for example, GAXind = 0 gives strGAX = "".
            If SIRCADdata.SGH.DELNG = 0 Then
                strGAX = If(GAXind <> 0 AndAlso GAXind < SIRCADdata.Tnam.X.Count, SIRCADdata.Tnam.X(GAXind), "")
                strGBX = If(GBXind <> 0 AndAlso GBXind < SIRCADdata.Tnam.X.Count, SIRCADdata.Tnam.X(GBXind), "")
                strGAY = If(GAYind <> 0 AndAlso GAYind < SIRCADdata.Tnam.Y.Count, SIRCADdata.Tnam.Y(GAYind), "")
                strGBY = If(GBYind <> 0 AndAlso GBYind < SIRCADdata.Tnam.Y.Count, SIRCADdata.Tnam.Y(GBYind), "")
            Else
                strGAX = ""
                strGBX = ""
                strGAY = ""
                strGBY = ""
            End If
            ' All four grid-name parameters are always written, possibly with empty strings, so
            ' earlier values are overwritten.
            RevitUtils.SetParameter_String3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG676, strGAX, btp.OriFamName)
            RevitUtils.SetParameter_String3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG678, strGAY, btp.OriFamName)
            RevitUtils.SetParameter_String3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG677, strGBX, btp.OriFamName)
            RevitUtils.SetParameter_String3(strFamilySymbol, targetGirderBeam, My.Resources.GGGG679, strGBY, btp.OriFamName)
        End If

        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then
            ' Remaining family parameters from btp are applied only in Normal mode and run after
            ' all the writes above.
            Call ApplyFamilyParameters(strFamilySymbol, targetGirderBeam, btp, True)
        End If

        Return targetGirderBeam

    End Function

End Class
