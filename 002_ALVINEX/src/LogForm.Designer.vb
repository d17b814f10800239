<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogForm
    Inherits System.Windows.Forms.Form

    'Form 는 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogForm))
        Me.Tbox = New System.Windows.Forms.RichTextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog()
        Me.PrintDoc = New System.Drawing.Printing.PrintDocument()
        Me.psDlg = New System.Windows.Forms.PageSetupDialog()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Tbox
        '
        resources.ApplyResources(Me.Tbox, Global.ALVINEX.My.Resources.LangTranslator.LogForm_Tbox_Name)
        Me.Tbox.BackColor = System.Drawing.SystemColors.Window
        Me.Tbox.Name = Global.ALVINEX.My.Resources.LangTranslator.LogForm_Tbox_Name
        Me.Tbox.ReadOnly = True
        Me.Tbox.WordWrap = False
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, Global.ALVINEX.My.Resources.LangTranslator.Button_All_Name)
        Me.Button1.Name = Global.ALVINEX.My.Resources.LangTranslator.Button_All_Name
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, Global.ALVINEX.My.Resources.LangTranslator.Button_Cancel_Name)
        Me.Button3.Name = Global.ALVINEX.My.Resources.LangTranslator.Button_Cancel_Name
        Me.Button3.UseVisualStyleBackColor = True
        '
        'SaveDlg
        '
        Me.SaveDlg.DefaultExt = Global.ALVINEX.My.Resources.LangTranslator.SaveDlg_DefaultExt
        resources.ApplyResources(Me.SaveDlg, Global.ALVINEX.My.Resources.LangTranslator.SaveDlg_Title)
        Me.SaveDlg.SupportMultiDottedExtensions = True
        '
        'PrintDoc
        '
        Me.PrintDoc.DocumentName = Global.ALVINEX.My.Resources.LangTranslator.PrintDoc_DocumentName
        '
        'psDlg
        '
        Me.psDlg.Document = Me.PrintDoc
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, Global.ALVINEX.My.Resources.LangTranslator.Button_OK_Name)
        Me.Button2.Name = Global.ALVINEX.My.Resources.LangTranslator.Button_OK_Name
        Me.Button2.UseVisualStyleBackColor = True
        '
        'LogForm
        '
        resources.ApplyResources(Me, Global.ALVINEX.My.Resources.LangTranslator.LogForm_Title)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Tbox)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = Global.ALVINEX.My.Resources.LangTranslator.LogForm_Name
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tbox As RichTextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents SaveDlg As SaveFileDialog
    Friend WithEvents PrintDoc As Printing.PrintDocument
    Friend WithEvents psDlg As PageSetupDialog
    Friend WithEvents Button2 As Button
End Class
