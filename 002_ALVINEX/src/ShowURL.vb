#Region "Imports"
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Diagnostics
#End Region

Public Class ShowURL

#Region "Главнотабличные переменные и константы"

    ''' <summary>
    ''' Gap in pixels between the two buttons.
    ''' </summary>
    Const lr As Integer = 5

    Public Title As String = ""

#End Region 'Главнотабличные переменные и константы

    Public Sub New()
        ' Этот вызов является обязательным конструктором WinForms.
        InitializeComponent()
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        SetUpForm()
    End Sub

    Private Sub SetUpForm()
        ' This runs inside the constructor; a Title set after New is applied to the caption on Load.
        If Title = "" Then
            Text = RevitSupport.AppServices.Application.Info.AssemblyName
        Else
            Text = Title
        End If

        ' Buttons
        Dim FullWidth As Integer
        Dim Btn01W As Integer
        Dim Btn02W As Integer
        Dim Btn01L As Integer

        FullWidth = ClientSize.Width
        Btn01W = btOpen.Width
        Btn02W = btEnd.Width

        ' Centres both buttons as one group with lr between them; with the designer sizes 565, 209
        ' and 81: 282.5 - 147.5 = 135.
        Btn01L = CInt((FullWidth / 2) - ((Btn01W + lr + Btn02W) / 2))
        btOpen.Location = New Point(Btn01L, btOpen.Location.Y)
        btEnd.Location = New Point(btOpen.Right + lr, btOpen.Location.Y)
    End Sub

    Private Sub btOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btOpen.Click
        Dim ProductLink As String = Global.App.Resources.EncodedStringTable.DecodeAt30002Len122()
        Process.Start(ProductLink)
    End Sub

    Private Sub ShowURL_ApplyTitle(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Title <> "" Then Text = Title
    End Sub

    Private Sub btEnd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btEnd.Click
        Me.Close()
    End Sub

End Class
