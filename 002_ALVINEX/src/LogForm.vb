''' <summary>
''' Shows the current log in a text box, titles the window by the log kind in _kind, and lets the
''' user save the text to a file or close the window. Load puts a marker string in Tag and fills the
''' box. The first Activated event then clears that marker and brings the form to the front. The
''' close button acts only once the marker is gone, and while Running is true, both the button and
''' the window's own close request are blocked.
''' </summary>
Public Class LogForm
    ''' <summary>
    ''' 로그의 종류를 나타내는 정수형열거체
    ''' </summary>
    Friend Enum KindEnum As Integer
        MappingCheck = 0
        AtusaCheck = 1
        Log = 2
    End Enum

    ''' <summary>
    ''' 스레드 실행 중＜TRUE＞
    ''' </summary>
    Dim Running As Boolean = False
    ''' <summary>
    ''' 로그의 종류
    ''' </summary>
    Friend _kind As LogForm.KindEnum = KindEnum.Log

    ''' <summary>
    ''' 폼이 활성화되면 발생하는 이벤트
    ''' </summary>
    Private Sub LogForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Tag matches the marker only between Load and the first activation, so this runs once;
        ' clearing Tag is what lets Button3 close the form afterwards.
        If Me.Tag.ToString = Global.App.Resources.EncodedStringTable.DecodeText008() Then        '' イベントハンドリング中？
            Me.Tag = ""
            Me.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' 날아가는 것을 막는다.
    ''' </summary>
    Private Sub LogForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Running Then
            ' Cancelling here also stops Me.Close from Button3, so the window stays open for any
            ' close request while Running is set.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' 폼 로드 이벤트
    ''' </summary>
    Private Sub LogForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        '-------------------------------------------------------------
        '---------- 로그 종류에 따라 창 제목 변경----------
        '-------------------------------------------------------------
        Me.Tag = Global.App.Resources.EncodedStringTable.DecodeText008()        '' イベントハンドリング開始
        ' For KindEnum.Log, Button3 keeps its designer caption; only the two check kinds relabel
        ' it.
        Select Case _kind
            Case LogForm.KindEnum.MappingCheck
                Me.Text = Commons.YearFolderName & My.Resources.LogForm_mappingcheck
                Me.Button3.Text = My.Resources.LogForm_save
            Case LogForm.KindEnum.AtusaCheck
                Me.Text = Commons.YearFolderName & My.Resources.LogForm_atusacheck
                Me.Button3.Text = My.Resources.LogForm_save
            Case LogForm.KindEnum.Log
                Me.Text = Commons.YearFolderName & My.Resources.LogForm_log
        End Select

        ApplyLog()
        ' AppendText leaves the caret at the end, so it is moved back to the start.
        Tbox.SelectionStart = 0
        Running = False
    End Sub

    ''' <summary>
    ''' 저장버튼 클릭
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Static keeps the flag across clicks, so repeat clicks are dropped while the dialog or
        ' the write is in progress; the outer Finally resets it even if the write throws.
        Static Busy As Boolean
        If Busy Then Exit Sub
        Busy = True
        Try
        If SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim FileName As String = SaveDlg.FileName
            If FileName <> "" Then
                If (My.Computer.FileSystem.FileExists(FileName)) Then
                    ' An existing file goes to the recycle bin first, so the output is written to
                    ' a fresh file.
                    My.Computer.FileSystem.DeleteFile(FileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                End If
                Dim txt() As String = Tbox.Lines
                Dim nFileNo As Integer = FreeFile()
                FileOpen(nFileNo, FileName, OpenMode.Output)
                Try
                Dim anIndex As Long
                For anIndex = 0 To UBound(txt)
                    ' PrintLine ends each entry with a line break, giving one file line per text
                    ' box line.
                    PrintLine(nFileNo, txt(anIndex))
                Next
                Finally
                FileClose(nFileNo)
                End Try
            End If
        End If
        Finally
        Busy = False
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Static Busy As Boolean
        If Busy Then Exit Sub
        Busy = True
        MsgBox(My.Resources.LogForm_error_1, MsgBoxStyle.Information)
        Busy = False
    End Sub

    ''' <summary>
    ''' 취소 버튼
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Static Busy As Boolean
        If Busy Then Exit Sub
        Busy = True
        ' The form can close only after Activated has cleared the marker and while Running is
        ' false.
        If Me.Tag.ToString() <> Global.App.Resources.EncodedStringTable.DecodeText008() Then        '' イベントハンドリング中？
            If Not Running Then
                Me.Close()
            End If
        End If
        Busy = False
    End Sub

    ''' <summary>
    ''' 로그를 화면에 세팅
    ''' </summary>
    Private Sub ApplyLog()
        ' Clear and ClearUndo run first so the box holds only this log, and undo cannot bring back
        ' earlier text.
        Tbox.Clear()                    '' 화면을 클리어한다.
        Tbox.ClearUndo()
        Tbox.AppendText(String.Join(Global.App.Resources.EncodedStringTable.DecodeText213(), Convertlog.Log.LogItem))   '' 로그내용을 화면에 표시한다.
        '  logitemを空にしない
    End Sub

End Class
