<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DelRevitForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DelRevitForm))
        Me.Guage = New System.Windows.Forms.ProgressBar()
        Me.GuageLbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Guage
        '
        Me.Guage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Guage.Location = New System.Drawing.Point(8, 25)
        Me.Guage.Name = "Guage"
        Me.Guage.Size = New System.Drawing.Size(350, 25)
        Me.Guage.TabIndex = 4
        '
        'GuageLbl
        '
        Me.GuageLbl.AutoSize = True
        Me.GuageLbl.Location = New System.Drawing.Point(8, 9)
        Me.GuageLbl.Name = "GuageLbl"
        Me.GuageLbl.Size = New System.Drawing.Size(51, 12)
        Me.GuageLbl.TabIndex = 3
        Me.GuageLbl.Text = "正在处理"
        '
        'DelRevitForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 58)
        Me.ControlBox = False
        Me.Controls.Add(Me.Guage)
        Me.Controls.Add(Me.GuageLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DelRevitForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "删除Revit多余模型"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Guage As System.Windows.Forms.ProgressBar
    Friend WithEvents GuageLbl As System.Windows.Forms.Label
End Class
