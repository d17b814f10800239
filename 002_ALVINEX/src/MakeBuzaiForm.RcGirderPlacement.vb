' Places one girder from the converted SIRCAD data as a Revit beam. PlaceBuzai2 loads the girder
' record into SIRCADdata.RGH and the start column record into SIRCADdata.RGS, which are shared
' with the rest of the form. In rebar mode it also adds an entry to GirInfoForRebar and fills the
' four cover-type fields below. It then obtains a family symbol and hands the symbol to
' PlaceBuzaiInstance. PlaceBuzaiInstance creates or reconciles the instance, adds an analytical
' member, and writes level offsets, section, cover, direction and grid-label parameters. The cover
' fields must therefore be set by PlaceBuzai2 before PlaceBuzaiInstance reads them.
Imports ClassLibrary1
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ScadTool
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cover types found or created by PlaceBuzai2 in rebar mode and later written to the beam by
    ''' PlaceBuzaiInstance; when rebar mode is off they are not refreshed and keep whatever an
    ''' earlier call stored.
    ''' </summary>
    Dim CoverTypeBase As Autodesk.Revit.DB.Structure.RebarCoverType
    Dim CoverTypeSecond As Autodesk.Revit.DB.Structure.RebarCoverType
    Dim CoverTypeThird As Autodesk.Revit.DB.Structure.RebarCoverType
    Dim CoverTypeBottom As Autodesk.Revit.DB.Structure.RebarCoverType

    ''' <summary>
    ''' 個々の梁を作成する
    ''' </summary>
    Private Function PlaceBuzai2(ByRef nn As Integer, Rebar As Boolean) As Boolean

        ' Returns False when the start column file matches no known case or when symbol lookup or
        ' placement fails. Returns True after a successful placement, and also returns True early
        ' in rebar mode when no grid cell of the girder lies in the conversion area, in which case
        ' nothing is placed.
        Dim Fx1, Fy1, Fx2, Fy2 As Integer

        Dim revitApp As Autodesk.Revit.UI.UIApplication = RevitData.RevitCommandData.Application
        Dim revitDoc As Autodesk.Revit.DB.Document = revitApp.ActiveUIDocument.Document

        ' The girder and start column are identified by a file name plus record number taken from
        ' polygon entry nn.
        Dim _HaiFile As String = SIRCADdata.PolygonArrayNew(nn).HaiFile '取付き先梁ファイル

        Dim _HaiRec As Integer = SIRCADdata.PolygonArrayNew(nn).HaiRec '取付き先梁レコード

        Dim _StaFile As String = SIRCADdata.PolygonArrayNew(nn).StaFile    '始端部柱ファイル

        Dim _StaRec As Integer = SIRCADdata.PolygonArrayNew(nn).StaRec      '始端部柱レコード

        Dim itx As Integer, ity As Integer, ik As Integer
        Dim kk1 As Integer, kk2 As Integer


        ' One kind of girder file is read straight from the RGhai/RGfks arrays through the four
        ' indices that AGhiRec returns. Any other file is read from GGThai, and only the listed
        ' fields are copied into RGH, so the other RGH fields and RGF keep their previous values.
        If _HaiFile = EncodedStringTable.Decode18418_12() Then
            ScadTool.AGhiRec(_HaiRec, itx, ity, ik, kk1)
            SIRCADdata.RGH = SIRCADdata.RGhai(itx, ity, ik, kk1)
            SIRCADdata.RGF = SIRCADdata.RGfks(itx, ity, ik, kk1)
        Else

            ' On this branch kk1 is never assigned and stays 0, so the cover selection below
            ' always takes its first set of values.
            ScadTool.AIndNodeTN(_HaiFile, _HaiRec, ik, kk2)

            SIRCADdata.GGTH = SIRCADdata.GGThai(ik, kk2)

            SIRCADdata.RGH.FUGO = SIRCADdata.GGTH.Fugo    '符号
            SIRCADdata.RGH.STX = SIRCADdata.GGTH.STX    '始点X
            SIRCADdata.RGH.STY = SIRCADdata.GGTH.STY    '始点Y
            SIRCADdata.RGH.ENX = SIRCADdata.GGTH.ENX    '終点X
            SIRCADdata.RGH.ENY = SIRCADdata.GGTH.ENY    '終点Y
            SIRCADdata.RGH.LSUIHEI = SIRCADdata.GGTH.LSUIHEI
            SIRCADdata.RGH.RSUIHEI = SIRCADdata.GGTH.RSUIHEI

        End If

        Dim STARec As Integer = _StaRec


        ' The trimmed column file name picks the array that RGS is read from and the BuzaiFlag
        ' that later drives the cover choice. An unrecognised name returns False before anything
        ' is created.
        Select Case MyboxLib.NoSpc(_StaFile)


            Case EncodedStringTable.Decode28504_12()
                SIRCADdata.RGS = SIRCADdata.GGGsta(STARec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeRcColumnFlag()

            Case EncodedStringTable.Decode3504_12()
                SIRCADdata.RGS = SIRCADdata.CGGsta(STARec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeText351()

            Case EncodedStringTable.Decode3276_12()
                SIRCADdata.RGS = SIRCADdata.FGGsta(STARec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeAt556Len6()

            Case EncodedStringTable.Decode3046_12()
                SIRCADdata.RGS = SIRCADdata.CFGsta(STARec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeText352()

            Case Else
                Return False
        End Select

        ' Each of these six RGS fields that is exactly zero becomes 9999; any nonzero value is
        ' left unchanged.
        If SIRCADdata.RGS.CBB = 0! Then SIRCADdata.RGS.CBB = 9999!
        If SIRCADdata.RGS.CDD = 0! Then SIRCADdata.RGS.CDD = 9999!

        If SIRCADdata.RGS.LBB = 0! Then SIRCADdata.RGS.LBB = 9999!
        If SIRCADdata.RGS.LDD = 0! Then SIRCADdata.RGS.LDD = 9999!

        If SIRCADdata.RGS.RBB = 0! Then SIRCADdata.RGS.RBB = 9999!
        If SIRCADdata.RGS.RDD = 0! Then SIRCADdata.RGS.RDD = 9999!

        If Rebar Then

            Dim i, j, FK As Integer
            Dim ConsFlg As Boolean

            FK = ik

            ConsFlg = False

            ' The end coordinates are ordered so that the loops below always run upward. For
            ' example, STX=5 and ENX=2 give Fx1=2 and Fx2=5, so columns 2 through 5 are scanned.
            ' Without this ordering the For loop would run zero times for a reversed girder.
            If SIRCADdata.RGH.STX > SIRCADdata.RGH.ENX Then
                Fx1 = SIRCADdata.RGH.ENX
                Fx2 = SIRCADdata.RGH.STX
            Else
                Fx1 = SIRCADdata.RGH.STX
                Fx2 = SIRCADdata.RGH.ENX
            End If

            If SIRCADdata.RGH.STY > SIRCADdata.RGH.ENY Then
                Fy1 = SIRCADdata.RGH.ENY
                Fy2 = SIRCADdata.RGH.STY
            Else
                Fy1 = SIRCADdata.RGH.STY
                Fy2 = SIRCADdata.RGH.ENY
            End If

            For i = Fx1 To Fx2

                For j = Fy1 To Fy2

                    ' ConsFlg becomes True at the first cell of the girder's bounding rectangle on
                    ' storey FK that passes CheckConvertArea, and both loops then stop.
                    If ScadTool.CheckConvertArea(i, j, FK, SIRCADdata.ConvAllSkeleton, DiffIndex.Girder) Then ConsFlg = True

                    If ConsFlg = True Then Exit For

                Next

                If ConsFlg = True Then Exit For

            Next

            If ConsFlg = False Then Return True

            ' The counter is advanced before the array is checked, and the array grows with ten
            ' spare slots. For example, UBound 5 with the counter reaching 6 redims the array to
            ' 16, which keeps ReDim calls rare.
            SIRCADdata.GirInfoForRebarN += 1

            If UBound(SIRCADdata.GirInfoForRebar) < SIRCADdata.GirInfoForRebarN Then
                ReDim Preserve SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN + 10)
            End If

            SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).STX = SIRCADdata.RGH.STX
            SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).STY = SIRCADdata.RGH.STY
            ' Both ends get the storey index ik as their Z, so each recorded girder is level.
            SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).STZ = ik
            SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).ENX = SIRCADdata.RGH.ENX
            SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).ENY = SIRCADdata.RGH.ENY
            SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).ENZ = ik
            SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).hanchi = 0

            'かぶりの設定
            Dim coverV, coverB, coverT, coverH As Integer
            coverV = 0
            coverB = 0
            coverT = 0
            coverH = 0
            ' The cover set depends on the column kind chosen by the Select Case above and on
            ' whether kk1 is zero. All four values are in millimetres and are converted when
            ' written.
            If RevitData.BuzaiFlag = EncodedStringTable.DecodeRcColumnFlag() Or RevitData.BuzaiFlag = EncodedStringTable.DecodeText351() Then
                If kk1 = 0 Then
                    coverV = PitchZ
                    coverB = DepthA
                    coverT = DepthB
                    coverH = DepthC
                Else
                    coverV = AltCoverA
                    coverB = AltCoverB
                    coverT = AltCoverC
                    coverH = AltCoverD
                End If
            Else
                If kk1 = 0 Then
                    coverV = LeftHookLength
                    coverB = BarSetIndex
                    coverT = LeftSpacing
                    coverH = RightSpacing
                Else
                    coverV = _pendingCount
                    coverB = DepthLimit
                    coverT = LeftStep
                    coverH = RightStep
                End If
            End If

            Dim defText As String
            Dim bFirst As Boolean
            ' Looks up a cover type in rctSet by the decoded name. If no entry has that name, the
            ' first entry is duplicated under the name with distance coverV and added to the set.
            ' If rctSet is empty, neither loop runs and the field keeps its previous value.
            defText = EncodedStringTable.Decode3828_14()
            bFirst = True
            For Each coverType As Autodesk.Revit.DB.Structure.RebarCoverType In RevitData.rctSet
                If coverType.Name = defText Then
                    CoverTypeBase = coverType
                    bFirst = False
                    Exit For
                End If
            Next
            If bFirst Then
                For Each coverType As Autodesk.Revit.DB.Structure.RebarCoverType In RevitData.rctSet
                    CoverTypeBase = CType(coverType.Duplicate(defText), Autodesk.Revit.DB.Structure.RebarCoverType)
                    CoverTypeBase.CoverDistance = ConvertTool.mm2inch(coverV)
                    RevitData.rctSet.Add(CoverTypeBase)
                    Exit For
                Next
            End If

            Dim forBotBeamPreviousLayerRebar_Text As String
            ' The same find-or-duplicate pattern is used here, giving CoverTypeSecond; a duplicate
            ' created here gets distance coverB.
            forBotBeamPreviousLayerRebar_Text = EncodedStringTable.Decode3828_14()
            bFirst = True
            For Each coverType As Autodesk.Revit.DB.Structure.RebarCoverType In RevitData.rctSet
                If coverType.Name = forBotBeamPreviousLayerRebar_Text Then
                    CoverTypeSecond = coverType
                    bFirst = False
                    Exit For
                End If
            Next
            If bFirst Then
                For Each coverType As Autodesk.Revit.DB.Structure.RebarCoverType In RevitData.rctSet
                    CoverTypeSecond = CType(coverType.Duplicate(forBotBeamPreviousLayerRebar_Text), Autodesk.Revit.DB.Structure.RebarCoverType)
                    CoverTypeSecond.CoverDistance = ConvertTool.mm2inch(coverB)
                    RevitData.rctSet.Add(CoverTypeSecond)
                    Exit For
                Next
            End If

            Dim forSideBeamPreviousLayerRebar_Text As String
            ' The same find-or-duplicate pattern is used here, giving CoverTypeThird; a duplicate
            ' created here gets distance coverT.
            forSideBeamPreviousLayerRebar_Text = EncodedStringTable.Decode3828_14()
            bFirst = True
            For Each coverType As Autodesk.Revit.DB.Structure.RebarCoverType In RevitData.rctSet
                If coverType.Name = forSideBeamPreviousLayerRebar_Text Then
                    CoverTypeThird = coverType
                    bFirst = False
                    Exit For
                End If
            Next
            If bFirst Then
                For Each coverType As Autodesk.Revit.DB.Structure.RebarCoverType In RevitData.rctSet
                    CoverTypeThird = CType(coverType.Duplicate(forSideBeamPreviousLayerRebar_Text), Autodesk.Revit.DB.Structure.RebarCoverType)
                    CoverTypeThird.CoverDistance = ConvertTool.mm2inch(coverT)
                    RevitData.rctSet.Add(CoverTypeThird)
                    Exit For
                Next
            End If

            Dim forRebarBarTypeWithExtraSideCoverRebar_Text As String
            ' The same find-or-duplicate pattern is used here, giving CoverTypeBottom; a duplicate
            ' created here gets distance coverH.
            forRebarBarTypeWithExtraSideCoverRebar_Text = EncodedStringTable.Decode3828_14()
            bFirst = True
            For Each coverType As Autodesk.Revit.DB.Structure.RebarCoverType In RevitData.rctSet
                If coverType.Name = forRebarBarTypeWithExtraSideCoverRebar_Text Then
                    CoverTypeBottom = coverType
                    bFirst = False
                    Exit For
                End If
            Next
            If bFirst Then
                For Each coverType As Autodesk.Revit.DB.Structure.RebarCoverType In RevitData.rctSet
                    CoverTypeBottom = CType(coverType.Duplicate(forRebarBarTypeWithExtraSideCoverRebar_Text), Autodesk.Revit.DB.Structure.RebarCoverType)
                    CoverTypeBottom.CoverDistance = ConvertTool.mm2inch(coverH)
                    RevitData.rctSet.Add(CoverTypeBottom)
                    Exit For
                Next
            End If

        End If

        ' The label is refreshed and DoEvents is called so that the progress text repaints during
        ' the long-running Revit calls that follow.
        GuageLbl2.Text = ""     '処理中の表示
        GuageLbl2.Visible = True
        GuageLbl2.Text = EncodedStringTable.Decode29194_44()

        GuageLbl2.Refresh()

        ' A single BBBRC_TypeParam instance is passed first to ApplyFamilySymbol and then to
        ' PlaceBuzaiInstance, whose parameter writes use its OriFamName.
        Dim zeroRotationPolarized As BBBRC_TypeParam
        zeroRotationPolarized = New BBBRC_TypeParam
        Windows.Forms.Application.DoEvents()
        Dim tempStrictMaster As Autodesk.Revit.DB.FamilySymbol = ApplyFamilySymbol(revitDoc, nn, ik, False, Rebar, zeroRotationPolarized, False)
        If tempStrictMaster Is Nothing Then
            Return False
        End If

        If tempStrictMaster IsNot Nothing Then

            GuageLbl2.Visible = False
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()
            GuageLbl2.Text = ""

            GuageLbl2.Visible = True
            GuageLbl2.Text = EncodedStringTable.Decode28828_42()

            GuageLbl2.Refresh()
            Windows.Forms.Application.DoEvents()

            Dim Replacement_Histogram As Boolean
            Replacement_Histogram = False

            ' The girder is placed with no solid, no reversal and not hidden, between the RGH
            ' start and end grid positions, on storey ik.
            Dim cc As FamilyInstance = PlaceBuzaiInstance(revitApp, revitDoc, tempStrictMaster, nn, ik, False, Replacement_Histogram, SIRCADdata.RGH.STX, SIRCADdata.RGH.STY, SIRCADdata.RGH.ENX, SIRCADdata.RGH.ENY, zeroRotationPolarized, False)
            If cc Is Nothing Then
                Return False
            Else
                cc.StructuralUsage = CType(3, Autodesk.Revit.DB.Structure.StructuralInstanceUsage)
                If Rebar Then
                    ' Only in rebar mode is the new element id stored in the record just added,
                    ' because in that mode the counter still points at this girder's entry.
                    SIRCADdata.GirInfoForRebar(SIRCADdata.GirInfoForRebarN).Eid = cc.Id
                End If
            End If

            GuageLbl2.Text = ""
            GuageLbl2.Refresh()
            GuageLbl2.Visible = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Creates or reuses the beam instance for polygon nn on storey ik and sets its parameters. It
    ''' returns Nothing only when a new placement fails. In Difference mode, when ReconcileInstance
    ''' reports success, it returns that instance at once and skips every parameter write below.
    ''' </summary>
    Private Function PlaceBuzaiInstance(uiApp As Autodesk.Revit.UI.UIApplication, doc As Autodesk.Revit.DB.Document, fs As Autodesk.Revit.DB.FamilySymbol, nn As Integer, ik As Integer, solidFlag As Boolean, isReverse As Boolean, stx As Integer, sty As Integer, enx As Integer, eny As Integer, ByRef typeParam As BBBRC_TypeParam, isHidden As Boolean) As FamilyInstance

        Dim px1, py1, px2, py2 As Double
        Dim ptz1, ptz2 As Double

        Dim iLevelST, iLevelEN As Integer
        Dim stLevel, enLevel As Autodesk.Revit.DB.Level
        Dim stPosition, enPosition As Autodesk.Revit.DB.XYZ

        ' Holds four section entries; only indices 1 to 3 are counted and read.
        Dim HNSt() As HariDanmenStructure = New HariDanmenStructure(3) {}

        Dim HaiHzaitaku As String = ""
        Dim HaiWzaitaku As String = ""

        ' BuildSolidGeometry receives the endpoint variables, the storey index and HNSt, and
        ' everything below reads them afterwards.
        BuildSolidGeometry(nn, px1, py1, ptz1, px2, py2, ptz2, ik, HaiHzaitaku, HaiWzaitaku, HNSt, solidFlag)

        Dim dancount As Integer
        dancount = 0
        Dim jj As Integer
        ' Counts how many of the three sections are visible. A count of exactly 1 selects the
        ' single-section parameter path further down.
        For jj = 1 To 3
            If HNSt(jj).Visible = True Then
                dancount = dancount + 1
            End If
        Next

        Dim itx1 As Integer, ik1 As Integer, ikt1 As Integer
        itx1 = SIRCADdata.PolygonArrayNew(nn).HaiRec       '取付き先梁レコード

        Dim toppp As Integer
        Dim bottt As Integer
        ' The girder record is decoded again here only to get ikt1, which is compared with
        ' HeadIndex.
        ScadTool.AGhiRec(itx1, toppp, bottt, ik1, ikt1)

        ' When BottomOffset is 1 and HeadIndex matches this record, a single visible section is
        ' forced, so the single-section path is taken whatever the geometry produced.
        If BottomOffset = 1 AndAlso HeadIndex = ikt1 Then
            dancount = 1
            HNSt(1).Visible = True
        End If

        '階位置
        iLevelST = ik
        iLevelEN = ik

        Dim st_m, en_m As Double
        st_m = 0
        en_m = 0

        ' Converts the absolute end heights into offsets from the storey level. The storey at
        ' index Nspz+2 uses Zpos(1) less Z0level as its base. For example, ptz1=3500,
        ' Zpos(ik)=3000 and Z1level=100 give st_m=600.
        If ik = SIRCADdata.Nspz + 2 Then
            st_m = ptz1 - (SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level) + SIRCADdata.Z1level
            en_m = ptz2 - (SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level) + SIRCADdata.Z1level
        Else
            st_m = ptz1 - (SIRCADdata.BasicGrid.Zpos(iLevelST)) + SIRCADdata.Z1level
            en_m = ptz2 - (SIRCADdata.BasicGrid.Zpos(iLevelEN)) + SIRCADdata.Z1level
        End If
        '階の取得
        stLevel = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(iLevelST))
        enLevel = RevitUtils.GetLevel(uiApp, SIRCADdata.Tnam.Z(iLevelEN))

        stPosition = ConvertTool.mm2inch(New XYZ(px1, py1, ptz1 + SIRCADdata.Z1level))
        enPosition = ConvertTool.mm2inch(New XYZ(px2, py2, ptz2 + SIRCADdata.Z1level))

        ' Revit requires a family symbol to be active before instances of it can be created.
        If Not fs.IsActive Then
            fs.Activate()
        End If
        Dim rt As FamilyInstance = Nothing
        Dim Rect_Section As Boolean = True
        Dim orgComment As New List(Of String)
        ' In Difference mode ReconcileInstance may return an existing instance through rt, and the
        ' comment lines it collects in orgComment are logged after a new placement. Rect_Section
        ' is handed only to ReconcileInstance and starts True, so outside Difference mode every
        ' write gated on it always runs.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
            If ReconcileInstance(doc, If(isHidden, DiffIndex.HiddenBeam, DiffIndex.Girder), stx, sty, enx, eny, ik, nn, enLevel.Elevation, enLevel.Elevation, stPosition, enPosition, rt, orgComment, fs, Rect_Section) Then
                Return rt
            End If
        End If

        If rt Is Nothing Then
            ' Both ends are placed at the end level's elevation. The real end heights are applied
            ' afterwards through the start and end top-level parameters.
            rt = RevitUtilsCommand.PlaceBeam(stPosition.X, stPosition.Y, enLevel.Elevation, enPosition.X, enPosition.Y, enLevel.Elevation, stLevel, enLevel, fs)
            ' Regenerates the document so the new instance's parameters and geometry are current
            ' before they are read or written.
            doc.Regenerate()
            If rt Is Nothing Then
                '配置失敗
                Convertlog.Log.wm(EncodedStringTable.Decode9350_54())

                Return Nothing
            Else
                ' The log line includes the element id only when QuavoniaFlag is 1; otherwise it
                ' shows only the symbol name.
                If SCNPCheck.QuavoniaFlag = 1 Then
                    Convertlog.Log.wm(String.Format(EncodedStringTable.Decode28142_78(), fs.Name, rt.Id))
                Else
                    Convertlog.Log.wm(String.Format(EncodedStringTable.Decode27578_52(), fs.Name))
                End If
                If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference Then
                    For Each line As String In orgComment
                        Convertlog.Log.wm(line)
                    Next
                End If
                If rt IsNot Nothing Then
                    doc.Regenerate()
                    ' An analytical member is created along the same two points as the physical
                    ' beam and associated with it. The parameter on it gets 0 for hidden beams and
                    ' 4 for all others.
                    Dim curve As Curve = Line.CreateBound(stPosition, enPosition)
                    Dim analyticalMember As Autodesk.Revit.DB.Structure.AnalyticalMember = Autodesk.Revit.DB.Structure.AnalyticalMember.Create(doc, curve)
                    If analyticalMember IsNot Nothing Then
                        Dim para As Parameter = analyticalMember.Parameter(CType(-1013453, BuiltInParameter))
                        If para IsNot Nothing Then
                            If isHidden Then
                                para.Set(0)
                            Else
                                para.Set(4)
                            End If
                        End If
                        Dim aPM As Autodesk.Revit.DB.Structure.AnalyticalToPhysicalAssociationManager = Autodesk.Revit.DB.Structure.AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(doc)
                        aPM.AddAssociation(analyticalMember.Id, rt.Id)
                    End If
                End If
            End If
        End If

        ' These two parameters are reset to 0 on every instance that reaches this point, whether
        ' new or reconciled.
        RevitUtils.SetParameter_Number3(fs, rt, EncodedStringTable.Decode27280_30(), 0, False, typeParam.OriFamName)


        RevitUtils.SetParameter_Number3(fs, rt, EncodedStringTable.Decode27038_22(), 0, False, typeParam.OriFamName)
        If ConvertFlags(9) OrElse Rect_Section Then
            RevitUtils.SetParameter_Conc(rt, FindConcreteMaterialIndex(nn))
        End If

        Dim para2 As Parameter = Nothing
        '部材天端レベル（開始）

        If ConvertFlags(4) OrElse Rect_Section Then
            para2 = rt.Parameter(CType(-1001571, BuiltInParameter))
            If para2 IsNot Nothing Then
                ' Writes the offset only when it differs by more than 0.00001 mm from the current
                ' value read back through inch2mm. A failed Set is logged with the parameter name
                ' and the intended value.
                If Math.Abs(ConvertTool.inch2mm(para2.AsDouble) - st_m) > 0.00001 Then
                    If Not para2.Set(ConvertTool.mm2inch(st_m)) Then

                        Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & st_m)
                    End If
                End If
            End If

            '部材天端レベル（終了）
            para2 = rt.Parameter(CType(-1001572, BuiltInParameter))
            If para2 IsNot Nothing Then
                If Math.Abs(ConvertTool.inch2mm(para2.AsDouble) - en_m) > 0.00001 Then
                    If Not para2.Set(ConvertTool.mm2inch(en_m)) Then

                        Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & en_m)
                    End If
                End If
            End If

        End If


        ' For a single visible section, the three cover types are written only when SystemType is
        ' above 2. A failed Set and an exception are logged with the same message.
        If dancount = 1 AndAlso HNSt(1).Visible Then

            If GlobalClass.SystemType > 2 Then

                para2 = rt.Parameter(CType(-1013438, BuiltInParameter))
                If para2 IsNot Nothing Then
                    Try
                        If Not para2.Set(CoverTypeBase.Id) Then
                            Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeBase.Name)

                        End If

                    Catch ex As Exception
                        Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeBase.Name)
                    End Try
                End If

                para2 = rt.Parameter(CType(-1013439, BuiltInParameter))
                If para2 IsNot Nothing Then
                    Try
                        If Not para2.Set(CoverTypeSecond.Id) Then
                            Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeSecond.Name)
                        End If

                    Catch ex As Exception
                        Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeSecond.Name)
                    End Try
                End If

                para2 = rt.Parameter(CType(-1013437, BuiltInParameter))
                If para2 IsNot Nothing Then
                    Try
                        If Not para2.Set(CoverTypeThird.Id) Then
                            Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeThird.Name)
                        End If

                    Catch ex As Exception
                        Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeThird.Name)
                    End Try
                End If
            End If
        Else

            ' For multi-section beams, HNSt(3) and HNSt(2) supply a length and an offset each. The
            ' sign of each offset depends on the direction of the girder.
            If ConvertFlags(2) OrElse Rect_Section Then

                RevitUtils.SetParameter_Number3(fs, rt, EncodedStringTable.DecodeText297(), HNSt(3).Length, False, typeParam.OriFamName)
                RevitUtils.SetParameter_Number3(fs, rt, EncodedStringTable.DecodeText298(), HNSt(2).Length, False, typeParam.OriFamName)

                ' The condition is true when STX equals ENX, or when STY is less than ENY; both
                ' X-ordered cases also require STY < ENY. It reads the shared RGH, not the stx/sty
                ' arguments. For example, STX=1, ENX=4 and STY=ENY=2 is false, so the first
                ' parameter gets -HNSt(3).Yori and the second gets +HNSt(2).Yori.
                If (SIRCADdata.RGH.STX = SIRCADdata.RGH.ENX) OrElse ((SIRCADdata.RGH.STX < SIRCADdata.RGH.ENX) AndAlso (SIRCADdata.RGH.STY < SIRCADdata.RGH.ENY)) OrElse ((SIRCADdata.RGH.STX > SIRCADdata.RGH.ENX) AndAlso (SIRCADdata.RGH.STY < SIRCADdata.RGH.ENY)) Then

                    RevitUtils.SetParameter_Number3(fs, rt, EncodedStringTable.Decode24262_4(), HNSt(3).Yori, False, typeParam.OriFamName)
                    RevitUtils.SetParameter_Number3(fs, rt, EncodedStringTable.Decode21846_4(), -HNSt(2).Yori, False, typeParam.OriFamName)
                Else
                    RevitUtils.SetParameter_Number3(fs, rt, EncodedStringTable.Decode24262_4(), -HNSt(3).Yori, False, typeParam.OriFamName)
                    RevitUtils.SetParameter_Number3(fs, rt, EncodedStringTable.Decode21846_4(), HNSt(2).Yori, False, typeParam.OriFamName)
                End If
            End If

            ' On this path the SystemType check is made separately for each cover parameter, and
            ' any failure is logged rather than stopping placement.
            para2 = rt.Parameter(CType(-1013438, BuiltInParameter))
            If para2 IsNot Nothing AndAlso GlobalClass.SystemType > 2 Then
                Try
                    If Not para2.Set(CoverTypeBase.Id) Then
                        Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeBase.Name)
                    End If

                Catch ex As Exception
                    Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeBase.Name)
                End Try
            End If

            para2 = rt.Parameter(CType(-1013439, BuiltInParameter))
            If para2 IsNot Nothing AndAlso GlobalClass.SystemType > 2 Then
                Try

                    If Not para2.Set(CoverTypeSecond.Id) Then
                        Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeSecond.Name)
                    End If

                Catch ex As Exception

                    Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeSecond.Name)
                End Try
            End If

            para2 = rt.Parameter(CType(-1013437, BuiltInParameter))
            If para2 IsNot Nothing AndAlso GlobalClass.SystemType > 2 Then
                Try
                    If Not para2.Set(CoverTypeThird.Id) Then
                        Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeThird.Name)
                    End If
                Catch ex As Exception

                    Convertlog.Log.wm(EncodedStringTable.DecodeParamPrefix() & para2.Definition.Name & EncodedStringTable.DecodeParamSeparator() & CoverTypeThird.Name)
                End Try
            End If
        End If

        ' A reversed beam uses a different format string and passes the grid indices in the order
        ' stx, enx, sty, eny; otherwise the order is stx, sty, enx, eny. The storey index comes
        ' last in both.
        Dim DirCos As String
        If isReverse Then
            DirCos = String.Format(EncodedStringTable.Decode26302_44(), stx, enx, sty, eny, ik)
        Else
            DirCos = String.Format(EncodedStringTable.Decode26602_44(), stx, sty, enx, eny, ik)
        End If
        RevitUtils.SetParameter_String3(fs, rt, EncodedStringTable.Decode30186_14(), DirCos, typeParam.OriFamName)
        ' Hidden beams get 40 in all four caption parameters. Other beams get kabU, kabD, kabR and
        ' kabL from the polygon entry.
        If isHidden Then
            RevitUtils.SetParameter_Number3(fs, rt, CaptionPrimary, 40, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(fs, rt, CaptionSecondary, 40, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(fs, rt, CaptionTertiary, 40, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(fs, rt, CaptionQuaternary, 40, False, typeParam.OriFamName)
        Else
            RevitUtils.SetParameter_Number3(fs, rt, CaptionPrimary, SIRCADdata.PolygonArrayNew(nn).kabU, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(fs, rt, CaptionSecondary, SIRCADdata.PolygonArrayNew(nn).kabD, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(fs, rt, CaptionTertiary, SIRCADdata.PolygonArrayNew(nn).kabR, False, typeParam.OriFamName)
            RevitUtils.SetParameter_Number3(fs, rt, CaptionQuaternary, SIRCADdata.PolygonArrayNew(nn).kabL, False, typeParam.OriFamName)
        End If

        ' Grid-line labels are written only for non-reversed beams.
        If isReverse = False Then

            Dim MotoPhaseBeamSHI As Integer
            MotoPhaseBeamSHI = CInt(SIRCADdata.PolygonArrayNew(nn).SolidN(1).PointFlag)

            Dim stx_xeisyo, sty_xeisyo, enx_xeisyo, eny_xeisyo As String
            Dim MotoPhaseBeamShi_Key1 As Integer

            ' Integer division keeps the thousands part of the first solid's PointFlag. For
            ' example, 2150 gives 2, which falls in the blank-label case.
            MotoPhaseBeamShi_Key1 = MotoPhaseBeamSHI \ 1000


            If MotoPhaseBeamShi_Key1 = 1 OrElse MotoPhaseBeamShi_Key1 = 2 Then
                stx_xeisyo = ""
                sty_xeisyo = ""
                enx_xeisyo = ""
                eny_xeisyo = ""
            Else
                ' A grid index of 0, or one at or beyond the name list's Count, gives an empty
                ' label instead of an out-of-range read. For example, stx=3 with five X names
                ' yields Tnam.X(3).
                stx_xeisyo = If(stx = 0 OrElse stx >= SIRCADdata.Tnam.X.Count, "", SIRCADdata.Tnam.X(stx))
                enx_xeisyo = If(enx = 0 OrElse enx >= SIRCADdata.Tnam.X.Count, "", SIRCADdata.Tnam.X(enx))
                sty_xeisyo = If(sty = 0 OrElse sty >= SIRCADdata.Tnam.Y.Count, "", SIRCADdata.Tnam.Y(sty))
                eny_xeisyo = If(eny = 0 OrElse eny >= SIRCADdata.Tnam.Y.Count, "", SIRCADdata.Tnam.Y(eny))
            End If

            RevitUtils.SetParameter_String3(fs, rt, EncodedStringTable.Decode26070_12(), stx_xeisyo, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(fs, rt, EncodedStringTable.Decode2380_12(), sty_xeisyo, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(fs, rt, EncodedStringTable.Decode25850_12(), enx_xeisyo, typeParam.OriFamName)
            RevitUtils.SetParameter_String3(fs, rt, EncodedStringTable.Decode25776_12(), eny_xeisyo, typeParam.OriFamName)

        End If

        ' Rebar parameters are applied only in Normal mode; Difference mode leaves them as they
        ' are.
        If DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal Then
            SetRebarParameters(fs, rt, typeParam, isHidden, True)
        End If
        Return rt
    End Function

End Class
