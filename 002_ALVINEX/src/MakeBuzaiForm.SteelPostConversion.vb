' Converts the polygon record at index h into placed Revit family instances, checked against the
' column conversion area. It first finds the record's group and row, either by scanning the
' cumulative group counts in PPnum or, for the branch guarded by the encoded-string test, through
' ScadTool.AGhiRec. It then runs one or two passes, each computing geometry with CalculateCentroid
' and, when the span is large enough, resolving a FamilySymbol and then creating the instance with
' ApplyTypeParameters while a progress label is shown. It returns False only when symbol or
' instance creation fails.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Structure
Imports App.Resources

Partial Public Class MakeBuzaiForm
    Inherits System.Windows.Forms.Form

    Private Function ConvertPolygon2(ByRef h As Integer) As Boolean

        Dim frev As UIApplication = RevitData.RevitCommandData.Application
        Dim doc As Document = frev.ActiveUIDocument.Document

        Dim sta As String = SIRCADdata.PolygonArrayNew(h).HaiFile
        Dim ihai As Integer = SIRCADdata.PolygonArrayNew(h).HaiRec
        Dim ista As Integer = SIRCADdata.PolygonArrayNew(h).StaRec
        Dim fgoname As String = SIRCADdata.PolygonArrayNew(h).FgoName
        Dim sx As Integer = 0
        Dim sy As Integer = 0
        Dim ix As Integer = 0
        Dim iy As Integer = 0
        Dim dang As Double = 0.0
        Dim igrp_hai As Integer = 0
        Dim irec_grphai As Integer = 0
        If MyboxLib.NoSpc(sta) <> EncodedStringTable.Decode8094_16() Then

            Dim idan As Integer = 0
            Dim idan_total As Integer = 0
            Dim irec As Integer = 0
            ' ihai is a running record number across groups, and PPnum(i) is group i's count. For
            ' example, with PPnum = {3, 0, 2} and ihai = 4: group 1 covers 1..3; empty group 2
            ' gives idan = total = 3; group 3 covers 4..5. That yields igrp_hai = 3 and
            ' irec_grphai = 1. If no group matches, both indices stay 0 and element (0, 0) is read
            ' below.
            For i As Integer = 1 To UBound(SIRCADdata.PPnum)
                If SIRCADdata.PPnum(i) > 0 Then
                    idan = idan_total + 1
                Else
                    idan = idan_total
                End If
                idan_total = idan_total + SIRCADdata.PPnum(i)
                If idan <= ihai AndAlso ihai <= idan_total Then
                    igrp_hai = i
                    irec_grphai = ihai - idan + 1
                    Exit For
                End If
            Next
            SIRCADdata.SPH = SIRCADdata.PPhai(igrp_hai, irec_grphai)
            SIRCADdata.SCS = SIRCADdata.SPsta(ista)
            sx = SIRCADdata.SPH.STX
            sy = SIRCADdata.SPH.STY
        Else

            '2008.11.05 仮想サンプルの柱伏図表示切り替え(13)-------------start
            ScadTool.AGhiRec(ihai, sx, sy, ix, iy)
            ' In this branch ix stands in as the group number passed to the area check and to
            ' ResolveFamilySymbol.
            igrp_hai = ix
            '2008.11.05 仮想サンプルの柱伏図表示切り替え(13)-------------end
            SIRCADdata.SCS = SIRCADdata.SPsta(ista)

            '2008.11.05 仮想サンプルの柱伏図表示切り替え(13)-------------start
            ScadTool.AGhiRec(ihai, sx, sy, ix, iy)
            SIRCADdata.KABEH = SIRCADdata.KABEhai(sx, sy, ix, iy)

        End If

        Dim bi As Boolean = False
        If ScadTool.CheckConvertArea(sx, sy, igrp_hai, SIRCADdata.ConvAllSkeleton, DiffIndex.Column) Then
            bi = True
        End If

        ' Records outside the conversion area are skipped but still count as success, so the
        ' caller continues.
        If bi = False Then Return True

        Dim jomax As Integer = 1
        Dim jorev As Integer = 0
        ' The matching pattern pair gives two independent passes (jorev 0). Any other pattern
        ' gives a single pass (jorev 1) that merges values from both CalculateCentroid variants.
        If SIRCADdata.SCJ.JOIF = EncodedStringTable.Ώ() Then
            If SIRCADdata.SCS.Dan(1).TPat = EncodedStringTable.DecodeAt94Len2() And SIRCADdata.SCS.Dan(1).BPAT = EncodedStringTable.Ц() Then

                jorev = 0
                jomax = 2
            Else
                jorev = 1
                jomax = 1
            End If
        End If

        For jo As Integer = 1 To jomax

            Dim sx0 As Double = 0.0
            Dim sy0 As Double = 0.0
            Dim sz0 As Double = 0.0
            Dim dy0 As Double = 0.0
            Dim dy1 As Double = 0.0
            Dim dang1 As Double = 0.0
            Dim dext As Double = 0.0
            If jorev = 0 Then
                Me.CalculateCentroid(h, sx0, sy0, sz0, dy0, dy1, dang1, dext, jo)
            Else
                Dim sx_j As Double = 0.0
                Dim sy_j As Double = 0.0
                Dim sz_j As Double = 0.0
                Dim dy0_j As Double = 0.0
                Dim dy1_j As Double = 0.0
                Dim dang1_j As Double = 0.0

                ' Variant 1 supplies sy0, dy0 and dang1, while variant 2 supplies sx0, sz0 and
                ' dy1. dext keeps the value written by the second call.
                Me.CalculateCentroid(h, sx_j, sy_j, sz_j, dy0_j, dy1_j, dang1_j, dext, 1)
                sy0 = sy_j
                dy0 = dy0_j
                dang1 = dang1_j
                Me.CalculateCentroid(h, sx_j, sy_j, sz_j, dy0_j, dy1_j, dang1_j, dext, 2)
                sx0 = sx_j
                sz0 = sz_j
                dy1 = dy1_j

            End If
            Dim dx As Double = sy0 - sx0
            Dim dy As Double = dy0 - sz0
            Dim iflip As Integer = 0 ' 0 = RB反転通常, 1 = LT反転
            If Math.Abs(dx) > 0.000001 Or Math.Abs(dx) > 0.000001 Then iflip = -1
            ' A member is created only when dang1 - dy1 is at least 100. For example, 350 - 200 =
            ' 150 is created, while 350 - 280 = 70 is only logged.
            If dang1 - dy1 >= 100.0 Then

                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = EncodedStringTable.Decode16966_38()
                GuageLbl2.Refresh()
                Dim tpa As CCCS_TypeParam
                tpa = New CCCS_TypeParam
                ' DoEvents lets the label repaint before the slower family lookup runs.
                System.Windows.Forms.Application.DoEvents()
                Dim csy As FamilySymbol = Me.ResolveFamilySymbol(doc, h, igrp_hai, jo, iflip, dang, jomax, tpa, True)
                ' Returning here abandons any remaining pass, and the progress label stays
                ' visible.
                If csy Is Nothing Then Return False
                GuageLbl2.Visible = False
                GuageLbl2.Text = ""
                GuageLbl2.Refresh()
                GuageLbl2.Text = ""
                GuageLbl2.Visible = True
                GuageLbl2.Text = EncodedStringTable.Decode16610_36()
                GuageLbl2.Refresh()
                System.Windows.Forms.Application.DoEvents()
                Dim fam As FamilyInstance = Me.ApplyTypeParameters(frev, doc, csy, h, 0, 0, igrp_hai, jo, dang, jorev, jomax, jo, tpa, True)
                If fam Is Nothing Then Return False
            Else
                ' ix is still 0 here unless the AGhiRec branch ran.
                Convertlog.Log.wm(EncodedStringTable.Decode10206_28() & CStr(ix) & fgoname & EncodedStringTable.Decode1562_20())
            End If

            ' The label is hidden at the end of every pass, whether or not a member was created.
            GuageLbl2.Text = ""
            GuageLbl2.Refresh()
            GuageLbl2.Visible = False
        Next

        Return True

    End Function
End Class
