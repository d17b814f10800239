' Shows a progress dialog while rebar conversion runs against the active Revit document, one pass
' per SIRCADdata detail array. ConvertRebar is the entry point: it picks the passes from igflag
' and the Chk_ flags, and regenerates the document after each pass. Every pass reads the array
' twice. The first loop counts entries accepted by ScadTool.CheckConvertArea so the bar's Maximum
' is known, and the second loop repeats the same test and hands each accepted index to a per-entry
' routine. The passes share the form's labels and bar with the module-level SIRCADdata and
' RevitData, so RevitData.RevitCommandData must be set and the form constructed before
' ConvertRebar is called.
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MakeTekinForm
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Holds each pass's title, then the running "count, separator, total" text built from resource
    ''' strings as entries are processed.
    ''' </summary>
    Friend WithEvents GuageLbl As System.Windows.Forms.Label
    ''' <summary>
    ''' Each pass resets this bar to Minimum 0 and Maximum equal to its counted entries, and steps
    ''' Value by one per processed entry, so the last accepted entry fills it.
    ''' </summary>
    Friend WithEvents Guage As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' Shows the current girder sub-step; it is made visible before each builder call and hidden
    ''' again once that builder succeeds.
    ''' </summary>
    Friend WithEvents GuageLbl2 As System.Windows.Forms.Label

    Private Const MaxGaugeValue As Integer = 50

    Private Phase As Integer = 1
    Shared IsBusy As Boolean = False

    ''' <summary>
    ''' The passes write to Guage, GuageLbl and GuageLbl2, so these controls must exist before any
    ''' Convert method runs.
    ''' </summary>
    Public Sub New()

        ' Windows フォーム デザイナーでは、この呼び出しが必要です。
        InitializeComponent()

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GuageLbl = New System.Windows.Forms.Label
        Me.Guage = New System.Windows.Forms.ProgressBar
        Me.GuageLbl2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'GuageLbl
        '
        Me.GuageLbl.AutoSize = True
        Me.GuageLbl.Location = New System.Drawing.Point(8, 9)
        Me.GuageLbl.Name = Global.ALVINEX.My.Resources.SetupResource.GuageLbl
        Me.GuageLbl.Size = New System.Drawing.Size(51, 12)
        Me.GuageLbl.TabIndex = 1
        Me.GuageLbl.Text = Global.ALVINEX.My.Resources.SetupResource.GuageLbl_Text
        '
        'Guage
        '
        Me.Guage.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Guage.Location = New System.Drawing.Point(8, 25)
        Me.Guage.Name = Global.ALVINEX.My.Resources.SetupResource.Guage
        Me.Guage.Size = New System.Drawing.Size(346, 25)
        Me.Guage.TabIndex = 2
        '
        'GuageLbl2
        '
        Me.GuageLbl2.AutoSize = True
        Me.GuageLbl2.Location = New System.Drawing.Point(8, 57)
        Me.GuageLbl2.Name = Global.ALVINEX.My.Resources.SetupResource.GuageLbl2
        Me.GuageLbl2.Size = New System.Drawing.Size(45, 12)
        Me.GuageLbl2.TabIndex = 4
        Me.GuageLbl2.Text = Global.ALVINEX.My.Resources.SetupResource.GuageLbl2_Text
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 76)
        Me.ControlBox = False
        Me.Controls.Add(Me.GuageLbl2)
        Me.Controls.Add(Me.Guage)
        Me.Controls.Add(Me.GuageLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.ALVINEX.My.Resources.SetupResource.Form3_
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.ALVINEX.My.Resources.SetupResource.Form3_Text
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' igflag 1 selects the Col and Gir passes and igflag 2 selects the Kis/Kui pass; any other
    ''' value runs none of them but still regenerates three times and returns True. Every path
    ''' returns True, including an early return when ConvRebar is False, and the passes' own results
    ''' do not change it.
    ''' </summary>
    Private Function ConvertRebar(ByVal igflag As Integer) As Boolean
        'モデル図作成(Rib)
        ConvertRebar = False

        Dim myFlag As Boolean

        ' Comes from the active UI document, so a document must be open in the session held by
        ' RevitData.
        Dim uidoc As Autodesk.Revit.DB.Document = RevitData.RevitCommandData.Application.ActiveUIDocument.Document

        If RevitData.RevitType = 2 Then ' Revit時
            'レビット着色
            If SIRCADdata.ConvRebar = False Then
                Return True
            End If
            ' The column pass runs when either Chk_RebarCol or Chk_RebarObi is set, even if the
            ' other one is clear.
            If igflag = 1 And (SIRCADdata.Chk_RebarCol Or SIRCADdata.Chk_RebarObi) Then myFlag = ConvertColumns()
            ' Regenerate runs after each pass whether or not that pass ran, so the document model
            ' is refreshed before the next pass adds more rebar.
            uidoc.Regenerate()
            ' Any one of the four girder-related flags is enough to start the girder pass;
            ' ConvertGirderAt then checks the flags again for each sub-step.
            If igflag = 1 And (SIRCADdata.Chk_RebarGir Or SIRCADdata.Chk_RebarAba Or SIRCADdata.Chk_RebarH_G Or SIRCADdata.Chk_RebarH_A) Then myFlag = ConvertGirders()
            uidoc.Regenerate()
            If igflag = 2 And (SIRCADdata.Chk_RebarKis Or SIRCADdata.Chk_RebarKui) Then myFlag = ConvertKisRebar()
            uidoc.Regenerate()

            ' myFlg is always True here, so the RevitType 2 branch always jumps to the label; the
            ' assignment on the next line outside the If is reached only when RevitType is not 2.
            Dim myFlg As Boolean = True
            If myFlg Then
                ConvertRebar = True
                GoTo EndMakeRib
            End If
        End If

        ConvertRebar = True
EndMakeRib:

    End Function

    ''' <summary>
    ''' Processes column entries in two loops, and an entry is accepted on its start point alone,
    ''' checked as DiffIndex.Column against ConvAllRebar.
    ''' </summary>
    Private Function ConvertColumns() As Boolean
        '構架鉄筋Col
        ConvertColumns = False

        Dim cnt As Long = 1
        Dim EndCnt As Long
        EndCnt = SIRCADdata.Detail3DArrayNewNum_Col
        Dim StTime As Date
        StTime = Now
        Dim Guagecnt As Integer = 0
        Dim CheckFlag As Boolean = False

        Dim uidoc As Autodesk.Revit.DB.Document = RevitData.RevitCommandData.Application.ActiveUIDocument.Document

        'ガイダンス
        GuageLbl.Text = My.Resources.SizeErecting
        GuageLbl.Refresh()

        '柱鉄筋着色
        Convertlog.Log.wm(My.Resources.SetupColorin)
        ' Busy-waits for one second while calling DoEvents, so the new label text is painted and
        ' the window stays responsive before the heavy loop starts.
        StTime = Now
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until DateTime.Compare(Now, DateAdd(DateInterval.Second, 1, StTime)) > 0

        '対象数算出
        Dim myCnt As Long = 0
        ' This loop only counts, and the second loop must apply the identical test so that
        ' Guagecnt ends equal to myCnt; with myCnt 0 the bar stays empty and nothing is processed.
        For cnt = 1 To EndCnt Step 1
            Dim Sx As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).StX
            Dim ex As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).EnX
            Dim sy As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).StY
            Dim ey As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).EnY
            Dim sz As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).StZ
            Dim ez As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).EnZ

            CheckFlag = False
            ' The GoTo lands on the very next statement, so the flow is the same as falling
            ' through.
            If ScadTool.CheckConvertArea(Sx, sy, sz, SIRCADdata.ConvAllRebar, MakeBuzaiForm.DiffIndex.Column) Then CheckFlag = True : GoTo check1

check1:
            If CheckFlag = True Then myCnt = myCnt + 1
        Next cnt

        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = myCnt
        Guage.Style = ProgressBarStyle.Blocks
        Guagecnt = 0

        '対象数分ループ
        For cnt = 1 To EndCnt Step 1
            Dim Sx As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).StX
            Dim ex As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).EnX
            Dim sy As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).StY
            Dim ey As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).EnY
            Dim sz As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).StZ
            Dim ez As Integer = SIRCADdata.Detail3DArrayNew_Col(cnt).EnZ

            CheckFlag = False
            If ScadTool.CheckConvertArea(Sx, sy, sz, SIRCADdata.ConvAllRebar, MakeBuzaiForm.DiffIndex.Column) Then CheckFlag = True : GoTo check2

check2:
            If CheckFlag = True Then
                Guagecnt = Guagecnt + 1
                Guage.Value = Guagecnt
                Guage.Refresh()
                GuageLbl.Text = My.Resources.Colorin & Guagecnt & My.Resources.SirusiData1 & myCnt
                GuageLbl.Refresh()
                ' Messages are pumped only when more than three seconds have passed since StTime,
                ' which is then reset. For example, with StTime at 0 s and entries finishing at 2
                ' s and 4 s, only the 4 s entry calls DoEvents.
                If DateTime.Compare(Now, DateAdd(DateInterval.Second, 3, StTime)) > 0 Then
                    System.Windows.Forms.Application.DoEvents()
                    StTime = Now
                End If
                ' Receives the 1-based array index, not the coordinates, and reads the entry
                ' itself.
                ProcessColumnRebar(cnt)
            End If

        Next cnt

        ConvertColumns = True

    End Function

    ''' <summary>
    ''' Same two-loop pattern for girders, but an entry is accepted if any grid point between its
    ''' start and end X and Y, at the start Z, passes the Girder check.
    ''' </summary>
    Private Function ConvertGirders() As Boolean
        '構架鉄筋Gir
        ConvertGirders = False

        Dim cnt As Long = 1
        Dim EndCnt As Long
        EndCnt = SIRCADdata.Detail3DArrayNewNum_Gir
        Dim StTime As Date
        StTime = Now
        Dim Guagecnt As Integer = 0
        Dim CheckFlag As Boolean = False
        Dim i As Integer = 0, j As Integer = 0, k As Integer = 0

        'ガイダンス
        GuageLbl.Text = My.Resources.SizeBeam
        GuageLbl.Refresh()

        '梁鉄筋着色
        Convertlog.Log.wm(My.Resources.SetupColorin)
        StTime = Now
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until DateTime.Compare(Now, DateAdd(DateInterval.Second, 1, StTime)) > 0

        '対象数算出
        Dim myCnt As Long = 0
        For cnt = 1 To EndCnt Step 1
            Dim Sx As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).StX
            Dim ex As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).EnX
            Dim sy As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).StY
            Dim ey As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).EnY
            Dim sz As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).StZ
            Dim ez As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).EnZ

            CheckFlag = False
            k = sz
            ' Min/Max lets start and end be stored in either order. For example, Sx=5, ex=3,
            ' sy=ey=2 checks (3,2), (4,2) and (5,2) at k=sz, and the two Exit For statements stop
            ' both loops at the first accepted point.
            For i = Math.Min(Sx, ex) To Math.Max(Sx, ex)
                For j = Math.Min(sy, ey) To Math.Max(sy, ey)
                    If ScadTool.CheckConvertArea(i, j, k, SIRCADdata.ConvAllRebar, MakeBuzaiForm.DiffIndex.Girder) Then CheckFlag = True
                    If CheckFlag = True Then Exit For
                Next
                If CheckFlag = True Then Exit For
            Next

check1:
            If CheckFlag = True Then myCnt = myCnt + 1
        Next cnt

        '梁着色
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = myCnt
        Guage.Style = ProgressBarStyle.Blocks
        Guagecnt = 0

        '対象数分ループ
        For cnt = 1 To EndCnt Step 1
            Dim Sx As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).StX
            Dim ex As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).EnX
            Dim sy As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).StY
            Dim ey As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).EnY
            Dim sz As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).StZ
            Dim ez As Integer = SIRCADdata.Detail3DArrayNew_Gir(cnt).EnZ

            CheckFlag = False
            k = sz
            ' Repeats the first loop's rectangle scan exactly, so the processed count matches the
            ' Maximum set above.
            For i = Math.Min(Sx, ex) To Math.Max(Sx, ex)
                For j = Math.Min(sy, ey) To Math.Max(sy, ey)
                    If ScadTool.CheckConvertArea(i, j, k, SIRCADdata.ConvAllRebar, MakeBuzaiForm.DiffIndex.Girder) Then CheckFlag = True
                    If CheckFlag = True Then Exit For
                Next
                If CheckFlag = True Then Exit For
            Next

check2:
            If CheckFlag = True Then
                Guagecnt = Guagecnt + 1
                Guage.Value = Guagecnt
                Guage.Refresh()
                GuageLbl.Text = My.Resources.BeamColorin & Guagecnt & My.Resources.SirusiData1 & myCnt
                GuageLbl.Refresh()
                If DateTime.Compare(Now, DateAdd(DateInterval.Second, 3, StTime)) > 0 Then
                    System.Windows.Forms.Application.DoEvents()
                    StTime = Now
                End If
                ' The Boolean result of ConvertGirderAt does not affect this loop, so a failed
                ' entry still counts toward the bar.
                ConvertGirderAt(cnt)
            End If

        Next cnt

        ConvertGirders = True

    End Function

    ''' <summary>
    ''' Runs a Kis sub-pass and then a Kui sub-pass, each gated by its own Chk_ flag and each with
    ''' its own count, bar reset and one-second wait. Entries are tested at their Hx, Hy, Hz point
    ''' with DiffIndex.Column.
    ''' </summary>
    Private Function ConvertKisRebar() As Boolean
        '構架鉄筋Kis
        ConvertKisRebar = False

        Dim cnt As Long = 1
        Dim EndCnt As Long
        EndCnt = SIRCADdata.Detail3DArrayNewNum_Kis
        Dim StTime As Date
        StTime = Now
        Dim Guagecnt As Integer = 0
        Dim CheckFlag As Boolean = False
        Dim i As Integer = 0, j As Integer = 0, k As Integer = 0

        'ガイダンス
        GuageLbl.Text = My.Resources.BukararebarColorin
        GuageLbl.Refresh()

        '着色
        Convertlog.Log.wm(My.Resources.SetupColorin)
        StTime = Now
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until DateTime.Compare(Now, DateAdd(DateInterval.Second, 1, StTime)) > 0

        '対象数算出
        Dim myCnt As Long = 0
        ' When Chk_RebarKis is clear, control jumps to the Kui section, and the bar keeps whatever
        ' state the previous pass left it in.
        If SIRCADdata.Chk_RebarKis = False Then GoTo KuiCheck
        For cnt = 1 To EndCnt Step 1
            CheckFlag = False
            If ScadTool.CheckConvertArea(SIRCADdata.Detail3DArrayNew_Kis(cnt).Hx, SIRCADdata.Detail3DArrayNew_Kis(cnt).Hy, SIRCADdata.Detail3DArrayNew_Kis(cnt).Hz, SIRCADdata.ConvAllRebar, MakeBuzaiForm.DiffIndex.Column) Then CheckFlag = True

check1:
            If CheckFlag = True Then myCnt = myCnt + 1

        Next cnt

        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = myCnt
        Guage.Style = ProgressBarStyle.Blocks
        Guagecnt = 0

        '対象数分ループ
        For cnt = 1 To EndCnt Step 1
            CheckFlag = False
            If ScadTool.CheckConvertArea(SIRCADdata.Detail3DArrayNew_Kis(cnt).Hx, SIRCADdata.Detail3DArrayNew_Kis(cnt).Hy, SIRCADdata.Detail3DArrayNew_Kis(cnt).Hz, SIRCADdata.ConvAllRebar, MakeBuzaiForm.DiffIndex.Column) Then CheckFlag = True

check2:
            If CheckFlag = True Then
                Guagecnt = Guagecnt + 1
                Guage.Value = Guagecnt
                Guage.Refresh()
                GuageLbl.Text = My.Resources.BukararebarKis & Guagecnt & My.Resources.SirusiData1 & myCnt
                GuageLbl.Refresh()
                If DateTime.Compare(Now, DateAdd(DateInterval.Second, 3, StTime)) > 0 Then
                    System.Windows.Forms.Application.DoEvents()
                    StTime = Now
                End If
                PlaceKisRebars(cnt)
            End If
        Next cnt
' Resets the counters and repeats the guidance and wait, so the Kui sub-pass starts with a fresh
' bar even after the Kis sub-pass has run.
KuiCheck:
        ' When Chk_RebarKui is clear, control goes straight to the final assignment and the method
        ' returns True.
        If SIRCADdata.Chk_RebarKui = False Then GoTo NextCheck
        cnt = 1
        EndCnt = SIRCADdata.Detail3DArrayNewNum_Kui
        StTime = Now
        Guagecnt = 0
        CheckFlag = False
        i = 0
        j = 0
        k = 0

        'ガイダンス
        GuageLbl.Text = My.Resources.BukararebarColorin
        GuageLbl.Refresh()

        Convertlog.Log.wm(My.Resources.SetupColorin)
        StTime = Now
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until DateTime.Compare(Now, DateAdd(DateInterval.Second, 1, StTime)) > 0

        '対象数算出
        myCnt = 0
        For cnt = 1 To EndCnt Step 1
            CheckFlag = False
            If ScadTool.CheckConvertArea(SIRCADdata.Detail3DArrayNew_Kui(cnt).Hx, SIRCADdata.Detail3DArrayNew_Kui(cnt).Hy, SIRCADdata.Detail3DArrayNew_Kui(cnt).Hz, SIRCADdata.ConvAllRebar, MakeBuzaiForm.DiffIndex.Column) Then CheckFlag = True

check3:
            If CheckFlag = True Then myCnt = myCnt + 1
        Next cnt

        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = myCnt
        Guage.Style = ProgressBarStyle.Blocks
        Guagecnt = 0

        '対象数分ループ
        For cnt = 1 To EndCnt Step 1
            CheckFlag = False
            If ScadTool.CheckConvertArea(SIRCADdata.Detail3DArrayNew_Kui(cnt).Hx, SIRCADdata.Detail3DArrayNew_Kui(cnt).Hy, SIRCADdata.Detail3DArrayNew_Kui(cnt).Hz, SIRCADdata.ConvAllRebar, MakeBuzaiForm.DiffIndex.Column) Then CheckFlag = True

check4:
            If CheckFlag = True Then
                Guagecnt = Guagecnt + 1
                Guage.Value = Guagecnt
                Guage.Refresh()
                GuageLbl.Text = My.Resources.BukararebarKui & Guagecnt & My.Resources.SirusiData1 & myCnt
                GuageLbl.Refresh()
                If DateTime.Compare(Now, DateAdd(DateInterval.Second, 3, StTime)) > 0 Then
                    System.Windows.Forms.Application.DoEvents()
                    StTime = Now
                End If
                ' Like PlaceKisRebars, this receives the 1-based index into the Kui array that was
                ' just tested.
                PlaceKuiRebars(cnt)
            End If
        Next cnt
' Both sub-passes and both skips end here, so the method always reports True.
NextCheck:
        ConvertKisRebar = True

    End Function

    ''' <summary>
    ''' Builds up to three rebar kinds for one girder entry, passing its start X, Y, Z and StO to
    ''' each builder. Entries with a nonzero Maru, or with ShukinNum of 0 or less, build nothing and
    ''' return True. If a builder returns False, control jumps to nextcnt, the method returns False,
    ''' and GuageLbl2 stays visible with that step's text.
    ''' </summary>
    Private Function ConvertGirderAt(ByVal index As Long) As Boolean
        'モデル図作成(Rib)

        ConvertGirderAt = False

        Dim myuiapp As Autodesk.Revit.UI.UIApplication = RevitData.RevitCommandData.Application
        Dim uidoc As Autodesk.Revit.DB.Document = myuiapp.ActiveUIDocument.Document

        Dim myX As Integer = 0
        Dim myY As Integer = 0
        Dim myZ As Integer = 0
        Dim myO As Integer = 0

        myX = SIRCADdata.Detail3DArrayNew_Gir(index).StX
        myY = SIRCADdata.Detail3DArrayNew_Gir(index).StY
        myZ = SIRCADdata.Detail3DArrayNew_Gir(index).StZ
        myO = SIRCADdata.Detail3DArrayNew_Gir(index).StO

        If SIRCADdata.Detail3DArrayNew_Gir(index).Maru <> 0 Then
        Else
            If SIRCADdata.Detail3DArrayNew_Gir(index).ShukinNum > 0 Then
                Dim ibltflag As Boolean

                'あばら筋生成
                'メイン梁
                If SIRCADdata.Chk_RebarGir Or SIRCADdata.Chk_RebarH_G Then
                    ' Clearing, showing, setting and refreshing the label, then calling DoEvents,
                    ' makes the sub-step name appear before the builder blocks the UI thread.
                    GuageLbl2.Text = ""
                    GuageLbl2.Visible = True
                    GuageLbl2.Text = My.Resources.AbaraRebarMGirder
                    GuageLbl2.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                    ibltflag = GirMainAbaraRebarKisnum(myuiapp, uidoc, index, myX, myY, myZ, myO)
                    If ibltflag = False Then GoTo nextcnt
                    GuageLbl2.Text = ""
                    GuageLbl2.Refresh()
                    GuageLbl2.Visible = False
                End If

                'スタッド筋生成
                'メイン梁
                If SIRCADdata.Chk_RebarGir Or SIRCADdata.Chk_RebarH_G Then
                    GuageLbl2.Text = ""
                    GuageLbl2.Visible = True
                    GuageLbl2.Text = My.Resources.StadRebarMGirder
                    GuageLbl2.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                    ibltflag = PlaceGirderRebar(myuiapp, uidoc, index, myX, myY, myZ, myO)
                    If ibltflag = False Then GoTo nextcnt
                    GuageLbl2.Text = ""
                    GuageLbl2.Refresh()
                    GuageLbl2.Visible = False
                End If

                'スパイラル筋生成
                'メイン梁
                If SIRCADdata.Chk_RebarAba Or SIRCADdata.Chk_RebarH_A Then
                    GuageLbl2.Text = ""
                    GuageLbl2.Visible = True
                    GuageLbl2.Text = My.Resources.SpiralRebarMGirder
                    GuageLbl2.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                    ibltflag = PlaceRebarForDetail(myuiapp, uidoc, index, myX, myY, myZ, myO)
                    If ibltflag = False Then GoTo nextcnt
                    GuageLbl2.Text = ""
                    GuageLbl2.Refresh()
                    GuageLbl2.Visible = False
                End If

            End If
        End If
        ' Reached only when every enabled builder returned True, or when the Maru or ShukinNum
        ' checks skipped them all.
        ConvertGirderAt = True
nextcnt:

    End Function

End Class
