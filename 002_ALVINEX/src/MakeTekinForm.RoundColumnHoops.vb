' Creates the hoop (tie) reinforcement for one column as Revit rebar. PlaceColumnRebars first
' matches a column detail record in SIRCADdata.Detail3DArrayNew_Col to a ColInfoForRebar entry
' with the same start and end coordinates, which supplies the Revit element of the host column. It
' then makes sure the tekino family is loaded and finds the rebar shape with the same name. Each
' hoop block (ObiAbara) and panel block (Panel) of the detail record then becomes rebar built with
' CreateRebarFromShape, FindOrCreateBarType and FindOrCreateHookType. SIRCADdata.ConvSumupFlag
' chooses between one rebar set laid out by count and spacing, or one separate rebar per hoop
' record.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports App.Resources

Partial Public Class MakeTekinForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when every block of column record colf3dn has been processed without an
    ''' abort. Any failed lookup, family load, bar type, hook type or rebar creation ends the whole
    ''' column early and returns False, even if earlier blocks already produced rebar. It reads
    ''' SIRCADdata and also writes to it, because empty hoop diameters are filled in with a default.
    ''' GuageLbl2 on this form shows progress while it runs.
    ''' </summary>
    Private Function PlaceColumnRebars(ADOC As UIApplication, REVITDOC As Document, colf3dn As Long, startpos As Integer, numpos As Integer, filenpos As Integer) As Boolean
        ' ret stays False until the final assignment below the loops, so each GoTo
        ' continuenextcolumn makes the method return False.
        Dim ret As Boolean
        ret = False
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim n As Integer = 0
        Dim confdia As Double = 0
        Dim colinfoN As Long = 0

        Dim obiabaraN As Integer = 0

        Dim paneln As Integer = 0
        Dim k As Integer = 0

        ' Number of hoop blocks for this column; it bounds the j loops in both modes.
        obiabaraN = SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbaraBlockN

        ' Linear search over ColInfoForRebar, from index 1 to ColInfoForRebarN. The first entry
        ' whose six start and end coordinates all equal the detail record's coordinates wins. The
        ' comparison is exact Double equality, so a column whose coordinates differ by any
        ' rounding is not matched.
        For i = 1 To SIRCADdata.ColInfoForRebarN
            If SIRCADdata.ColInfoForRebar(i).Eid IsNot Nothing Then
            End If
            ' All six coordinates must match. For example, a record with StX=0, StY=0, StZ=0,
            ' EnX=0, EnY=0, EnZ=3000 only matches an entry carrying exactly those six values.
            If (SIRCADdata.ColInfoForRebar(i).STX = SIRCADdata.Detail3DArrayNew_Col(colf3dn).StX And SIRCADdata.ColInfoForRebar(i).STY = SIRCADdata.Detail3DArrayNew_Col(colf3dn).StY And SIRCADdata.ColInfoForRebar(i).STZ = SIRCADdata.Detail3DArrayNew_Col(colf3dn).StZ And SIRCADdata.ColInfoForRebar(i).ENX = SIRCADdata.Detail3DArrayNew_Col(colf3dn).EnX And SIRCADdata.ColInfoForRebar(i).ENY = SIRCADdata.Detail3DArrayNew_Col(colf3dn).EnY And SIRCADdata.ColInfoForRebar(i).ENZ = SIRCADdata.Detail3DArrayNew_Col(colf3dn).EnZ) Then
                colinfoN = i
                Exit For
            End If

        Next
        ' colinfoN stays 0 when no entry matched, because the indices searched start at 1. The
        ' column is then skipped with a False result.
        If colinfoN = 0 Then
            GoTo continuenextcolumn
        End If
        Dim tekino As String = ""
        ' tekino serves as the family name below and as the name of the rebar shape searched for
        ' further down, since both use the same decoded text.
        tekino = EncodedStringTable.DecodeText186()

        Dim TekinStdNo As String
        ' The column detail's Fgo value becomes TekinStdNo, which only appears in the failure log
        ' built in the Catch blocks.
        Dim tsname As String = SIRCADdata.Detail3DArrayNew_Col(colf3dn).Fgo
        TekinStdNo = tsname

        Dim famfn As String
        ' The folder prefix of the family file depends on RevitData.IsRevitOneBox. The fixed 2023
        ' and the suffix from DecodeText195 are appended to it, and the file name is added at load
        ' time.
        If RevitData.IsRevitOneBox = True Then
            famfn = EncodedStringTable.DecodeText181() & 2023.ToString & EncodedStringTable.DecodeText195()
        Else
            famfn = EncodedStringTable.DecodeText183() & 2023.ToString & EncodedStringTable.DecodeText195()
        End If

        Dim basefn As String
        ' basefn is the file name of the family, formed from tekino plus a fixed suffix, and
        ' appended to famfn when loading.
        basefn = tekino & EncodedStringTable.DecodeText159()

        ' The family is looked up by name first, so a document that already contains it is not
        ' loaded again.
        Dim f As Family = RevitUtils.GetFamily(REVITDOC, tekino)

        Dim tkname = filenpos.ToString & tsname & EncodedStringTable.DecodeText178() & tekino

        ' Loading happens only when the family is missing. A failed load, or a family still not
        ' found after loading, leaves through Exit Function. The function value is never assigned,
        ' so the result is False.
        If f Is Nothing Then
            ' LoadFamily is given the full path famfn & basefn and returns False when it cannot
            ' load the file.
            If REVITDOC.LoadFamily(famfn & basefn) = False Then
                Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText160() & basefn & EncodedStringTable.MsgNameSeparator() & basefn)
                Exit Function
            End If
            ' The lookup is repeated after loading, to confirm that a family with the expected
            ' name now exists in the document.
            f = RevitUtils.GetFamily(REVITDOC, tekino)
            If f Is Nothing Then
                Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText161() & basefn & EncodedStringTable.MsgNameSeparator() & basefn)
                Exit Function
            End If
        End If

        ' All family instances of the active UI document are collected so that the column element
        ' stored in ColInfoForRebar can be found by its id.
        Dim tekin_fc As FilteredElementCollector = New FilteredElementCollector(ADOC.ActiveUIDocument.Document)
        tekin_fc.OfClass(GetType(FamilyInstance))

        Dim colId As ElementId
        colId = SIRCADdata.ColInfoForRebar(colinfoN).Eid
        Dim col As Element = Nothing

        ' Compares each instance id with colId and stops at the first equal one. A column that has
        ' been deleted, or an id of another kind of element, leaves col as Nothing.
        For Each e As FamilyInstance In tekin_fc
            If TypeOf (e) Is FamilyInstance Then
                If e.Id.Equals(colId) = True Then
                    'col is Column from Eid
                    col = e
                    Exit For
                End If
            End If
        Next
        ' Without the host column no rebar can be created, so the column is abandoned with a False
        ' result.
        If col Is Nothing Then GoTo continuenextcolumn

        Dim tshape As RebarShape = Nothing
        Dim tekinElem As Element = Nothing

        ' Rebar shapes are searched by name. The name compared is the same decoded text as tekino,
        ' so the shape and the family share a name.
        Dim rebarshape_fc As FilteredElementCollector = New FilteredElementCollector(ADOC.ActiveUIDocument.Document)
        rebarshape_fc.OfClass(GetType(RebarShape))

        For Each s As RebarShape In rebarshape_fc
            If TypeOf (s) Is Element Then
                Dim elem As Element = s
                ' Only the first shape with a matching name is used. If none matches, tshape stays
                ' Nothing and is passed to CreateRebarFromShape as it is.
                If elem.Name = EncodedStringTable.DecodeText186() Then
                    tshape = s
                    Exit For
                End If
            End If
        Next


        '2'Sum '
        If SIRCADdata.ConvSumupFlag = True Then
            ' In this mode each hoop block yields at most one rebar element, built from its first
            ' hoop record and then set to HoopN bars at spacing Pit.
            For j = 1 To obiabaraN
                Dim HoopN As Long
                Dim Pit As Double
                Dim Hoop As Double
                Dim HoopMark As String
                Dim Janame As String
                Dim HoopLen As Double

                ' HoopN is the number of hoops in the block. It is used here only as the layout
                ' count, not to index HoopData.
                HoopN = SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopNum
                ' Spacing is converted once with ConvertTool.mm2inch and passed straight to
                ' SetLayoutAsNumberWithSpacing.
                Pit = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Pit)

                ' An empty diameter is replaced in the shared SIRCADdata record itself, so later
                ' readers of this block see the default value too.
                If SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Hoop = "" Then
                    SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Hoop = EncodedStringTable.DefaultHoopDiameter()
                End If
                ' CDbl needs a numeric string. It runs outside any Try, so a non-numeric diameter
                ' raises out of the method instead of skipping the block.
                Hoop = CDbl(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Hoop)
                HoopMark = SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopMark

                ' The material code of the block becomes a bar name through
                ' SIRCADReadHAI.GetRebarName and is passed on to FindOrCreateBarType.
                Janame = SIRCADReadHAI.GetRebarName(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Mate)
                ' The block length is the Z difference between the third and the first OrgData
                ' points. For example, Z values of 1000 and 1600 give 600, which passes the 50
                ' threshold below. A non-empty OrgData with fewer than four elements would fail at
                ' index 3. An empty one gives 0, so the block is skipped.
                If SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).OrgData.Length > 0 Then
                    HoopLen = SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).OrgData(3).Z - SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).OrgData(1).Z
                Else
                    HoopLen = 0
                End If

                '直径とマークがないとエンコードしません。
                If Hoop <= 0 Then
                    ' Blocks with a zero or negative diameter, an empty mark or a length of 50 or
                    ' less move on to the next block. They do not abort the column.
                    GoTo nextloop_Hoop_conv
                End If
                If HoopMark = "" Then
                    GoTo nextloop_Hoop_conv
                End If

                '長さが５０mm以下だとエンコードしません。
                If HoopLen <= 50 Then
                    GoTo nextloop_Hoop_conv
                End If


                '４．フープタイプ取得

                Dim t_Hoop As RebarBarType = Nothing
                ' The bar type is keyed by diameter, mark and bar name. A failure stops the whole
                ' column, not just this block, so the panel blocks are not processed either.
                t_Hoop = FindOrCreateBarType(REVITDOC, Hoop, HoopMark, 0, Janame, 0)
                If IsNothing(t_Hoop) = True Then
                    Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText188() + HoopMark + MyboxLib.NoSpc(CStr(Hoop)))
                    GoTo continuenextcolumn
                End If


                '5. フープ鉄筋配置　'丸柱はテキンにフープを添わせてセンターへ移動'丸で　角度指定っぽく　直径指定して　複数配置
                'させる　丸柱のスターアップはテキンに添わせてつくられる　ときに回転しセンター移動の動きがあるため）
                If HoopN > 0 Then
                    ' The loop runs once because only HoopData(1) is used, and the multiplication
                    ' into HoopN bars is done by the layout call further down.
                    For i = 1 To 1
                        ' Shows progress as the current index and HoopN, and Refresh repaints the
                        ' label right away.
                        Me.GuageLbl2.Text = EncodedStringTable.DecodeText196() & i.ToString & EncodedStringTable.DecodeAt3476Len2() & HoopN.ToString
                        Me.GuageLbl2.Refresh()
                        ' DoEvents lets the form process pending messages during the long Revit
                        ' work, so the label update becomes visible.
                        Application.DoEvents()

                        '6. テキンフープハフープの配列作成　最大工程数注意
                        Dim Hooparray As IList(Of Curve) = New List(Of Curve)

                        Dim hoophookplaceorg As RebarHookOrientation = RebarHookOrientation.Right
                        Dim hoophookplaceend As RebarHookOrientation = RebarHookOrientation.Left

                        Dim m_hookhoop As String = EncodedStringTable.DecodeText197()
                        Dim m_hookanglehoop As Double = 6
                        Dim m_hookstartvalhoop As Integer = 1

                        ' Hook types are looked up or created with a fixed name, the hoop
                        ' diameter, the fixed value 6 and the start value 1. A Nothing result
                        ' aborts the column.
                        Dim hookTorg As RebarHookType = FindOrCreateHookType(REVITDOC, m_hookhoop, Hoop, m_hookanglehoop, m_hookstartvalhoop)
                        If IsNothing(hookTorg) = True Then
                            Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText198())
                            GoTo continuenextcolumn
                        End If
                        ' The same call with the same arguments is made again for the end hook,
                        ' and it is checked in the same way.
                        Dim hookTend As RebarHookType = FindOrCreateHookType(REVITDOC, m_hookhoop, Hoop, m_hookanglehoop, m_hookstartvalhoop)
                        If IsNothing(hookTend) = True Then
                            Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText198())
                            GoTo continuenextcolumn
                        End If

                        ' Hooparray is passed to BuildCurveListLabel in the Catch below.
                        Hooparray.Clear()
                        ' PointFlag is converted with ConvertTool.mm2inch, and it later drives two
                        ' shape parameters: half of it for the parameter named by DecodeText189,
                        ' and all of it for the one named by DecodeText190.
                        Dim PointFlag As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopData(i).PointFlag)
                        ' Each coordinate of the first point of HoopData(1) is converted and
                        ' shifted by the RevitData origin, so SIRCAD coordinates land in the Revit
                        ' model position.
                        Dim StX As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopData(i).XYZ(1).X) + RevitData.RevitOriginX
                        Dim StY As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopData(i).XYZ(1).Y) + RevitData.RevitOriginY
                        Dim StZ As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopData(i).XYZ(1).Z) + RevitData.RevitOriginZ
                        Dim hoopnewpoint As XYZ = New XYZ(StX, StY, StZ)

                        'tekinfamizはx軸の正の方向にあるときのほうこうを向いています。
                        Dim tekinnewXaxis As XYZ = New XYZ(1, 0, 0)
                        ' The shape's x axis is global X and its second axis is global Y, so the
                        ' hoop shape lies in the horizontal plane at height StZ.
                        Dim tekinnewZaxis As XYZ = New XYZ(0, 1, 0)
                        ' Any exception from creation, moving, parameter setting or layout is
                        ' logged in the Catch and ends the column with False.
                        Try
                            'フープ－－（マークと部材指定は１つ）－－
                            Dim hooprebar As Rebar = CreateRebarFromShape(t_Hoop, col, hoopnewpoint, tshape, tekinnewXaxis, tekinnewZaxis)
                            ' The value of the shape parameter named by DecodeText189 is read
                            ' right after creation, before that parameter is changed below.
                            Dim zsirocadneboarhoop As Double = hooprebar.LookupParameter(EncodedStringTable.DecodeText189()).AsDouble
                            ' The offset is the negative of that value in both X and Y. For
                            ' example, a value of 1.5 moves the bar by (-1.5, -1.5, 0), which
                            ' brings the hoop, created at its corner, back over the insertion
                            ' point.
                            Dim rebarhoopcenterpoint As XYZ = New XYZ(-zsirocadneboarhoop, -zsirocadneboarhoop, 0)
                            ' The move uses the created shape's default parameter value, so it is
                            ' done before the parameters are resized from PointFlag.
                            ElementTransformUtils.MoveElement(REVITDOC, hooprebar.Id, rebarhoopcenterpoint)


                            Dim paramrebarhoop As Parameter = Nothing
                            ' Parameters are matched by their definition name, and each recognized
                            ' one is only overwritten when its current value is not zero.
                            For Each paramrebarhoop In hooprebar.Parameters
                                Dim paramHdef As String = paramrebarhoop.Definition.Name
                                Select Case paramHdef
                                    Case EncodedStringTable.DecodeText189()
                                        ' Compares the current value against zero with a tolerance
                                        ' of 0.00001 after converting with ConvertTool.inch2mm, so
                                        ' parameters that are unset or zero on this shape are left
                                        ' alone.
                                        If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                            ' Sets half of PointFlag. For example, a PointFlag
                                            ' that converts to 20 sets 10. A failed Set is only
                                            ' logged, and the loop goes on.
                                            If paramrebarhoop.Set(PointFlag / 2) = False Then
                                                Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                            End If
                                        End If
                                    Case EncodedStringTable.DecodeText190()
                                        If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                            ' The parameter named by DecodeText190 gets the full
                                            ' PointFlag value, twice the value set in the case
                                            ' above.
                                            If paramrebarhoop.Set(PointFlag) = False Then
                                                Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                            End If
                                        End If
                                    Case EncodedStringTable.ColumnHeightParameterName()
                                        If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                            ' This parameter is set to the constant 200, with no
                                            ' unit conversion, whenever its current value is not
                                            ' zero.
                                            If paramrebarhoop.Set(200) = False Then
                                                Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                            End If
                                        End If
                                End Select

                            Next

                            ' A Nothing rebar ends the column with a False result after logging.
                            If hooprebar Is Nothing Then
                                Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText199())
                                GoTo continuenextcolumn
                            End If
                            Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText200() + hooprebar.Name)
                            ' A count of 1 keeps the single bar created above. Larger counts turn
                            ' that bar into a set of HoopN bars at spacing Pit, for example 5 bars
                            ' at the converted value of 100.
                            If HoopN > 1 Then
                                'drivenacseを使ってしまえ
                                Dim rebarshapeDrivenAreaces As RebarShapeDrivenAccessor = hooprebar.GetShapeDrivenAccessor
                                ' The three True arguments are the barsOnNormalSide,
                                ' includeFirstBar and includeLastBar flags of
                                ' SetLayoutAsNumberWithSpacing, so the set keeps both end bars.
                                rebarshapeDrivenAreaces.SetLayoutAsNumberWithSpacing(HoopN, Pit, True, True, True)
                            End If

                        Catch ex As Exception
                            ' The log records the failure text and a label built from Hooparray,
                            ' TekinStdNo and the host column id. col is known to be non-Nothing
                            ' here.
                            Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText199())
                            Convertlog.Log.WriteToLog(BuildCurveListLabel(Hooparray, REVITDOC, TekinStdNo, col.Id.ToString))
                            GoTo continuenextcolumn

                        End Try

                    Next i
                End If
' The skip target for invalid hoop blocks. Control goes straight to the next j.
nextloop_Hoop_conv:
            Next j

            'パネル；ば　！！！特別注意

            paneln = SIRCADdata.Detail3DArrayNew_Col(colf3dn).PanelBlockN
            ' Panel blocks follow the hoop blocks with the same steps, except that there is no
            ' length check and no material name.
            For k = 1 To paneln

                Dim tnumofloop As Long = SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopNum
                ' The panel spacing is converted here and used only by the layout call when the
                ' panel count is above 1.
                Dim tpit As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).Pit)
                If SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).Hoop = "" Then
                    SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).Hoop = EncodedStringTable.DefaultHoopDiameter()
                End If

                ' As with the hoop blocks, the default diameter replaces an empty string in
                ' SIRCADdata before CDbl parses it. A non-numeric value raises outside any Try.
                Dim thoop As Double = CDbl(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).Hoop)
                Dim thoopmark As String = SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopMark
                ' Panels pass an empty bar name to FindOrCreateBarType, where hoop blocks pass the
                ' name derived from their material.
                Dim tjaname As String = ""

                ' A zero diameter or an empty mark skips the panel. These checks come before the
                ' bar type lookup.
                If thoop <= 0 Then
                    GoTo nextloop_Panel_conv
                End If
                If thoopmark = "" Then
                    GoTo nextloop_Panel_conv
                End If

                'ロッカは　！！！特別注意
                '４．フープタイプ取得
                'フープは直径一種類になっているのでダイレクトにフープを見る。

                Dim tshapeHoop As RebarBarType = Nothing
                ' Bar type creation happens before the count check below. A panel with no hoops
                ' can still create a bar type, and a failure here aborts the column even when that
                ' panel would have been skipped.
                tshapeHoop = FindOrCreateBarType(REVITDOC, thoop, thoopmark, 0, tjaname, 0)
                If IsNothing(tshapeHoop) = True Then
                    Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText188() + thoopmark + MyboxLib.NoSpc(CStr(thoop)))
                    GoTo continuenextcolumn
                End If

                '５．鉄筋配置
                Dim rebarshapeHoop As RebarBarType = tshapeHoop

                ' Panels with a count of zero or less move on without creating rebar.
                If tnumofloop <= 0 Then
                    GoTo nextloop_Panel_conv
                End If


                ' As in the hoop blocks, only HoopData(1) of the panel is placed, and the layout
                ' call multiplies it into tnumofloop bars.
                For i = 1 To 1
                    Me.GuageLbl2.Text = EncodedStringTable.DecodeText196() & i.ToString & EncodedStringTable.DecodeAt3476Len2() & tnumofloop.ToString
                    Me.GuageLbl2.Refresh()
                    Application.DoEvents()

                    '6. テキンフープカン綱の配列作成　最大工程数注意
                    Dim Hooparray As IList(Of Curve) = New List(Of Curve)

                    Dim hoophookplaceorg As RebarHookOrientation = RebarHookOrientation.Right
                    Dim hoophookplaceend As RebarHookOrientation = RebarHookOrientation.Left

                    Dim m_hookhoop As String = EncodedStringTable.DecodeText197()
                    Dim m_hookanglehoop As Double = 6
                    Dim m_hookstartvalhoop As Integer = 1

                    Dim hookTorg As RebarHookType = FindOrCreateHookType(REVITDOC, m_hookhoop, thoop, m_hookanglehoop, m_hookstartvalhoop)
                    If IsNothing(hookTorg) = True Then
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText198())
                        GoTo continuenextcolumn
                    End If
                    Dim hookTend As RebarHookType = FindOrCreateHookType(REVITDOC, m_hookhoop, thoop, m_hookanglehoop, m_hookstartvalhoop)
                    If IsNothing(hookTend) = True Then
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText198())
                        GoTo continuenextcolumn
                    End If

                    Hooparray.Clear()
                    Dim PointFlag As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopData(i).PointFlag)
                    Dim StX As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopData(i).XYZ(1).X) + RevitData.RevitOriginX
                    Dim StY As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopData(i).XYZ(1).Y) + RevitData.RevitOriginY
                    Dim StZ As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopData(i).XYZ(1).Z) + RevitData.RevitOriginZ

                    Dim hoopnewpoint As XYZ = New XYZ(StX, StY, StZ)

                    'tekinfamizはx軸の正の方向にあるときのほうこうを向いています。
                    Dim tekinnewXaxis As XYZ = New XYZ(1, 0, 0)
                    Dim tekinnewZaxis As XYZ = New XYZ(0, 1, 0)
                    Try
                        ' The panel's bar type and the shared rebar shape tshape are used with the
                        ' same axes and insertion point as the hoop blocks.
                        Dim hooprebar As Rebar = CreateRebarFromShape(tshapeHoop, col, hoopnewpoint, tshape, tekinnewXaxis, tekinnewZaxis)

                        ' The parameter object is kept here, and its value is read on the next
                        ' line to compute the centring offset.
                        Dim zsirocadneboarhoop As Parameter = hooprebar.LookupParameter(EncodedStringTable.DecodeText189())
                        Dim rebarhoophalfval As Double = zsirocadneboarhoop.AsDouble
                        Dim rebarhoopcenterpoint As XYZ = New XYZ(-rebarhoophalfval, -rebarhoophalfval, 0)
                        ' The element is moved by the negative of that value in X and Y before the
                        ' parameters are resized below, just as for the hoop blocks.
                        ElementTransformUtils.MoveElement(REVITDOC, hooprebar.Id, rebarhoopcenterpoint)


                        Dim paramrebarhoop As Parameter = Nothing

                        ' The same three parameters are updated under the same rule: only values
                        ' that are not zero are overwritten.
                        For Each paramrebarhoop In hooprebar.Parameters
                            Dim paramHdef As String = paramrebarhoop.Definition.Name
                            Select Case paramHdef
                                Case EncodedStringTable.DecodeText189()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(PointFlag / 2) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If
                                Case EncodedStringTable.DecodeText190()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(PointFlag) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If
                                Case EncodedStringTable.ColumnHeightParameterName()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(200) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If

                            End Select
                        Next
                        If hooprebar Is Nothing Then
                            Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText201())
                            GoTo continuenextcolumn
                        End If

                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText202() + hooprebar.Name)
                        ' With more than one loop the single bar becomes a set of tnumofloop bars
                        ' at spacing tpit. A count of 1 keeps one bar.
                        If tnumofloop > 1 Then
                            Dim rebarshapeDrivenAreaces As RebarShapeDrivenAccessor = hooprebar.GetShapeDrivenAccessor
                            ' The layout is set after the parameters, so every bar in the set
                            ' takes the resized shape.
                            rebarshapeDrivenAreaces.SetLayoutAsNumberWithSpacing(tnumofloop, tpit, True, True, True)
                        End If

                    Catch ex As Exception
                        ' Panel failures use their own log text, then end the column with False in
                        ' the same way as hoop failures.
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText201())
                        Convertlog.Log.WriteToLog(BuildCurveListLabel(Hooparray, REVITDOC, TekinStdNo, col.Id.ToString))
                        GoTo continuenextcolumn

                    End Try

                Next i

' The skip target for panels without a diameter, mark or count.
nextloop_Panel_conv:
            Next k


        Else
            '3.Sumupのチェックを外した

            '2'NOTSumup

            For j = 1 To obiabaraN

                ' Without sum-up, each hoop record becomes its own rebar element: HoopData(1)
                ' through HoopData(HoopN) are all placed and no spacing layout is used, so Pit is
                ' not read in this branch.
                Dim HoopN As Long
                Dim Hoop As Double
                Dim HoopMark As String
                Dim Janame As String
                Dim HoopLen As Double

                ' HoopN is now the upper bound of the i loop, so HoopData must hold at least HoopN
                ' records.
                HoopN = SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopNum
                If SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Hoop = "" Then
                    SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Hoop = EncodedStringTable.DefaultHoopDiameter()
                End If
                ' The diameter default and CDbl parsing work as in the sum-up branch, including
                ' the write back into SIRCADdata.
                Hoop = CDbl(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Hoop)
                HoopMark = SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopMark

                Janame = SIRCADReadHAI.GetRebarName(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).Mate)
                ' The same Z difference from OrgData(3) and OrgData(1) gives the length checked
                ' against 50 below.
                If SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).OrgData.Length > 0 Then
                    HoopLen = SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).OrgData(3).Z - SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).OrgData(1).Z
                Else
                    HoopLen = 0
                End If

                '直径とマークがないとエンコードしません。
                If Hoop <= 0 Then
                    ' Same skip rules as the sum-up branch: no diameter, no mark, or a length of
                    ' 50 or less.
                    GoTo nextloop2_Hoop_conv
                End If
                If HoopMark = "" Then
                    GoTo nextloop2_Hoop_conv
                End If

                '長さが５０mm以下だとエンコードしません。
                If HoopLen <= 50 Then
                    GoTo nextloop2_Hoop_conv
                End If


                '４．フープタイプ取得

                Dim t_Hoop As RebarBarType = Nothing

                Dim bHoopMarkStr As RebarBarType = Nothing
                ' A bar type failure aborts the column, so no later block or panel is processed.
                bHoopMarkStr = FindOrCreateBarType(REVITDOC, Hoop, HoopMark, 0, Janame, 0)
                If IsNothing(bHoopMarkStr) = True Then
                    Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText188() + HoopMark + MyboxLib.NoSpc(CStr(Hoop)))
                    GoTo continuenextcolumn
                End If
                ' t_Hoop is the bar type passed to CreateRebarFromShape for every hoop of this
                ' block.
                t_Hoop = bHoopMarkStr

                '5. フープ鉄筋配置　'丸柱はテキンにフープを添わせてセンターへ移動'丸で　角度指定っぽく　直径指定して　複数配置
                'させる　丸柱のスターアップはテキンに添わせてつくられる　ときに回転しセンター移動の動きがあるため）
                Dim tekinelemnumloop As Long = HoopN

                ' One iteration per hoop. A HoopN of 0 or less makes the loop run zero times, so
                ' the block creates nothing. For example, HoopN=3 creates three rebars from
                ' HoopData(1), HoopData(2) and HoopData(3).
                For i = 1 To tekinelemnumloop
                    Me.GuageLbl2.Text = EncodedStringTable.DecodeText196() & i.ToString & EncodedStringTable.DecodeAt3476Len2() & HoopN.ToString
                    Me.GuageLbl2.Refresh()
                    Application.DoEvents()

                    '6. テキンフープハフープの配列作成　最大工程数注意
                    Dim Hooparray As IList(Of Curve) = New List(Of Curve)

                    Dim hoophookplaceorg As RebarHookOrientation = RebarHookOrientation.Right
                    Dim hoophookplaceend As RebarHookOrientation = RebarHookOrientation.Left

                    Dim m_hookhoop As String = EncodedStringTable.DecodeText197()
                    Dim m_hookanglehoop As Double = 6
                    Dim m_hookstartvalhoop As Integer = 1

                    Dim hookTorg As RebarHookType = FindOrCreateHookType(REVITDOC, m_hookhoop, Hoop, m_hookanglehoop, m_hookstartvalhoop)
                    If IsNothing(hookTorg) = True Then
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText198())
                        GoTo continuenextcolumn
                    End If
                    Dim hookTend As RebarHookType = FindOrCreateHookType(REVITDOC, m_hookhoop, Hoop, m_hookanglehoop, m_hookstartvalhoop)
                    If IsNothing(hookTend) = True Then
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText198())
                        GoTo continuenextcolumn
                    End If

                    Hooparray.Clear()
                    ' Each hoop takes its own PointFlag, so the hoops of one block can differ in
                    ' size.
                    Dim PointFlag As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopData(i).PointFlag)
                    ' Each hoop is inserted at its own first point, converted and shifted by the
                    ' RevitData origin, which sets the height of each hoop individually.
                    Dim StX As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopData(i).XYZ(1).X) + RevitData.RevitOriginX
                    Dim StY As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopData(i).XYZ(1).Y) + RevitData.RevitOriginY
                    Dim StZ As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).ObiAbara(j).HoopData(i).XYZ(1).Z) + RevitData.RevitOriginZ

                    Dim hoopnewpoint As XYZ = New XYZ(StX, StY, StZ)

                    'tekinfamizはx軸の正の方向にあるときのほうこうを向いています。
                    Dim tekinnewXaxis As XYZ = New XYZ(1, 0, 0)
                    Dim tekinnewZaxis As XYZ = New XYZ(0, 1, 0)
                    Try
                        'フープ－－（マークと部材指定は１つ）－－
                        Dim hooprebar As Rebar = CreateRebarFromShape(t_Hoop, col, hoopnewpoint, tshape, tekinnewXaxis, tekinnewZaxis)
                        ' Each new rebar is centred with the default value of its own shape
                        ' parameter before that parameter is changed below.
                        Dim zsirocadneboarhoop As Double = hooprebar.LookupParameter(EncodedStringTable.DecodeText189()).AsDouble
                        Dim rebarhoopcenterpoint As XYZ = New XYZ(-zsirocadneboarhoop, -zsirocadneboarhoop, 0)
                        ' The move is applied separately to every rebar created in this loop.
                        ElementTransformUtils.MoveElement(REVITDOC, hooprebar.Id, rebarhoopcenterpoint)


                        Dim paramrebarhoop As Parameter = Nothing
                        ' Same parameter update as the sum-up branch: half of PointFlag, full
                        ' PointFlag and the constant 200, each set only where the current value is
                        ' not zero.
                        For Each paramrebarhoop In hooprebar.Parameters
                            Dim paramHdef As String = paramrebarhoop.Definition.Name
                            Select Case paramHdef
                                Case EncodedStringTable.DecodeText189()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(PointFlag / 2) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If
                                Case EncodedStringTable.DecodeText190()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(PointFlag) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If
                                Case EncodedStringTable.ColumnHeightParameterName()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(200) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If
                            End Select

                        Next

                        ' A Nothing rebar ends the column with False after logging, like the other
                        ' branches.
                        If hooprebar Is Nothing Then
                            Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText199())
                            GoTo continuenextcolumn
                        End If
                        ' A success message with the rebar name is logged for every hoop created.
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText200() + hooprebar.Name)

                    Catch ex As Exception
                        ' Any failure on one hoop stops the column, so hoops already created for
                        ' it stay in the model and the result is False.
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText199())
                        Convertlog.Log.WriteToLog(BuildCurveListLabel(Hooparray, REVITDOC, TekinStdNo, col.Id.ToString))
                        GoTo continuenextcolumn

                    End Try

                Next i
' The skip target for invalid hoop blocks in this branch.
nextloop2_Hoop_conv:
            Next j

            'パネル；ば　！！！特別注意

            paneln = SIRCADdata.Detail3DArrayNew_Col(colf3dn).PanelBlockN
            ' Panels in this branch also create one rebar per hoop record. The progress label is
            ' not updated in this loop.
            For k = 1 To paneln

                ' tnumofloop is the number of panel hoop records to place, and it bounds the i
                ' loop.
                Dim tnumofloop As Long = SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopNum
                If SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).Hoop = "" Then
                    SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).Hoop = EncodedStringTable.DefaultHoopDiameter()
                End If

                Dim thoop As Double = CDbl(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).Hoop)
                Dim thoopmark As String = SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopMark
                Dim tjaname As String = ""

                ' Panels with no diameter or no mark are skipped before any bar type is looked up.
                If thoop <= 0 Then
                    GoTo nextloop2_Panel_conv
                End If
                If thoopmark = "" Then
                    GoTo nextloop2_Panel_conv
                End If

                'ロッカは　！！！特別注意
                '４．フープタイプ取得
                'フープは直径一種類になっているのでダイレクトにフープを見る。

                Dim tshapeHoop As RebarBarType = Nothing
                ' The bar type is found or created before the count is checked, and a failure
                ' aborts the column.
                tshapeHoop = FindOrCreateBarType(REVITDOC, thoop, thoopmark, 0, tjaname, 0)
                If IsNothing(tshapeHoop) = True Then
                    Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText188() + thoopmark + MyboxLib.NoSpc(CStr(thoop)))
                    GoTo continuenextcolumn
                End If

                '５．鉄筋配置

                If tnumofloop <= 0 Then
                    ' A count of zero or less skips the panel. Otherwise the loop below reads
                    ' HoopData(1) through HoopData(tnumofloop).
                    GoTo nextloop2_Panel_conv
                End If


                Dim tekinelemnumloop As Long = tnumofloop

                ' Each panel hoop record yields one rebar, with its own PointFlag and insertion
                ' point.
                For i = 1 To tekinelemnumloop

                    '6. テキンフープカン綱の配列作成　最大工程数注意
                    Dim Hooparray As IList(Of Curve) = New List(Of Curve)

                    Dim hoophookplaceorg As RebarHookOrientation = RebarHookOrientation.Right
                    Dim hoophookplaceend As RebarHookOrientation = RebarHookOrientation.Left

                    Dim m_hookhoop As String = EncodedStringTable.DecodeText197()
                    Dim m_hookanglehoop As Double = 6
                    Dim m_hookstartvalhoop As Integer = 1

                    Dim hookTorg As RebarHookType = FindOrCreateHookType(REVITDOC, m_hookhoop, thoop, m_hookanglehoop, m_hookstartvalhoop)
                    If IsNothing(hookTorg) = True Then
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText198())
                        GoTo continuenextcolumn
                    End If
                    Dim hookTend As RebarHookType = FindOrCreateHookType(REVITDOC, m_hookhoop, thoop, m_hookanglehoop, m_hookstartvalhoop)
                    If IsNothing(hookTend) = True Then
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText198())
                        GoTo continuenextcolumn
                    End If

                    Hooparray.Clear()
                    ' Sizes and positions come from record i of the panel, converted the same way
                    ' as the hoop blocks.
                    Dim PointFlag As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopData(i).PointFlag)
                    Dim StX As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopData(i).XYZ(1).X) + RevitData.RevitOriginX
                    Dim StY As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopData(i).XYZ(1).Y) + RevitData.RevitOriginY
                    Dim StZ As Double = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(colf3dn).Panel(k).HoopData(i).XYZ(1).Z) + RevitData.RevitOriginZ

                    Dim hoopnewpoint As XYZ = New XYZ(StX, StY, StZ)

                    'tekinfamizはx軸の正の方向にあるときのほうこうを向いています。
                    Dim tekinnewXaxis As XYZ = New XYZ(1, 0, 0)
                    Dim tekinnewZaxis As XYZ = New XYZ(0, 1, 0)
                    Try
                        ' The same shape, axes and centring steps as the other three placement
                        ' loops are used with the panel bar type.
                        Dim hooprebar As Rebar = CreateRebarFromShape(tshapeHoop, col, hoopnewpoint, tshape, tekinnewXaxis, tekinnewZaxis)
                        Dim zsirocadneboarhoop As Parameter = hooprebar.LookupParameter(EncodedStringTable.DecodeText189())
                        Dim rebarhoophalfval As Double = zsirocadneboarhoop.AsDouble
                        Dim rebarhoopcenterpoint As XYZ = New XYZ(-rebarhoophalfval, -rebarhoophalfval, 0)
                        ' The centring move happens before the parameter update, so it is based on
                        ' the default shape size.
                        ElementTransformUtils.MoveElement(REVITDOC, hooprebar.Id, rebarhoopcenterpoint)

                        Dim paramrebarhoop As Parameter = Nothing

                        ' The parameter update rules are the same as in the other loops.
                        For Each paramrebarhoop In hooprebar.Parameters
                            Dim paramHdef As String = paramrebarhoop.Definition.Name
                            Select Case paramHdef
                                Case EncodedStringTable.DecodeText189()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(PointFlag / 2) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If
                                Case EncodedStringTable.DecodeText190()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(PointFlag) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If
                                Case EncodedStringTable.ColumnHeightParameterName()
                                    If Math.Abs(ConvertTool.inch2mm(paramrebarhoop.AsDouble()) - 0) > 0.00001 Then
                                        If paramrebarhoop.Set(200) = False Then
                                            Convertlog.Log.WriteToLog(EncodedStringTable.MsgSetParameterFailed() + paramrebarhoop.Definition.Name + EncodedStringTable.MsgNameSeparator() + CStr(0))
                                        End If
                                    End If

                            End Select
                        Next
                        ' A Nothing result logs the panel failure text and ends the column with
                        ' False.
                        If hooprebar Is Nothing Then
                            Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText201())
                            GoTo continuenextcolumn
                        End If

                        ' This success message uses its own text, different from the one logged
                        ' for panels in the sum-up branch.
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText203() + hooprebar.Name)

                    Catch ex As Exception
                        ' The failure is logged with the panel text and the curve list label, then
                        ' the column ends with False.
                        Convertlog.Log.WriteToLog(EncodedStringTable.DecodeText201())
                        Convertlog.Log.WriteToLog(BuildCurveListLabel(Hooparray, REVITDOC, TekinStdNo, col.Id.ToString))
                        GoTo continuenextcolumn

                    End Try

                Next i

' The skip target for panels without a diameter, mark or count in this branch.
nextloop2_Panel_conv:
            Next k

        End If


        ' Reached only when every block and panel was either processed or skipped by its own
        ' checks, with no abort.
        ret = True


' Every abort path jumps here and skips the assignment above, so ret keeps False.
continuenextcolumn:


        ' True means all eligible blocks were placed. False means a lookup or creation step
        ' failed, even though some rebar may already have been added to the model.
        Return (ret)

    End Function

End Class
