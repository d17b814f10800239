' Runs the data-loading pass as a modal progress form: Load puts a marker into Tag, and the first
' Activated event that sees it runs ReadData once, then closes the form with OK or Abort. ReadData
' drives the stages in a fixed order: span data, ReadSTA, ReadHAI, ReadPoly and, when
' SIRCADdata.ConvRebar is set, ReadRebarPolyData. It stops at the first stage that returns False.
' Tag doubles as a busy flag that FormClosing checks, so the form refuses to close while a stage
' runs. The stages fill fields of SIRCADdata rather than state on the form.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports App.Resources

Public Class ReadDataForm

    'CHECK ID:1-A
    Private Sub ReadDataForm_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated
        ' result starts from the current DialogResult, so an activation that no longer finds the
        ' marker in Tag closes the form with whatever result it already holds, which is Abort from
        ' Load unless it has been changed.
        Dim result As System.Windows.Forms.DialogResult = DialogResult
        'CHECK ID:1-B
        If (Tag.ToString() = EncodedStringTable.DecodeText008()) Then
            ' BringToFront and Refresh paint the form before the long read starts, since that read
            ' blocks the UI thread.
            BringToFront()
            Refresh()
            'CHECK ID:1-C
            Tag = "SHOWED"
            ' Minimum, Value and Maximum are zeroed in this order so Value stays inside the range
            ' while the bounds change; ReadData sets the real maximum.
            Guage.Minimum = 0
            Guage.Value = 0
            Guage.Maximum = 0
            GuageLbl.Text = ""
            'CHECK ID:1-D
            result = System.Windows.Forms.DialogResult.OK
            ' The result stays OK only when every stage succeeds. Any failure, including a
            ' caught exception, yields Abort.
            If ReadData() = False Then
                result = System.Windows.Forms.DialogResult.Abort
            End If
        End If
        ' This runs on every activation, so Tag is cleared before the result is set and Close;
        ' otherwise FormClosing would cancel the close (and Mono would clear the result).
        GuageLbl.Text = ""
        Tag = "" : DialogResult = result : Me.Close()
    End Sub

    'CHECK ID:2-A
    Private Sub ReadDataForm_Closing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'CHECK ID:2-B
        If Tag.ToString() <> "" Then eventArgs.Cancel = True
    End Sub

    'CHECK ID:3-A
    Private Sub ReadDataForm_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Load writes the marker that Activated waits for; while Tag is non-empty, FormClosing
        ' cancels every close until Activated clears it.
        Tag = EncodedStringTable.DecodeText008()
        Text = Commons.YearFolderName
        GuageLbl.Text = ""
        Guage.Minimum = 0
        Guage.Value = 0
        Guage.Maximum = 0
        Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks
        ' Abort is the starting result; Activated overwrites it just before it closes the form.
        DialogResult = System.Windows.Forms.DialogResult.Abort

    End Sub

    'CHECK ID:4-A
    Private Function ReadData() As Boolean

        Guage.Minimum = 0
        Guage.Value = 0
        ' The range comes from the upper bound of SIRCADdata.BasicGrid.Zpos. No stage reports
        ' partial progress, so after each stage Value jumps straight to Maximum. For example, with
        ' Zpos(0 To 4) the bar goes from 0 to 4 once the span data is read.
        Guage.Maximum = UBound(SIRCADdata.BasicGrid.Zpos)
        Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks
        Dim ElemCnt As Integer
        ElemCnt = 0
        Try
            'CHECK ID:4-B
            ReadData = False
            ' Do ... Loop While False runs the body exactly once and acts as a block that Exit Do
            ' can leave, so a failing stage skips every later stage and leaves ReadData False.
            Do
                ' プログレスバー設定：＜ボックスデータ＞
                GuageLbl.Text = EncodedStringTable.DecodeText003()
                ' Refresh repaints the label immediately, because the stage that follows blocks
                ' the UI thread and no paint would be processed until it returns.
                GuageLbl.Refresh()
                'CHECK ID:4-C
                If SIRCADReadKEI.ReadSpan() = False Then
                    Exit Do
                End If
                ' プログレスバー設定：＜ボックスデータ＞完了
                Guage.Value = Guage.Maximum
                Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks

                ' 作成　2011/09/12　＜主要点データ＞
                GuageLbl.Text = EncodedStringTable.DecodeText004()
                GuageLbl.Refresh()
                If ReadSTA() = False Then
                    Exit Do
                End If
                Guage.Value = Guage.Maximum
                Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks
                ' ＜主要点データ＞作成　完了

                ' 作成　2011/09/12　＜部材データ＞
                GuageLbl.Text = EncodedStringTable.DecodeText005()
                GuageLbl.Refresh()
                If ReadHAI() = False Then
                    Exit Do
                End If
                Guage.Value = Guage.Maximum
                Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks
                ' ＜部材データ＞作成　完了

                GuageLbl.Text = EncodedStringTable.DecodeText006()
                GuageLbl.Refresh()
                ' ReadPoly starts an external program and waits for it, so this stage lasts as
                ' long as that program runs.
                If ReadPoly() = False Then
                    Exit Do
                End If
                Guage.Value = Guage.Maximum
                Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks

                ' 作成　2013/07/12　＜鉄筋テーブル＞
                ReDim SIRCADdata.MaterialArray_RebarStrs(0)
                ' MaterialArray_RebarStrs is reset to one element before this check, so the rebar
                ' table from an earlier run does not survive when ConvRebar is off; when ConvRebar
                ' is on, the rebar stage starts from that one-element array.
                If SIRCADdata.ConvRebar Then
                    GuageLbl.Text = EncodedStringTable.DecodeText007()
                    GuageLbl.Refresh()
                    If ReadRebarPolyData() = False Then
                        Exit Do
                    End If
                End If

                ' The bar is filled here whether or not the rebar stage ran.
                Guage.Value = Guage.Maximum
                Guage.Style = System.Windows.Forms.ProgressBarStyle.Blocks
                ' ＜鉄筋テーブル＞作成　完了

                'CHECK ID:4-D
                ReadData = True
            Loop While False
            ' Only the normal path reaches this message; an exception jumps to Catch, and the
            ' function returns False with no message.
            If ReadData = False Then MsgBox(EncodedStringTable.DecodeText002(), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "")
        Catch ex As Exception
            Dim Msg As String
            Msg = ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the STA data group by group into paired SIRCADdata arrays, a poi array and a sta array
    ''' per call, stopping at the first checked reader that returns False. The SL, VOID, WW, BW and
    ''' KK readers are called without checking a result, so they cannot stop the sequence. The
    ''' function returns True only when the end of the block is reached, and shows a message
    ''' otherwise.
    ''' </summary>
    Private Shared Function ReadSTA() As Boolean
        Dim FuncRet As Boolean
        Dim RtnVal As Boolean
        Dim MOldCursor As Cursor
        RtnVal = False
        ' The cursor in effect on entry is saved and restored at the end, on both the success and
        ' the failure path, so a cursor change made by any reader is undone.
        MOldCursor = System.Windows.Forms.Cursor.Current

        FuncRet = False
        Do
            'CHECK ID:5-A
            If SIRCADReadSTA.Access3FFsta() = False Then Exit Do

            'CHECK ID:5-B
            If SIRCADReadSTA.Access3KUIinp() = False Then Exit Do

            'CHECK ID:5-C
            If SIRCADReadSTA.Access3RCsta(0, SIRCADdata.RCpoi, SIRCADdata.RCsta) = False Then Exit Do
            ' Access3RCsta runs with selectors 0 and 2 against the same RCpoi array; only the
            ' first argument and the target array, RCsta or FCCsta, differ between the two calls.
            If SIRCADReadSTA.Access3RCsta(2, SIRCADdata.RCpoi, SIRCADdata.FCCsta) = False Then Exit Do
            If SIRCADReadSTA.Access3RCsta(1, SIRCADdata.RPpoi, SIRCADdata.RPsta) = False Then Exit Do

            'CHECK ID:5-D
            If SIRCADReadSTA.Access3SCsta(0, SIRCADdata.SCpoi, SIRCADdata.SCsta) = False Then Exit Do
            If SIRCADReadSTA.Access3SCsta(1, SIRCADdata.SPpoi, SIRCADdata.SPsta) = False Then Exit Do

            'CHECK ID:5-E
            If SIRCADReadSTA.Access3RGsta(0, SIRCADdata.GGGpoi, SIRCADdata.GGGsta) = False Then Exit Do
            ' The RG reader runs for selectors 0 through 7 in order, each with its own poi/sta
            ' pair; the SG reader below follows the same pattern with 0 through 3.
            If SIRCADReadSTA.Access3RGsta(1, SIRCADdata.CGGpoi, SIRCADdata.CGGsta) = False Then Exit Do
            If SIRCADReadSTA.Access3RGsta(2, SIRCADdata.FGGpoi, SIRCADdata.FGGsta) = False Then Exit Do
            If SIRCADReadSTA.Access3RGsta(3, SIRCADdata.CFGpoi, SIRCADdata.CFGsta) = False Then Exit Do
            If SIRCADReadSTA.Access3RGsta(4, SIRCADdata.BBBpoi, SIRCADdata.BBBsta) = False Then Exit Do
            If SIRCADReadSTA.Access3RGsta(5, SIRCADdata.CBBpoi, SIRCADdata.CBBsta) = False Then Exit Do
            If SIRCADReadSTA.Access3RGsta(6, SIRCADdata.FBBpoi, SIRCADdata.FBBsta) = False Then Exit Do
            If SIRCADReadSTA.Access3RGsta(7, SIRCADdata.CFBpoi, SIRCADdata.CFBsta) = False Then Exit Do

            'CHECK ID:5-F
            If SIRCADReadSTA.Access3SGsta(0, SIRCADdata.SGGpoi, SIRCADdata.SGGsta) = False Then Exit Do
            If SIRCADReadSTA.Access3SGsta(1, SIRCADdata.SCGpoi, SIRCADdata.SCGsta) = False Then Exit Do
            If SIRCADReadSTA.Access3SGsta(2, SIRCADdata.SBBpoi, SIRCADdata.SBBsta) = False Then Exit Do
            If SIRCADReadSTA.Access3SGsta(3, SIRCADdata.SCBpoi, SIRCADdata.SCBsta) = False Then Exit Do

            'CHECK ID:5-G
            SIRCADReadSTA.Access3SLsta()

            'CHECK ID:5-H
            SIRCADReadSTA.Access3VOIDsta()

            'CHECK ID:5-I
            SIRCADReadSTA.Access3WWsta()

            'CHECK ID:5-J
            SIRCADReadSTA.Access3BWsta()

            'CHECK ID:5-K
            SIRCADReadSTA.Access3KKsta()

            'CHECK ID:5-L
            If SIRCADReadSTA.Access3VBRAsta(SIRCADdata.VBRApoi, SIRCADdata.VBRAsta) = False Then Exit Do

            'CHECK ID:5-M
            If SIRCADReadSTA.Access3BRACsta(SIRCADdata.BRACpoi, SIRCADdata.BRACsta) = False Then Exit Do

            'CHECK ID:5-N
            If SIRCADReadSTA.Access3YUKAsta(SIRCADdata.YUKApoi, SIRCADdata.YUKAsta) = False Then Exit Do

            'CHECK ID:5-O
            If SIRCADReadSTA.Access3KABEsta(SIRCADdata.KABEpoi, SIRCADdata.KABEsta) = False Then Exit Do

            'CHECK ID:5-P
            SIRCADdata.ColumnList = SIRCADReadSTA.ReadRecordFile(EncodedStringTable.DecodeAt15598Len12())

            'CHECK ID:5-Q
            SIRCADdata.ColumnSecondList = SIRCADReadSTA.ReadRecordFile(EncodedStringTable.DecodeText001())
            ' Reached only when no checked reader has failed.
            RtnVal = True
        Loop While False
        If RtnVal = False Then MsgBox(EncodedStringTable.DecodeText002(), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "")

        FuncRet = RtnVal
        System.Windows.Forms.Cursor.Current = MOldCursor
        ReadSTA = FuncRet

    End Function

    ''' <summary>
    ''' Resets SIRCADdata.MSParam, then runs every HAI reader in a fixed order without checking any
    ''' result. It therefore returns True unless a reader throws, and in that case ReadData's Catch
    ''' turns the exception into a failed read.
    ''' </summary>
    Private Shared Function ReadHAI() As Boolean
        Dim FuncRet As Boolean
        Dim RtnVal As Boolean
        Dim MOldCursor As Cursor
        RtnVal = False
        MOldCursor = System.Windows.Forms.Cursor.Current

        FuncRet = False
        ' MSParam is set to Nothing and then initialised, so the readers start from a freshly
        ' initialised value rather than the previous run's data.
        SIRCADdata.MSParam = Nothing
        SIRCADdata.MSParam.Init()
        'CHECK ID:6-A
        SIRCADReadHAI.Access3FFhai()

        'CHECK ID:6-B
        SIRCADReadHAI.Access3RChai()

        'CHECK ID:6-C
        SIRCADReadHAI.Access3FCChai()

        'CHECK ID:6-D
        SIRCADReadHAI.Access3SChai()

        'CHECK ID:6-E
        SIRCADReadHAI.Access3PPhai()

        'CHECK ID:6-F
        SIRCADReadHAI.Access3RGhai()

        'CHECK ID:6-F2
        SIRCADReadHAI.Access3GGThai()

        'CHECK ID:6-G
        SIRCADReadHAI.Access3SGhai()

        'CHECK ID:6-H
        SIRCADReadHAI.Access3KOBAThai()

        'CHECK ID:6-I
        SIRCADReadHAI.Access3SLABThai()

        'CHECK ID:6-J
        SIRCADReadHAI.Access3WWhai()

        'CHECK ID:6-J2
        SIRCADReadHAI.Access3XWThai()

        'CHECK ID:6-K
        SIRCADReadHAI.Access3KABEhai()

        'CHECK ID:6-L
        SIRCADReadHAI.Access3WWThai()

        'CHECK ID:6-L2
        SIRCADReadHAI.Access3VBRAhai()

        'CHECK ID:6-M
        SIRCADReadHAI.Access3VVThai()

        'CHECK ID:6-N
        SIRCADReadHAI.Access3HBRAhai()

        'CHECK ID:6-O
        SIRCADReadHAI.Access3YUKAhai()

        RtnVal = True
        FuncRet = RtnVal
        System.Windows.Forms.Cursor.Current = MOldCursor
        ReadHAI = FuncRet
    End Function

    ''' <summary>
    ''' Starts the program at DoSIRCAD.VBLnkpath with the job data path and four strength names,
    ''' waits for it to exit, then reads the polygon array through ReadPolygonArrayNew. The result
    ''' is that read's result, not the process exit code.
    ''' </summary>
    Private Shared Function ReadPoly() As Boolean
        Dim Rtn As Boolean = False
        Dim RebarStrengthName As String = EncodedStringTable.DecodeStrengthDefault()
        Dim ConcreteStrengthName As String = EncodedStringTable.DecodeStrengthDefault()
        Dim StrengthName0 As String = EncodedStringTable.DecodeStrengthDefault()
        Dim StrengthName1 As String = EncodedStringTable.DecodeStrengthDefault()

        ' Each PolyParam flag switches one name from the default to the selected value on its own.
        ' For example, with only PolyParam2 set the names are default, selected, default, default
        ' for rebar, concrete, 0 and 1.
        If ConvertSIRCADSettingData.PolyParam1 = True Then RebarStrengthName = EncodedStringTable.DecodeStrengthSelected()
        If ConvertSIRCADSettingData.PolyParam2 = True Then ConcreteStrengthName = EncodedStringTable.DecodeStrengthSelected()
        If ConvertSIRCADSettingData.PolyParam3 = True Then StrengthName0 = EncodedStringTable.DecodeStrengthSelected()
        If ConvertSIRCADSettingData.PolyParam4 = True Then StrengthName1 = EncodedStringTable.DecodeStrengthSelected()

        ' The arguments are a prefix and the job path, then the four names in rebar, concrete, 0,
        ' 1 order, each preceded by the same separator.
        Dim p As Process = Process.Start(DoSIRCAD.VBLnkpath, EncodedStringTable.DecodeAt15404Len8() & SIRCADdata.JobDataPath & EncodedStringTable.DecodeAt3476Len2() & RebarStrengthName & EncodedStringTable.DecodeAt3476Len2() & ConcreteStrengthName & EncodedStringTable.DecodeAt3476Len2() & StrengthName0 & EncodedStringTable.DecodeAt3476Len2() & StrengthName1)
        ' WaitForExit blocks until the external program ends, so the read below starts only after
        ' it has finished.
        p.WaitForExit()
        p.Close()
        p.Dispose()

        Dim FncRet As Boolean = False

        FncRet = SIRCADReadHAI.ReadPolygonArrayNew()

        Rtn = FncRet
        Return Rtn
    End Function
    ''' <summary>
    ''' Follows the same pattern as ReadPoly, passing the conversion flag and the SSC table as
    ''' arguments. The function's result is that of ReadDetailArrayNew, and the rebar material names
    ''' are fetched only when that read succeeded.
    ''' </summary>
    Private Shared Function ReadRebarPolyData() As Boolean
        Dim p As Process = System.Diagnostics.Process.Start(DoSIRCAD.VBLnkpath, EncodedStringTable.DecodeAt3470Len8() & SIRCADdata.JobDataPath & EncodedStringTable.DecodeAt3476Len2() & GlobalClass.SircadConvFlag & EncodedStringTable.DecodeAt3476Len2() & GlobalClass.SSCtable)
        p.WaitForExit()
        p.Close()
        p.Dispose()

        Dim FncRet As Boolean = False

        FncRet = SIRCADReadHAI.ReadDetailArrayNew()

        ReadRebarPolyData = FncRet

        If FncRet = True Then
            '鉄筋材料名をSIRCADから取得する
            Call SIRCADReadHAI.GetRebarMaterial()
        End If

    End Function

End Class
