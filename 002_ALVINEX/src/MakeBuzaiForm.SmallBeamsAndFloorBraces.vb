' Converts layout records held in PolygonArrayNew into Revit structural family instances.
' PlaceBuzaiInstance handles the beam-type records. It resolves a grid range from one of three
' layout tables, checks that range against the conversion area, loads section data, gets a family
' type from ApplyStructureParams and places the instance through PlaceMemberInstance.
' PlaceBuzaiSymbol handles the brace records the same way, using FindOrCreateSymbol and then
' PlaceBeamInstance, which creates, reuses or replaces the brace and writes its offsets, material
' and type parameters. The methods share module-level records (KOBAH, YUKAH, KABEH, HBRA, BRAC,
' SGS), so each lookup must run before the step that reads its record.
Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Math
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports ClientDll
Imports SIRCAD_Class
Imports ALVINEX.DoSIRCAD
Imports ALVINEX.MoveElements
Imports ALVINEX.ScadGlobal
Imports ALVINEX.MakeBuzaiForm
Imports ALVINEX.ComLib
Imports ALVINEX.CDPath
Imports App.Resources
Imports ALVINEX.MakeBuzaiForm.VVV_TypeParam
Imports ALVINEX.MakeBuzaiForm.BBBS_TypeParam
Imports ALVINEX.Convertlog
Imports ALVINEX.ScadTool


Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form


#Region "変換処理　各部材毎に分割"


    ''' <summary>
    ''' 梁部材作成
    ''' </summary>
    ''' <param name="k"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PlaceBuzaiInstance(ByRef k As Integer) As Boolean

        ' The active document is taken from the stored command data, so a Revit command must be
        ' running with a document open when this is called.
        Dim uiapp As UIApplication = RevitData.RevitCommandData.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        Dim document As Document = uidoc.Document

        Dim HaiFile As String
        Dim HaiRec As Integer
        Dim StaFile As String
        Dim StaRec As Integer
        Dim Fuzoku As String

        Dim Sx As Double
        Dim Sy As Double
        Dim Ex As Double
        Dim Ey As Double
        Dim det3d_rec As Long

        ' Every input comes from the PolygonArrayNew entry at index k: the layout file and record,
        ' the section file and record, the attached code, the plan end points and the Det3DRec
        ' code.
        HaiFile = PolygonArrayNew(k).HaiFile
        HaiRec = PolygonArrayNew(k).HaiRec
        StaFile = PolygonArrayNew(k).StaFile
        StaRec = PolygonArrayNew(k).StaRec
        Fuzoku = PolygonArrayNew(k).FgoName
        Sx = PolygonArrayNew(k).SinSx
        Sy = PolygonArrayNew(k).SinSy
        Ex = PolygonArrayNew(k).SinEx
        Ey = PolygonArrayNew(k).SinEy
        det3d_rec = PolygonArrayNew(k).Det3DRec


        ' Records whose attached code matches either of these two table values place nothing, yet
        ' report success so the caller carries on.
        Select Case Fuzoku
            Case EncodedStringTable.Decode11902_8(), EncodedStringTable.Decode11838_8()
                PlaceBuzaiInstance = True
                Exit Function
            Case Else
        End Select


        ' These locals stay at zero unless a HaiFile case fills them. With no matching case, only
        ' grid cell (0,0) on level index 0 is tested below.
        Dim iSecNo As Integer = 0
        Dim id As Integer = 0
        Dim GhiIndex As Integer = 0
        Dim AIndex As Integer = 0
        Dim Xpoint As Integer = 0

        Dim lock_type As Boolean = False
        Dim BBB_isTriming As Boolean = False

        Dim lsx As Integer = 0
        Dim lsy As Integer = 0
        Dim lex As Integer = 0
        Dim ley As Integer = 0

        Dim ConvertA As Byte = 0

        Dim llCheck As Boolean = False    'レベルチェック

        ' The value MyboxLib.NoSpc returns for HaiFile picks which layout table supplies the level
        ' index and the grid range. ConvertA records the branch taken (1, 2 or 3, else 0).
        Select Case MyboxLib.NoSpc(HaiFile)

            Case EncodedStringTable.DecodeKobaFile()

                ' KOBAnum holds record counts per level, and HaiRec is a running number across all
                ' levels. For example, with KOBAnum = {3,0,2} and HaiRec = 4, level 0 covers
                ' records 1–3 and level 1 is empty. Level 2 covers records 4–5, so GhiIndex = 2
                ' and AIndex = 1. If no level contains HaiRec, both stay 0.
                Dim num_temp As Integer = 0
                Dim num_total As Integer = 0
                For Idx As Integer = 0 To UBound(KOBAnum)
                    Dim num0 As Integer
                    If KOBAnum(Idx) > 0 Then
                        num0 = num_total + 1
                    Else
                        num0 = num_total
                    End If
                    num_total += KOBAnum(Idx)

                    If num0 <= HaiRec AndAlso HaiRec <= num_total Then
                        num_temp = Idx
                        AIndex = HaiRec - num0 + 1
                        Exit For
                    End If
                Next
                GhiIndex = num_temp

                Dim mx1 As Double
                Dim my1 As Double

                mx1 = Ex - Sx
                my1 = Ey - Sy

                ' Xpoint is 0 when the member runs mostly along X (|dx| >= |dy|) and 1 otherwise.
                ' A tie, such as dx = dy = 5, counts as the X direction.
                If Abs(mx1) >= Abs(my1) Then
                    Xpoint = 0
                Else
                    Xpoint = 1
                End If

                lock_type = True

                KOBAH = KOBAhai(GhiIndex, AIndex)
                lsx = KOBAH.STX
                lex = KOBAH.ENX
                lsy = KOBAH.STY
                ley = KOBAH.ENY
                ' Swapping the ends makes lsx <= lex and lsy <= ley, so the range scan below
                ' visits every cell. For example, STX = 5 and ENX = 2 give lsx = 2 and lex = 5.
                If lsx > lex Then
                    lsx = KOBAH.ENX
                    lex = KOBAH.STX
                End If
                If lsy > ley Then
                    lsy = KOBAH.ENY
                    ley = KOBAH.STY
                End If
                ConvertA = 1

            Case EncodedStringTable.DecodeText308()

                ' llCheck is True for any Det3DRec at or below 10000, including zero and negative
                ' values. It is passed on to ApplyStructureParams.
                If det3d_rec > 10000 Then
                Else
                    llCheck = True
                End If

                AIndNode(HaiRec, iSecNo, id, GhiIndex)

                Dim mx1 As Double
                Dim my1 As Double

                mx1 = Ex - Sx
                my1 = Ey - Sy

                If Abs(mx1) >= Abs(my1) Then
                    Xpoint = 0
                Else
                    Xpoint = 1
                End If

                ' AIndNode fills iSecNo, id and GhiIndex from HaiRec before this lookup, and the
                ' copy in YUKAH is what the pin search below updates.
                YUKAH = YUKAhai(iSecNo, id, GhiIndex)
                lsx = YUKAH.STX
                lex = YUKAH.ENX
                lsy = YUKAH.STY
                ley = YUKAH.ENY

                If lsx > lex Then
                    lsx = YUKAH.ENX
                    lex = YUKAH.STX
                End If
                If lsy > ley Then
                    lsy = YUKAH.ENY
                    ley = YUKAH.STY
                End If
                ConvertA = 2

                Try
                    ' The pins default to '0' and are only overwritten when a matching segment is
                    ' found. If Det3DRec is 0 or less, the search is skipped and the defaults
                    ' stay.
                    YUKAH.SIGL = "0"c
                    YUKAH.SIGR = "0"c

                    Dim sjj As Byte
                    Dim sjs As Byte

                    ' The two encodings put the digits in opposite roles. For example, 10305 gives
                    ' 305, then sjs = 3 − 1 = 2 and sjj = 5. A value of 305 gives sjj = 3 and sjs
                    ' = 5 − 1 = 4.
                    If det3d_rec > 10000 Then
                        sjs = CByte((((det3d_rec - CDbl(10000)) \ CDbl(100)) - 1))
                        sjj = CByte(((det3d_rec - CDbl(10000)) Mod CDbl(100)))
                    ElseIf det3d_rec > 0 Then
                        sjj = CByte((det3d_rec \ CDbl(100)))
                        sjs = CByte(((det3d_rec Mod CDbl(100)) - 1))
                    End If

                    ' The search looks for the section whose FUGO equals the layout's FUGO, then
                    ' for the first segment whose TORI code matches the encoding in use and whose
                    ' STJ/TORIS pair equals sjs/sjj. That segment's LPIN and RPIN become the pins.
                    If det3d_rec > 0 Then
                        For Each yukaitem As ScadSTAStructure.MemberRecord In YUKAsta
                            If yukaitem.FUGO = YUKAH.FUGO Then

                                For Each kobara As ScadSTAStructure.SegmentRecord In yukaitem.KOBH
                                    If det3d_rec > 10000 Then
                                        If kobara.TORI = EncodedStringTable.DecodeToriCode1() AndAlso kobara.STJ = sjs AndAlso kobara.TORIS = sjj Then
                                            YUKAH.SIGL = CChar(kobara.LPIN)
                                            YUKAH.SIGR = CChar(kobara.RPIN)
                                            Exit For
                                        End If
                                    Else
                                        If kobara.TORI = EncodedStringTable.DecodeToriCode2() AndAlso kobara.STJ = sjs AndAlso kobara.TORIS = sjj Then
                                            YUKAH.SIGL = CChar(kobara.LPIN)
                                            YUKAH.SIGR = CChar(kobara.RPIN)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If

                Catch exc As Exception
                End Try


            ' Whatever AGhiRec leaves in Xpoint, it is recomputed from the plan end points before
            ' the KABEhai lookup, so the lookup always uses the geometric direction.
            Case EncodedStringTable.Decode8094_16()
                AGhiRec(HaiRec, iSecNo, id, GhiIndex, Xpoint)

                Dim mx1 As Double
                Dim my1 As Double

                mx1 = Ex - Sx
                my1 = Ey - Sy

                If Abs(mx1) >= Abs(my1) Then
                    Xpoint = 0
                Else
                    Xpoint = 1
                End If

                KABEH = KABEhai(iSecNo, id, GhiIndex, Xpoint)
                lsx = KABEH.Xi
                lsy = KABEH.Yi
                lex = KABEH.Xj
                ley = KABEH.Yj
                If lsx > lex Then
                    lsx = KABEH.Xj
                    lex = KABEH.Xi
                End If
                If lsy > ley Then
                    lsy = KABEH.Yj
                    ley = KABEH.Yi
                End If
                ConvertA = 3
        End Select

        'Nodeの存在する階かどうかの検査
        Dim di As DiffIndex
        ' DiffIndex value 1 is used when no HaiFile case matched, and 2 for any of the three
        ' layout tables.
        di = IIf(ConvertA = 0, 1, 2)
        Dim lxx0 As Integer
        Dim lyy0 As Integer

        ' The scan walks every integer grid cell in the range and stops at the first cell that
        ' CheckConvertArea accepts for this level. For example, a range of x 2..5 and y 1..1 tests
        ' at most four cells.
        lxx0 = lsx
        While lxx0 <= lex

            lyy0 = lsy
            While lyy0 <= ley
                Dim diff_ok As Boolean
                diff_ok = CheckConvertArea(lxx0, lyy0, GhiIndex, ConvAllSkeleton, di)
                If diff_ok Then BBB_isTriming = True
                If BBB_isTriming Then Exit While
                lyy0 += 1
            End While
            If BBB_isTriming Then Exit While
            lxx0 += 1
        End While

        ' A member with no cell inside the conversion area is skipped but still reported as
        ' success. Only later failures return False.
        If BBB_isTriming = False Then
            Return True
        End If


        ' The section record is loaded into SGS from the SBB or SCB table, and BuzaiFlag is set to
        ' match. Any other section file aborts with False before anything is placed.
        Select Case MyboxLib.NoSpc(StaFile)

            Case EncodedStringTable.DecodeSbbFile()

                SGS = SBBsta(StaRec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeSbbFlag()

            Case EncodedStringTable.DecodeScbFile()
                SGS = SCBsta(StaRec)
                RevitData.BuzaiFlag = EncodedStringTable.DecodeText353()

            Case Else

                Return False

        End Select

        ' DELNG is reset to 0 here, before the type and placement steps run.
        SGH.DELNG = 0

        ' The status label is cleared, shown and repainted around each of the two slow steps, type
        ' preparation and placement.
        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = EncodedStringTable.Decode400_44()
        GuageLbl2.Refresh()

        Dim FamParam As New BBBS_TypeParam


        Application.DoEvents()
        ' ApplyStructureParams returns the family type and fills FamParam, which
        ' PlaceMemberInstance then reads, so these two calls must stay in this order.
        Dim beamtype As FamilySymbol = ApplyStructureParams(document, k, GhiIndex, llCheck, FamParam, True, ConvertA)    'bebeam

        If beamtype Is Nothing Then
            Return False
        End If

        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()


        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = EncodedStringTable.Decode38_42()
        GuageLbl2.Refresh()


        Application.DoEvents()  'Windowsに制御をもどし画面の再表示を行う（コントロールの）
        Dim pNewElement As FamilyInstance
        pNewElement = PlaceMemberInstance(uiapp, document, beamtype, k, GhiIndex, ConvertA, lsx, lsy, lex, ley, FamParam, True)


        If pNewElement Is Nothing Then
            Return False    'bebeam

        End If

        ' Every instance placed by this path gets its structural usage set to Purlin.
        pNewElement.StructuralUsage = StructuralInstanceUsage.Purlin

        Return True

    End Function


    ''' <summary>
    ''' Ｖ筋部材処理用
    ''' </summary>
    ''' <param name="k"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PlaceBuzaiSymbol(ByRef k As Integer) As Boolean


        ' This path runs the same sequence as PlaceBuzaiInstance: resolve the range, check the
        ' area, get the type, then place. It uses the brace section table and VVV_TypeParam.
        Dim uiapp As UIApplication = RevitData.RevitCommandData.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        Dim document As Document = uidoc.Document

        Dim HaiFile As String = PolygonArrayNew(k).HaiFile
        Dim HaiRec As Integer = PolygonArrayNew(k).HaiRec
        Dim StaRec As Integer = PolygonArrayNew(k).StaRec

        Dim iSecNo As Integer = 0
        Dim ID As Integer = 0
        Dim AIndex As Integer = 0
        Dim Xpoint As Integer = 0


        Dim YukaFukaban As Boolean = False

        ' For HBRA records, the HBRA extents are copied into YUKAH so the shared scan below can
        ' read one record either way. YukaFukaban marks this source for PlaceBeamInstance.
        If HaiFile = EncodedStringTable.DecodeHbraFile() Then
            AIndNodeTN(HaiFile, HaiRec, AIndex, Xpoint)
            HBRA = HBRAhai(AIndex, Xpoint)
            YUKAH.STX = HBRA.STX
            YUKAH.STY = HBRA.STY
            YUKAH.ENX = HBRA.ENX
            YUKAH.ENY = HBRA.ENY
            YukaFukaban = True
        Else
            AIndNode(HaiRec, iSecNo, ID, AIndex)

            YUKAH = YUKAhai(iSecNo, ID, AIndex)
        End If


        ' BRAC is loaded from the brace section table by StaRec. No check is made on the file name
        ' here.
        BRAC = BRACsta(StaRec)

        Dim lsx As Integer = 0
        Dim lsy As Integer = 0

        ' The level index used in the area check is AIndex, the third index returned by the layout
        ' lookup.
        Dim Ztemp As Integer = AIndex


        Dim IsTrimed As Boolean = False

        Dim Sx As Double = 0
        Dim Sy As Double = 0
        Dim Ex As Double = 0
        Dim Ey As Double = 0
        Dim Za As Double = 0
        Dim Zb As Double = 0
        ComputeSolidCentroid(k, Sx, Sy, Ex, Ey, Za, Zb)

        ' The angle test on the solid's end points decides which candidate set the area check
        ' uses, the brace set or the BBS set.
        Dim di As DiffIndex = If(IsAngleWithinLimit(Sx, Sy, Ex, Ey, Za, Zb), DiffIndex.Brace, DiffIndex.BBS)

        ' Min and Max order the ends on each axis here instead of swapping them. The scan stops at
        ' the first accepted cell, as in PlaceBuzaiInstance.
        Dim lxx0 As Integer = Min(YUKAH.STX, YUKAH.ENX)
        While lxx0 <= Max(YUKAH.STX, YUKAH.ENX)
            Dim lyy0 As Integer = Min(YUKAH.STY, YUKAH.ENY)
            While lyy0 <= Max(YUKAH.STY, YUKAH.ENY)
                Dim diff_ok As Boolean
                diff_ok = CheckConvertArea(lxx0, lyy0, Ztemp, ConvAllSkeleton, di)
                If diff_ok Then IsTrimed = True
                If IsTrimed Then Exit While
                lyy0 += 1
            End While
            If IsTrimed Then Exit While
            lxx0 += 1
        End While

        ' A brace outside the conversion area is skipped and still counts as success.
        If IsTrimed = False Then
            Return True
        End If

        RevitData.BuzaiFlag = EncodedStringTable.DecodeText358()

        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = String.Format(EncodedStringTable.Decode30124_44(), EncodedStringTable.DecodeText142())
        GuageLbl2.Refresh()

        Dim FamParam As New VVV_TypeParam

        '@@@@@@@@@ タイプ ファミリーロード　@@@@@@@@@@@@@@
        Application.DoEvents()
        ' FindOrCreateSymbol returns the type and fills FamParam, which PlaceBeamInstance later
        ' passes to ApplySymbolParameters.
        Dim btsym As FamilySymbol = FindOrCreateSymbol(document, k, AIndex, FamParam)
        If btsym Is Nothing Then
            Return False  'beuke
        End If    'beuke

        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()

        GuageLbl2.Text = ""
        GuageLbl2.Visible = True
        GuageLbl2.Text = String.Format(EncodedStringTable.Decode29706_42(), EncodedStringTable.DecodeText142())
        GuageLbl2.Refresh()


        Application.DoEvents()  'Windowsに制御をもどし画面の再表示を行う（コントロールの）
        ' YukaFukaban is passed on so that brace records taken from HBRA can be routed to the
        ' vertical-brace placement.
        Dim pNewElement As FamilyInstance = PlaceBeamInstance(uiapp, document, btsym, k, AIndex, FamParam, YukaFukaban)
        If pNewElement Is Nothing Then
            Return False
        End If


        GuageLbl2.Visible = False
        GuageLbl2.Text = ""
        GuageLbl2.Refresh()

        Return True

    End Function

#End Region



#Region "  A)既存関数（梁モデリングのみ)  "


    ''' <summary>
    ''' 立体モデリングに戻す
    ''' </summary>
    ''' <param name="uiapp"></param>
    ''' <param name="document"></param>
    ''' <param name="beamtype"></param>
    ''' <param name="k"></param>
    ''' <param name="GhiIndex"></param>
    ''' <param name="FamParam"></param>
    ''' <param name="YukaFukaban"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PlaceBeamInstance(ByVal uiapp As UIApplication, ByVal document As Document,
                             ByVal beamtype As FamilySymbol, ByVal k As Integer, ByVal GhiIndex As Integer,
                             ByVal FamParam As VVV_TypeParam, ByVal YukaFukaban As Boolean) As FamilyInstance

        Dim X22 As Double = 0      'SUBの X1
        Dim X33 As Double = 0      'SUBの X2
        Dim Y22 As Double = 0
        Dim Y33 As Double = 0
        Dim Z22 As Double = 0
        Dim Z33 As Double = 0

        ' ComputeSolidCentroid fills both end points in millimetres from record k. The same
        ' positional arguments feed IsAngleWithinLimit below.
        ComputeSolidCentroid(k, X22, Y22, Z22, X33, Y33, Z33)

        ' Only HBRA-sourced records whose end points pass the angle test go to
        ' PlaceVerticalBraces. All others continue down this path.
        If YukaFukaban Then
            If IsAngleWithinLimit(X22, Y22, Z22, X33, Y33, Z33) Then
                Return PlaceVerticalBraces(uiapp, document, beamtype, k, GhiIndex, FamParam, False)
            End If
        End If

        Dim mmm As Integer = GhiIndex
        Dim mmm1 As Integer = GhiIndex + 1

        Dim zz22 As Double = 0
        Dim zz33 As Double = 0

        ' Each end's offset is its Z measured from the grid height of level mmm, shifted by
        ' Z1level. For example, Z = 3500, Zpos = 3000 and Z1level = 0 give an offset of 500 mm.
        zz22 = Z22 - BasicGrid.Zpos(mmm) + Z1level
        zz33 = Z33 - BasicGrid.Zpos(mmm) + Z1level


        Dim ReferenceLevel1 As Level = RevitUtils.GetLevel(uiapp, Tnam.Z(mmm))
        Dim ReferenceLevel2 As Level = RevitUtils.GetLevel(uiapp, Tnam.Z(mmm))


        ' The plan points use the level elevation for Z. The true height is applied later through
        ' the analytical line and the offset parameters.
        Dim LvelOffset1 As XYZ = New XYZ(mm2inch(X22), mm2inch(Y22), ReferenceLevel1.Elevation)
        Dim LvelOffset2 As XYZ = New XYZ(mm2inch(X33), mm2inch(Y33), ReferenceLevel2.Elevation)

        ' The type is activated before use because an inactive family type cannot be placed.
        If beamtype.IsActive = False Then
            beamtype.Activate()
        End If

        Dim pNewElement As FamilyInstance = Nothing

        ' allchange stays True unless an existing brace is reused. When it is False, the offsets
        ' and the material are only rewritten if their ConvertFlags are set.
        Dim allchange As Boolean = True

        Select Case DoSIRCAD.ConvertMode

            Case ConvertModeEnum.Difference

                ' Both end points of the candidate include Z1level, so they can be compared with
                ' previously converted braces in the same frame.
                Dim ps = New ArPointFilter
                ps.StartPoint2 = mm2inch(New XYZ(X22, Y22, Z22 + Z1level))
                ps.EndPoint2 = mm2inch(New XYZ(X33, Y33, Z33 + Z1level))

                Dim braceIndex = DiffIndex.Brace
                ps.Reference = BraceCandidates(braceIndex).Find(AddressOf ps.MatchesEndpoints)

                ' The type name used for the filter check is the found brace's type in upper case,
                ' or the new type's name if no brace matched.
                Dim bbsFinded As FamilyInstance = If(ps.Reference Is Nothing, Nothing, TryCast(ps.Reference.Instance, FamilyInstance))
                Dim LastTypeName As String = If(bbsFinded IsNot Nothing, bbsFinded.Symbol.Name.ToUpper(), beamtype.Name)

                ' A type on the filter list for this level is left as it is. The found brace is
                ' returned, or Nothing if there was none.
                If IsInFilterList(braceIndex, LastTypeName.ToUpper(), mmm) Then
                    Return bbsFinded
                End If
                ' The matched brace is removed from the candidate list so a later record cannot
                ' claim it again.
                If Not ps.Reference Is Nothing Then
                    BraceCandidates(braceIndex).RemoveAll(AddressOf ps.MatchesInstance)
                    If Not IsInSelectedOrigin(mmm, braceIndex) Then
                        Return Nothing
                    End If
                    ' The brace is reused only if both ends lie within MatchTolerance of the new
                    ' points. Otherwise it is deleted and a new one is created below.
                    Dim isSourceBBSOK = (ps.Reference.Point1.DistanceTo(ps.StartPoint2) <= MatchTolerance) AndAlso (ps.Reference.Point2.DistanceTo(ps.EndPoint2) <= MatchTolerance)
                    If isSourceBBSOK Then

                        If bbsFinded.Symbol.Id <> beamtype.Id Then
                            bbsFinded.ChangeTypeId(beamtype.Id)
                        End If
                        pNewElement = bbsFinded
                        allchange = False
                    Else
                        document.Delete(bbsFinded.Id)
                    End If
                Else
                    If Not IsInSelectedOrigin(mmm, braceIndex) Then
                        Return Nothing
                    End If
                    ' With no existing brace, a new one is created only when this level is in the
                    ' selected origin and ConvertFlags(7) is set.
                    If Not ConvertFlags(7) Then Return Nothing
                End If

        End Select

        '配置ポイントを抽出 位置合わせを行う
        If pNewElement Is Nothing Then
            ' A new beam is created between the two level elevations. The regeneration lets the
            ' physical end heights be read back for the analytical line.
            pNewElement = RevitUtilsCommand.PlaceBeam(mm2inch(X22), mm2inch(Y22), ReferenceLevel1.Elevation, mm2inch(X33), mm2inch(Y33), ReferenceLevel2.Elevation,
                                                     ReferenceLevel1, ReferenceLevel2, beamtype)
            document.Regenerate()

            If pNewElement Is Nothing Then
                Convertlog.Log.WriteMessage(String.Format(EncodedStringTable.Decode29444_54(), EncodedStringTable.DecodeText142()))
                Return Nothing
            Else
                Convertlog.Log.WriteMessage(String.Format(EncodedStringTable.Decode25610_46(), EncodedStringTable.DecodeText142()) & beamtype.Name)
                If Not pNewElement Is Nothing Then
                    document.Regenerate()

                    ' The analytical line runs from each physical end height plus its offset
                    ' (zz22, zz33), so it matches the final position. Its result-schema parameter
                    ' is set to 3, and it is then linked to the physical brace.
                    Dim z1b = GetFamilyInstanceZCoordinate2(pNewElement, 0)
                    Dim z2b = GetFamilyInstanceZCoordinate2(pNewElement, 1)

                    Dim p1 = New XYZ(LvelOffset1.X, LvelOffset1.Y, z1b + mm2inch(zz22))
                    Dim p2 = New XYZ(LvelOffset2.X, LvelOffset2.Y, z2b + mm2inch(zz33))

                    Dim analymemb = AnalyticalMember.Create(document, Line.CreateBound(p1, p2))
                    If Not analymemb Is Nothing Then
                        Dim p = analymemb.Parameter(BuiltInParameter.STRUCTURAL_ANALYSIS_RESULT_SCHEMA)
                        If p IsNot Nothing Then
                            p.Set(3)
                        End If
                    End If

                    Dim asso = AnalyticalToPhysicalAssociationManager.GetAnalyticalToPhysicalAssociationManager(document)
                    asso.AddAssociation(analymemb.Id, pNewElement.Id)

                End If

            End If

        End If


        '２－３）解析線グループ構造合成文字の設定

        Dim paramGroup As Parameter = pNewElement.Parameter(BuiltInParameter.STRUCTURAL_ANALYTICS_GROUP)
        ' The analytical group parameter is set to 8 whenever it is writable, both on reused and
        ' on new braces.
        If Not paramGroup Is Nothing AndAlso (Not paramGroup.IsReadOnly) Then
            paramGroup.Set(8)
            document.Regenerate()

        End If


        If ConvertFlags(4) OrElse allchange Then

            Dim paramOffset1 = pNewElement.Parameter(BuiltInParameter.Z_OFFSET_VALUE)

            If paramOffset1 IsNot Nothing AndAlso (Not paramOffset1.IsReadOnly) Then

                ' An offset is only written when it differs from the target by more than 0.00001
                ' mm. A failed write is logged with the parameter name and the value.
                If Abs(inch2mm(paramOffset1.AsDouble) - zz22) > 0.00001 Then

                    If paramOffset1.Set(CDbl(mm2inch(zz22))) = False Then
                        Convertlog.Log.WriteMessage(EncodedStringTable.DecodeParamErrorPrefix() & paramOffset1.Definition.Name & EncodedStringTable.DecodeParamErrorSeparator() & CStr(zz22))
                    End If
                End If
            End If


            Dim paramOffset2 = pNewElement.Parameter(BuiltInParameter.Z_OFFSET_VALUE_AT_END)
            If paramOffset2 IsNot Nothing AndAlso Not paramOffset2.IsReadOnly Then

                If Abs(inch2mm(paramOffset2.AsDouble) - zz33) > 0.00001 Then

                    If paramOffset2.Set(CDbl(mm2inch(zz33))) = False Then
                        Convertlog.Log.WriteMessage(EncodedStringTable.DecodeParamErrorPrefix() & paramOffset2.Definition.Name & EncodedStringTable.DecodeParamErrorSeparator() & CStr(zz33))
                    End If
                End If
            End If


        End If

        Select Case DoSIRCAD.ConvertMode

            ' Material is applied in Normal and Difference modes; symbol parameters only in Normal mode.
            Case ConvertModeEnum.Normal, ConvertModeEnum.Difference

                '材料規格の変換　Ｂ－ＢＢＳ
                Dim iSteel = GetSteelMaterialIndex(k, DiffIndex.Brace, -1, False)

                ' The steel material index comes from record k for the brace category. It is
                ' applied only when ConvertFlags(6) is set or the brace was not reused.
                If ConvertFlags(6) OrElse allchange Then RevitUtils.SetParameter_Steel(pNewElement, iSteel)

                If DoSIRCAD.ConvertMode = ConvertModeEnum.Normal Then ApplySymbolParameters(beamtype, pNewElement, FamParam, True)

            Case Else

        End Select

        ' The result is either the reused brace or the newly created one, with its parameters
        ' already applied.
        Return pNewElement
    End Function

#End Region


End Class
