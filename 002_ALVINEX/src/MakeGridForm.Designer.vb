<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MakeGridForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MakeGridForm))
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
        Me.Guage.Size = New System.Drawing.Size(346, 25)
        Me.Guage.TabIndex = 4
        '
        'GuageLbl
        '
        Me.GuageLbl.AutoSize = True
        Me.GuageLbl.Location = New System.Drawing.Point(8, 9)
        Me.GuageLbl.Name = "GuageLbl"
        Me.GuageLbl.Size = New System.Drawing.Size(51, 12)
        Me.GuageLbl.TabIndex = 3
        Me.GuageLbl.Text = "Progress"
        '
        'MakeGridForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 62)
        Me.ControlBox = False
        Me.Controls.Add(Me.Guage)
        Me.Controls.Add(Me.GuageLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MakeGridForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Make Grid"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Guage As System.Windows.Forms.ProgressBar
    Friend WithEvents GuageLbl As System.Windows.Forms.Label
End Class
