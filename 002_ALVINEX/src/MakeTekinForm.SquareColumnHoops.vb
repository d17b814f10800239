' Builds stirrup-tie hoop rebar in a Revit document for one column record of
' SIRCADdata.Detail3DArrayNew_Col. CreateColumnRebar first finds the matching column in
' ColInfoForRebar by its start and end coordinates. It then makes sure a family is loaded and
' finds the host FamilyInstance by element id. After that it walks the column's ObiAbara blocks
' and then its Panel blocks, turning each block's closed point loop into Revit lines that
' FindOrCreateBarType, FindOrCreateHookType and CreateRebarFromCurves make into rebar.
' SIRCADdata.ConvSumupFlag chooses between one rebar set per block, laid out by count and spacing,
' and one separate rebar per stored hoop.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports App.Resources

Partial Public Class MakeTekinForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when execution reaches the end after every block. Any failed lookup, type
    ''' or creation step jumps to Lx and returns False. Rebars already created for earlier blocks
    ''' stay in the document, because nothing in this method removes them. c indexes
    ''' Detail3DArrayNew_Col, and bcount is only prefixed into a label string.
    ''' </summary>
    Private Function CreateColumnRebar(ByVal aDoc As Autodesk.Revit.UI.UIApplication, _
                                     ByVal doc As Autodesk.Revit.DB.Document, _
                                     ByVal c As Long, _
                                     ByVal rcol_id As Integer, _
                                     ByVal rcol_count As Integer, _
                                        ByVal bcount As Integer) As Boolean

        ' sts stays False unless the assignment just before Lx runs, so every GoTo Lx yields
        ' False.
        Dim sts As Boolean = False
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim n As Integer = 0
        ' Holds the 1-based index into ColInfoForRebar of the matching column; 0 means no match
        ' and is tested right after the search.
        Dim rcol_id_bb As Long = 0
        Dim rcolid As ElementId
        Dim fname_revit As String = ""
        Dim obiabaranum As Integer = 0
        Dim obidingnum As Integer = 0
        Dim panelblocknum As Integer = 0
        Dim tt As Integer = 0
        Dim hoopnum As Long
        Dim hoopmarkstr, mn, sstr As String
        Dim rebartyp As RebarBarType = Nothing
        Dim curves As IList(Of Curve) = New List(Of Curve)
        Dim J1orent, J2orent As RebarHookOrientation
        Dim pt As XYZ = New XYZ(0, 0, 0)
        Dim vect As XYZ = New XYZ(0, 0, 0)
        Dim start As XYZ = New XYZ(0, 0, 0)
        Dim en As XYZ = New XYZ(0, 0, 0)
        Dim rbtyp, rbtypBHND1 As RebarHookType
        ' These doubles hold converted coordinates, the pitch in pit, the numeric hoop size, and
        ' sd1. sd1 is the height span of a block's original data and is used as a filter.
        Dim hx1, hy1, hz1, colxdif, col_rol_x, col_rol_y, sir_z, pit, hoop, sd1, sx, sy, sz, ex, ey, ez As Double
        Dim m_fg As Boolean = False
        ' ObiAbaraBlockN bounds the first block loop in both branches.
        obiabaranum = SIRCADdata.Detail3DArrayNew_Col(c).ObiAbaraBlockN
        ' The match needs exact equality of all six start and end coordinates, so a column whose
        ' values differ even by rounding is not found. The first matching entry wins through Exit
        ' For.
        For i = 1 To SIRCADdata.ColInfoForRebarN
            If SIRCADdata.ColInfoForRebar(i).STX = SIRCADdata.Detail3DArrayNew_Col(c).StX And _
              SIRCADdata.ColInfoForRebar(i).STY = SIRCADdata.Detail3DArrayNew_Col(c).StY And _
              SIRCADdata.ColInfoForRebar(i).STZ = SIRCADdata.Detail3DArrayNew_Col(c).StZ And _
              SIRCADdata.ColInfoForRebar(i).ENX = SIRCADdata.Detail3DArrayNew_Col(c).EnX And _
              SIRCADdata.ColInfoForRebar(i).ENY = SIRCADdata.Detail3DArrayNew_Col(c).EnY And _
              SIRCADdata.ColInfoForRebar(i).ENZ = SIRCADdata.Detail3DArrayNew_Col(c).EnZ Then
                rcol_id_bb = i
                Exit For
            End If
        Next
        ' With no matching column there is no host for rebar, so the function returns False
        ' without touching the document.
        If rcol_id_bb = 0 Then
            GoTo Lx
        Else
            fname_revit = EncodedStringTable.DecodeText204()
        End If
        ' This assignment replaces the name set in the Else branch above, so the name used for
        ' lookup and loading always comes from this line.
        fname_revit = EncodedStringTable.DecodeText186()
        Dim ss As String = SIRCADdata.Detail3DArrayNew_Col(c).Fgo
        Dim ss1 As String = ss
        Dim if1, if2 As String
        ' IsRevitOneBox selects which prefix is joined with the fixed number and suffix to form
        ' the folder string if1. if2 is the family file name built from fname_revit.
        If RevitData.IsRevitOneBox = True Then
            if1 = EncodedStringTable.DecodeText181() & 2023 & EncodedStringTable.DecodeText195()
        Else
            if1 = EncodedStringTable.DecodeText183() & 2023 & EncodedStringTable.DecodeText195()
        End If

        if2 = fname_revit & EncodedStringTable.DecodeText159()

        ' GetFamily is tried first. Only when it returns Nothing is the file at if1 & if2 loaded,
        ' and then the lookup is repeated, because LoadFamily reports success as a Boolean rather
        ' than returning the family. Either failure is logged with the file name and ends with
        ' False.
        Dim fa As Family = RevitUtils.GetFamily(doc, fname_revit)

        ss = bcount.ToString() & ss & EncodedStringTable.DecodeText178() & fname_revit

        If (fa Is Nothing) Then
            If doc.LoadFamily(if1 & if2) = False Then
                Convertlog.Log.Wm(EncodedStringTable.DecodeText160() & if2 & EncodedStringTable.DecodeFamilyFileNote() & if2)
                GoTo Lx
            Else
                fa = RevitUtils.GetFamily(doc, fname_revit)
                If (fa Is Nothing) Then
                    Convertlog.Log.Wm(EncodedStringTable.DecodeText161() & if2 & EncodedStringTable.DecodeFamilyFileNote() & if2)
                    GoTo Lx
                End If
            End If
        End If
        ' The host is searched among all FamilyInstance elements of the active UI document,
        ' comparing each Id with the Eid stored for the matched column.
        Dim d As FilteredElementCollector = New FilteredElementCollector(aDoc.ActiveUIDocument.Document)
        d.OfClass(GetType(FamilyInstance))
        rcolid = SIRCADdata.ColInfoForRebar(rcol_id_bb).Eid
        Dim e As Element = Nothing
        For Each fi As FamilyInstance In d
            If TypeOf fi Is FamilyInstance Then
                If (fi.Id.Equals(rcolid)) Then
                    e = fi
                    Exit For
                End If
            End If
        Next
        ' A missing host instance returns False before any bar or hook type is created.
        If e Is Nothing Then
            GoTo Lx
        End If

        ' Both branches process ObiAbara blocks first and Panel blocks second, using the same host
        ' e and the same type lookups; they differ in how many rebars each block produces. This
        ' branch builds one rebar from HoopData(1) and, when HoopNum exceeds 1, lays it out as
        ' HoopNum bars at spacing pit. The Else branch creates one rebar per HoopData entry and
        ' makes no layout call.
        If SIRCADdata.ConvSumupFlag = True Then
            '集約コンバート
            For obidingnum = 1 To obiabaranum
                hoopnum = SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopNum
                ' The pitch goes through the same mm2inch conversion as the coordinates, so the
                ' layout spacing and the hoop geometry share units.
                pit = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Pit)
                ' An empty Hoop is replaced by the default hoop string and written back into
                ' SIRCADdata, so later readers of this block see the default too. CDbl then parses
                ' the value; a non-numeric value throws out of this function, because no handler
                ' surrounds it.
                If (SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Hoop = "") Then
                    SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Hoop = EncodedStringTable.DecodeDefaultHoop()
                End If
                hoop = CDbl(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Hoop)
                hoopmarkstr = SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopMark
                mn = SIRCADReadHAI.GetRebarName(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Mate)
                ' sd1 is the Z difference between original points 8 and 1, so a non-empty OrgData
                ' needs at least nine elements. For example, 1200 minus 1000 gives 200, which
                ' passes the sd1 > 50 test, while a span of 30 skips the block.
                If SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).OrgData.Length > 0 Then
                    sd1 = (SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).OrgData(8).Z - SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).OrgData(1).Z)
                Else
                    sd1 = 0
                End If

                ' Blocks with no size, no mark, or a span of 50 or less produce no rebar and no
                ' log entry.
                If (hoop > 0 And hoopmarkstr <> "" And sd1 > 50) Then
                    rebartyp = Nothing
                    m_fg = False
                    ' In this branch a Nothing bar type is only logged; processing still continues
                    ' to the creation step, whose outcome decides the result.
                    rebartyp = FindOrCreateBarType(doc, hoop, hoopmarkstr, 0, mn, 0)
                    If (rebartyp Is Nothing) Then
                        Convertlog.Log.Wm(EncodedStringTable.DecodeText188() & hoopmarkstr & MyboxLib.NoSpc(CStr(hoop)))
                    End If
                    If (hoopnum > 0) Then
                        ' The loop runs exactly once, so only HoopData(1) supplies the shape; the
                        ' remaining hoops come from the layout set on the created rebar.
                        For i = 1 To 1
                            ' Setting the label, forcing Refresh and calling DoEvents let the form
                            ' repaint while the long conversion runs on the UI thread.
                            GuageLbl2.Text = EncodedStringTable.DecodeText196() & i.ToString & EncodedStringTable.DecodeAt3476Len2() & hoopnum.ToString
                            GuageLbl2.Refresh()
                            Application.DoEvents()
                            curves = New List(Of Curve)
                            J1orent = RebarHookOrientation.Left
                            J2orent = RebarHookOrientation.Left
                            ' For obi hoops the normal is the full column axis, Pos2 minus Pos1.
                            ' For Pos1 (0,0,0) and Pos2 (1,2,10) it is (1,2,10), while Panel
                            ' blocks use only (0,0,10).
                            hx1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.X - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.X
                            hy1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.Y - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Y
                            hz1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.Z - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Z
                            vect = New XYZ(hx1, hy1, hz1)
                            sstr = EncodedStringTable.DecodeText197()
                            colxdif = 6
                            ' Both end hook types are requested with the same name, size, the
                            ' value 6 and the flag 1, so both ends of the stirrup share one hook
                            ' definition. A Nothing from either call returns False.
                            rbtyp = FindOrCreateHookType(doc, sstr, hoop, colxdif, 1)
                            If (rbtyp Is Nothing) Then
                                Convertlog.Log.Wm(EncodedStringTable.DecodeText198())
                                GoTo Lx
                            End If
                            rbtypBHND1 = FindOrCreateHookType(doc, sstr, hoop, colxdif, 1)
                            If (rbtypBHND1 Is Nothing) Then
                                Convertlog.Log.Wm(EncodedStringTable.DecodeText198())
                                GoTo Lx
                            End If
                            curves.Clear()
                            ' Each point j is joined to the next point, and the last point back to
                            ' point 1, which closes the loop. With PointNum 4 the segments are
                            ' 1-2, 2-3, 3-4 and 4-1. Every coordinate is converted and shifted by
                            ' the Revit origin.
                            For j = 1 To SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).PointNum
                                If j = SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).PointNum Then
                                    n = 1
                                Else
                                    n = j + 1
                                End If
                                sx = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(j).X) + RevitData.RevitOriginX
                                sy = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(j).Y) + RevitData.RevitOriginY
                                sz = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(j).Z) + RevitData.RevitOriginZ
                                ex = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(n).X) + RevitData.RevitOriginX
                                ey = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(n).Y) + RevitData.RevitOriginY
                                ez = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(n).Z) + RevitData.RevitOriginZ
                                start = New XYZ(sx, sy, sz)
                                en = New XYZ(ex, ey, ez)
                                ' Line.CreateBound throws when two consecutive points coincide or
                                ' are too close together. The flag then skips rebar creation for
                                ' this block without any log entry, and processing moves on to the
                                ' next block.
                                Try
                                    Dim ln As Line = Line.CreateBound(start, en)
                                    curves.Add(ln)
                                Catch
                                    m_fg = True
                                    Exit For
                                End Try
                            Next
                            If Not m_fg Then
                                Try
                                    ' A Nothing result or any exception logs the failure and
                                    ' returns False, abandoning the remaining blocks. The
                                    ' exception path also logs the curve list together with the
                                    ' column's Fgo text and the host id.
                                    Dim rb As Rebar = CreateRebarFromCurves(rebartyp, e, rbtyp, rbtypBHND1, vect, curves, J1orent, J2orent, RebarStyle.StirrupTie)
                                    If (rb Is Nothing) Then
                                        Convertlog.Log.Wm(EncodedStringTable.DecodeText199())
                                        GoTo Lx
                                    End If
                                    Convertlog.Log.Wm(EncodedStringTable.DecodeText205() & rb.Name)
                                    ' SetLayoutAsNumberWithSpacing gives hoopnum bar positions
                                    ' spaced pit apart, on the normal side, with both the first
                                    ' and last bars included. For HoopNum 5 this gives five hoops;
                                    ' a HoopNum of 1 keeps the single bar.
                                    If hoopnum > 1 Then
                                        rb.GetShapeDrivenAccessor().SetLayoutAsNumberWithSpacing(CInt(hoopnum), pit, True, True, True)
                                    End If
                                Catch exc As Exception
                                    Convertlog.Log.Wm(EncodedStringTable.DecodeText199())
                                    Convertlog.Log.Wm(BuildCurveListLabel(curves, doc, ss1, e.Id.ToString()))
                                    GoTo Lx
                                End Try
                            End If
                        Next
                    End If
                End If
            Next

            ' Panel blocks follow the obi path with three differences. They pass no material name
            ' and have no span test. A missing bar type returns False, and the normal keeps only
            ' the Z component of the column axis.
            panelblocknum = SIRCADdata.Detail3DArrayNew_Col(c).PanelBlockN
            For tt = 1 To panelblocknum
                hoopnum = SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopNum
                pit = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).Pit)
                If (SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).Hoop = "") Then
                    SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).Hoop = EncodedStringTable.DecodeDefaultHoop()
                End If
                hoop = CDbl(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).Hoop)
                hoopmarkstr = SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopMark
                mn = ""

                ' Unlike obi blocks, a Panel block is filtered only on size and mark, so even a
                ' very short block is attempted.
                If (hoop > 0 And hoopmarkstr <> "") Then
                    rebartyp = Nothing
                    m_fg = False
                    rebartyp = FindOrCreateBarType(doc, hoop, hoopmarkstr, 0, mn, 0)
                    If (rebartyp Is Nothing) Then
                        Convertlog.Log.Wm(EncodedStringTable.DecodeText188() & hoopmarkstr & MyboxLib.NoSpc(CStr(hoop)))
                        GoTo Lx
                    End If

                    If (hoopnum > 0) Then
                        For i = 1 To 1
                            curves = New List(Of Curve)
                            J1orent = RebarHookOrientation.Left
                            J2orent = RebarHookOrientation.Left
                            col_rol_x = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.X
                            col_rol_y = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Y
                            sir_z = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(1).Z) + RevitData.RevitOriginZ
                            hx1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.X - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.X
                            hy1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.Y - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Y
                            hz1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.Z - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Z
                            pt = New XYZ(col_rol_x, col_rol_y, sir_z)
                            ' Using only hz1 keeps the hoop normal vertical even when the column
                            ' axis is sloped.
                            vect = New XYZ(0, 0, hz1)
                            sstr = EncodedStringTable.DecodeText197()
                            colxdif = 6
                            rbtyp = FindOrCreateHookType(doc, sstr, hoop, colxdif, 1)
                            If (rbtyp Is Nothing) Then
                                Convertlog.Log.Wm(EncodedStringTable.DecodeText198())
                                GoTo Lx
                            End If
                            rbtypBHND1 = FindOrCreateHookType(doc, sstr, hoop, colxdif, 1)
                            If (rbtypBHND1 Is Nothing) Then
                                Convertlog.Log.Wm(EncodedStringTable.DecodeText198())
                                GoTo Lx
                            End If
                            curves.Clear()
                            ' Closes the hoop the same way as the obi loop: the final point wraps
                            ' back to point 1.
                            For j = 1 To SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).PointNum
                                If j = SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).PointNum Then
                                    n = 1
                                Else
                                    n = j + 1
                                End If
                                sx = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(j).X) + RevitData.RevitOriginX
                                sy = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(j).Y) + RevitData.RevitOriginY
                                sz = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(j).Z) + RevitData.RevitOriginZ
                                ex = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(n).X) + RevitData.RevitOriginX
                                ey = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(n).Y) + RevitData.RevitOriginY
                                ez = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(n).Z) + RevitData.RevitOriginZ
                                start = New XYZ(sx, sy, sz)
                                en = New XYZ(ex, ey, ez)
                                Try
                                    Dim ln As Line = Line.CreateBound(start, en)
                                    curves.Add(ln)
                                Catch
                                    m_fg = True
                                    Exit For
                                End Try
                            Next
                            If Not m_fg Then
                                Try
                                    ' A failure here uses the Panel-specific message but otherwise
                                    ' follows the obi path: log, add curve details on exception,
                                    ' and return False.
                                    Dim rb As Rebar = CreateRebarFromCurves(rebartyp, e, rbtyp, rbtypBHND1, vect, curves, J1orent, J2orent, RebarStyle.StirrupTie)
                                    If (rb Is Nothing) Then
                                        Convertlog.Log.Wm(EncodedStringTable.DecodeText201())
                                        GoTo Lx
                                    End If
                                    Convertlog.Log.Wm(EncodedStringTable.DecodeText206() & rb.Name)
                                    ' Same layout rule as for obi blocks: for HoopNum 3 and a
                                    ' converted pitch p, three hoops result, spaced p apart.
                                    If hoopnum > 1 Then
                                        rb.GetShapeDrivenAccessor().SetLayoutAsNumberWithSpacing(CInt(hoopnum), pit, True, True, True)
                                    End If
                                Catch exc As Exception
                                    Convertlog.Log.Wm(EncodedStringTable.DecodeText201())
                                    Convertlog.Log.Wm(BuildCurveListLabel(curves, doc, ss1, e.Id.ToString()))
                                    GoTo Lx
                                End Try
                            End If
                        Next
                    End If
                End If
            Next
        Else
            ' Without the sumup flag, each stored hoop from HoopData(1) through HoopData(HoopNum)
            ' becomes its own rebar. The pitch is not read here, because the stored points already
            ' place each hoop.
            For obidingnum = 1 To obiabaranum
                hoopnum = SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopNum
                If (SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Hoop = "") Then
                    SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Hoop = EncodedStringTable.DecodeDefaultHoop()
                End If
                hoop = CDbl(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Hoop)
                hoopmarkstr = SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopMark
                mn = SIRCADReadHAI.GetRebarName(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).Mate)
                If SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).OrgData.Length > 0 Then
                    sd1 = (SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).OrgData(8).Z - SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).OrgData(1).Z)
                Else
                    sd1 = 0
                End If
                If (hoop > 0 And hoopmarkstr <> "" And sd1 > 50) Then
                    rebartyp = Nothing
                    ' Unlike in the sumup branch, a missing bar type here returns False.
                    rebartyp = FindOrCreateBarType(doc, hoop, hoopmarkstr, 0, mn, 0)
                    If (rebartyp Is Nothing) Then
                        Convertlog.Log.Wm(EncodedStringTable.DecodeText188() & hoopmarkstr & MyboxLib.NoSpc(CStr(hoop)))
                        GoTo Lx
                    End If
                    ' CInt(hoopnum) bounds the loop, so a HoopNum of 0 creates nothing for the
                    ' block; HoopData must hold at least HoopNum entries.
                    For i = 1 To CInt(hoopnum)
                        GuageLbl2.Text = EncodedStringTable.DecodeText196() & i.ToString & EncodedStringTable.DecodeAt3476Len2() & hoopnum.ToString
                        GuageLbl2.Refresh()
                        Application.DoEvents()
                        ' The flag is reset for each hoop, so one bad hoop does not suppress the
                        ' hoops after it.
                        m_fg = False
                        curves = New List(Of Curve)
                        J1orent = RebarHookOrientation.Left
                        J2orent = RebarHookOrientation.Left
                        col_rol_x = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.X
                        col_rol_y = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Y
                        sir_z = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(1).Z) + RevitData.RevitOriginZ
                        hx1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.X - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.X
                        hy1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.Y - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Y
                        hz1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.Z - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Z
                        pt = New XYZ(col_rol_x, col_rol_y, sir_z)
                        vect = New XYZ(hx1, hy1, hz1)
                        sstr = EncodedStringTable.DecodeText197()
                        colxdif = 6
                        rbtyp = FindOrCreateHookType(doc, sstr, hoop, colxdif, 1)
                        If (rbtyp Is Nothing) Then
                            Convertlog.Log.Wm(EncodedStringTable.DecodeText198())
                            GoTo Lx
                        End If
                        rbtypBHND1 = FindOrCreateHookType(doc, sstr, hoop, colxdif, 1)
                        If (rbtypBHND1 Is Nothing) Then
                            Convertlog.Log.Wm(EncodedStringTable.DecodeText198())
                            GoTo Lx
                        End If
                        curves.Clear()
                        ' Here a failed segment sets the flag but the loop keeps going, so the
                        ' remaining segments are still added to curves before the rebar step is
                        ' skipped.
                        For j = 1 To SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).PointNum
                            If j = SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).PointNum Then
                                n = 1
                            Else
                                n = j + 1
                            End If
                            sx = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(j).X) + RevitData.RevitOriginX
                            sy = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(j).Y) + RevitData.RevitOriginY
                            sz = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(j).Z) + RevitData.RevitOriginZ
                            ex = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(n).X) + RevitData.RevitOriginX
                            ey = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(n).Y) + RevitData.RevitOriginY
                            ez = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).ObiAbara(obidingnum).HoopData(i).XYZ(n).Z) + RevitData.RevitOriginZ
                            start = New XYZ(sx, sy, sz)
                            en = New XYZ(ex, ey, ez)
                            Try
                                Dim ln As Line = Line.CreateBound(start, en)
                                curves.Add(ln)
                            Catch
                                m_fg = True
                            End Try
                        Next
                        ' When IsBusy is True, the segments are also drawn through
                        ' CreateModelLines before the flag is checked, so a hoop whose rebar is
                        ' skipped still gets its lines.
                        If IsBusy Then CreateModelLines(curves, doc)
                        If Not m_fg Then
                            Try
                                ' A Nothing result or an exception logs the failure, with curve
                                ' details on the exception path, and returns False; hoops created
                                ' earlier in this call remain.
                                Dim rb As Rebar = CreateRebarFromCurves(rebartyp, e, rbtyp, rbtypBHND1, vect, curves, J1orent, J2orent, RebarStyle.StirrupTie)
                                If (rb Is Nothing) Then
                                    Convertlog.Log.Wm(EncodedStringTable.DecodeText199())
                                    GoTo Lx
                                End If
                                Convertlog.Log.Wm(EncodedStringTable.DecodeText205() & rb.Name)
                            Catch exc As Exception
                                Convertlog.Log.Wm(EncodedStringTable.DecodeText199())
                                Convertlog.Log.Wm(BuildCurveListLabel(curves, doc, ss1, e.Id.ToString()))
                                GoTo Lx
                            End Try
                        End If
                    Next
                End If
            Next

            ' Panel hoops are handled like the obi hoops above, one rebar per stored hoop, but
            ' with an empty material name, no span test, and a vertical normal built from hz1
            ' alone.
            panelblocknum = SIRCADdata.Detail3DArrayNew_Col(c).PanelBlockN
            For tt = 1 To panelblocknum
                hoopnum = SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopNum
                If (SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).Hoop = "") Then
                    SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).Hoop = EncodedStringTable.DecodeDefaultHoop()
                End If
                hoop = CDbl(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).Hoop)
                hoopmarkstr = SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopMark
                mn = ""

                If (hoop > 0 And hoopmarkstr <> "") Then
                    rebartyp = Nothing
                    rebartyp = FindOrCreateBarType(doc, hoop, hoopmarkstr, 0, mn, 0)
                    If (rebartyp Is Nothing) Then
                        Convertlog.Log.Wm(EncodedStringTable.DecodeText188() & hoopmarkstr & MyboxLib.NoSpc(CStr(hoop)))
                        GoTo Lx
                    End If

                    ' Each stored Panel hoop i uses its own HoopData(i) points; a HoopNum larger
                    ' than the stored count fails when indexing HoopData.
                    For i = 1 To CInt(hoopnum)
                        m_fg = False
                        curves = New List(Of Curve)
                        J1orent = RebarHookOrientation.Left
                        J2orent = RebarHookOrientation.Left
                        col_rol_x = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.X
                        col_rol_y = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Y
                        sir_z = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(1).Z) + RevitData.RevitOriginZ
                        hx1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.X - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.X
                        hy1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.Y - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Y
                        hz1 = SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos2.Z - SIRCADdata.ColInfoForRebar(rcol_id_bb).Pos1.Z
                        pt = New XYZ(col_rol_x, col_rol_y, sir_z)
                        vect = New XYZ(0, 0, hz1)
                        sstr = EncodedStringTable.DecodeText197()
                        colxdif = 6
                        rbtyp = FindOrCreateHookType(doc, sstr, hoop, colxdif, 1)
                        If (rbtyp Is Nothing) Then
                            Convertlog.Log.Wm(EncodedStringTable.DecodeText198())
                            GoTo Lx
                        End If
                        rbtypBHND1 = FindOrCreateHookType(doc, sstr, hoop, colxdif, 1)
                        If (rbtypBHND1 Is Nothing) Then
                            Convertlog.Log.Wm(EncodedStringTable.DecodeText198())
                            GoTo Lx
                        End If
                        curves.Clear()
                        For j = 1 To SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).PointNum
                            If j = SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).PointNum Then
                                n = 1
                            Else
                                n = j + 1
                            End If
                            sx = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(j).X) + RevitData.RevitOriginX
                            sy = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(j).Y) + RevitData.RevitOriginY
                            sz = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(j).Z) + RevitData.RevitOriginZ
                            ex = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(n).X) + RevitData.RevitOriginX
                            ey = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(n).Y) + RevitData.RevitOriginY
                            ez = ConvertTool.mm2inch(SIRCADdata.Detail3DArrayNew_Col(c).Panel(tt).HoopData(i).XYZ(n).Z) + RevitData.RevitOriginZ
                            start = New XYZ(sx, sy, sz)
                            en = New XYZ(ex, ey, ez)
                            Try
                                Dim ln As Line = Line.CreateBound(start, en)
                                curves.Add(ln)
                            Catch
                                m_fg = True
                                ' Here a failed segment stops building the loop at once, so curves
                                ' holds only the segments made before the failure.
                                Exit For
                            End Try
                        Next
                        ' The partial or complete segment list is drawn when IsBusy is True, just
                        ' as in the obi loop, before the flag decides whether a rebar is made.
                        If IsBusy Then CreateModelLines(curves, doc)
                        If Not m_fg Then
                            Try
                                ' Creation failures end the whole call with False, so Panel hoops
                                ' after the failing one are never attempted.
                                Dim rb As Rebar = CreateRebarFromCurves(rebartyp, e, rbtyp, rbtypBHND1, vect, curves, J1orent, J2orent, RebarStyle.StirrupTie)
                                If (rb Is Nothing) Then
                                    Convertlog.Log.Wm(EncodedStringTable.DecodeText201())
                                    GoTo Lx
                                End If
                                Convertlog.Log.Wm(EncodedStringTable.DecodeText206() & rb.Name)
                            Catch exc As Exception
                                Convertlog.Log.Wm(EncodedStringTable.DecodeText201())
                                Convertlog.Log.Wm(BuildCurveListLabel(curves, doc, ss1, e.Id.ToString()))
                                GoTo Lx
                            End Try
                        End If
                    Next
                End If
            Next
        End If
        ' Reached only when every block has finished without a jump to Lx.
        sts = True
' Lx is the single exit; every failure path arrives here with sts still False.
Lx:
        Return sts

    End Function
End Class
