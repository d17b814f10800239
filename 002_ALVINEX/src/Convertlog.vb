' Collects the text lines of a conversion run in one shared ConvertLogStructure and, when a run
' ends, asks the user whether to open LogForm. Because Log is a Shared field, calls made through
' Convertlog.Log change the stored structure itself. ResetItems or StartFunc has to run before the
' first AddItem or DisplayLog, since LogItem starts as Nothing.
Imports App.Resources

Public Class Convertlog
    Friend Structure ConvertLogStructure
        ''' <summary>
        ''' ログコレクション
        ''' </summary>
        ''' <remarks></remarks>
        Public LogItem As List(Of String)
        ''' <summary>
        ''' ログコレクションを初期化する
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub ResetItems()
            ' Replaces the list instead of clearing it, so a list reference taken earlier keeps
            ' its old lines.
            Me.LogItem = New List(Of String)
        End Sub
        ''' <summary>
        ''' ログデータを追加する
        ''' </summary>
        Friend Sub AddItem(ByVal stData As String)
            Me.LogItem.Add(stData)
        End Sub
        ''' <summary>
        ''' Starts the log of a conversion run: an empty collection, as ResetItems.
        ''' </summary>
        Friend Sub StartFunc()
            Me.LogItem = New List(Of String)
        End Sub
        ''' <summary>
        ''' Other names of AddItem used by the callers; each adds one line to LogItem.
        ''' </summary>
        Friend Sub Wm(ByVal stData As String)
            AddItem(stData)
        End Sub
        Friend Sub Add(ByVal stData As String)
            AddItem(stData)
        End Sub
        Friend Sub AddLogItem(ByVal stData As String)
            AddItem(stData)
        End Sub
        Friend Sub AddMessage(ByVal stData As String)
            AddItem(stData)
        End Sub
        Friend Sub LogWrite(ByVal stData As String)
            AddItem(stData)
        End Sub
        Friend Sub WriteLine(ByVal stData As String)
            AddItem(stData)
        End Sub
        Friend Sub WriteMessage(ByVal stData As String)
            AddItem(stData)
        End Sub
        Friend Sub WriteToLog(ByVal stData As String)
            AddItem(stData)
        End Sub
    End Structure
    Friend Shared Log As ConvertLogStructure
    Public Shared Sub DisplayLog(ByVal ConvFlag As Boolean)
        Dim Cls As String
        Cls = Commons.YearFolderName
        ' With nothing logged, no prompt is shown; ConvFlag only chooses between the question
        ' asked after a successful run and the one asked after a failure.
        If Log.LogItem.Count > 0 Then
            Dim msg As String = ""
            If (ConvFlag = True) Then
                msg = EncodedStringTable.DecodeAt23296Len48()
            Else
                msg = EncodedStringTable.DecodeAt22958Len66()
            End If
            ' Only a Yes answer opens LogForm, modally, with the year folder name as the title of
            ' the box.
            If (MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Cls) = MsgBoxResult.Yes) Then

            Dim frmLog As LogForm = New LogForm
            frmLog.ShowDialog()
            End If
        End If
    End Sub

End Class
