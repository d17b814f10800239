Partial Public Class AboutDialog

    'ボタンの間隔
    Private Const ButtonSpacing As Integer = 5

    ''' <summary>
    ''' Layout runs after InitializeComponent because it reads the sizes and positions the designer
    ''' gave both buttons.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        AdjustLayout()
    End Sub

    ''' <summary>
    ''' タイトルを設定し、ボタンを中央に配置する
    ''' </summary>
    Private Sub AdjustLayout()
        Me.Text = My.Application.Info.AssemblyName
        Dim formWidth As Integer = ClientSize.Width
        Dim openWidth As Integer = btOpen.Width
        Dim endWidth As Integer = btEnd.Width
        ' Centers the two buttons as one block. For example, a client width of 300 with two
        ' 75-pixel buttons and spacing 5 gives 150 - 155/2 = 72.5, which CInt rounds to even, 72.
        Dim leftPos As Integer = CInt(formWidth / 2 - (openWidth + ButtonSpacing + endWidth) / 2)
        btOpen.Location = New Point(leftPos, btOpen.Location.Y)
        ' btEnd keeps btOpen's vertical position and sits ButtonSpacing pixels right of it.
        btEnd.Location = New Point(btOpen.Right + ButtonSpacing, btOpen.Location.Y)
    End Sub

    Private Sub btOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOpen.Click
        ' Starts the string-table target through the shell, then closes the dialog.
        Process.Start(StringTable.ReadTextAt1366())
        Close()
    End Sub

    Private Sub btEnd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btEnd.Click
        Close()
    End Sub

End Class
