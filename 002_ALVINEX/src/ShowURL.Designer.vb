<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowURL
    Inherits System.Windows.Forms.Form

    'Форма переопределяет метод Dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание. Следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowURL))
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.btOpen = New System.Windows.Forms.Button()
        Me.btEnd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.Font = New System.Drawing.Font(Global.App.Resources.EncodedStringTable.DecodeAt2366Len14(), 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(16, 16)
        Me.HeaderLabel.Name = Global.App.Resources.EncodedStringTable.DecodeAt2214Len6()
        Me.HeaderLabel.Size = New System.Drawing.Size(441, 13)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = Global.App.Resources.EncodedStringTable.DecodeAt2152Len62()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Font = New System.Drawing.Font(Global.App.Resources.EncodedStringTable.DecodeAt2366Len14(), 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(16, 48)
        Me.DescriptionLabel.Name = Global.App.Resources.EncodedStringTable.DecodeAt1684Len6()
        Me.DescriptionLabel.Size = New System.Drawing.Size(511, 26)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = Global.App.Resources.EncodedStringTable.DecodeAt15892Len104()
        '
        'FooterLabel
        '
        Me.FooterLabel.AutoSize = True
        Me.FooterLabel.Font = New System.Drawing.Font(Global.App.Resources.EncodedStringTable.DecodeAt2366Len14(), 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FooterLabel.Location = New System.Drawing.Point(16, 104)
        Me.FooterLabel.Name = Global.App.Resources.EncodedStringTable.DecodeAt712Len6()
        Me.FooterLabel.Size = New System.Drawing.Size(392, 13)
        Me.FooterLabel.TabIndex = 2
        Me.FooterLabel.Text = Global.App.Resources.EncodedStringTable.DecodeAt12766Len80()
        '
        'btOpen
        '
        Me.btOpen.Location = New System.Drawing.Point(120, 152)
        Me.btOpen.Name = Global.App.Resources.EncodedStringTable.DecodeAt154Len12()
        Me.btOpen.Size = New System.Drawing.Size(209, 33)
        Me.btOpen.TabIndex = 3
        Me.btOpen.Text = Global.App.Resources.EncodedStringTable.DecodeAt14Len24()
        Me.btOpen.UseVisualStyleBackColor = True
        '
        'btEnd
        '
        Me.btEnd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btEnd.Location = New System.Drawing.Point(336, 152)
        Me.btEnd.Name = Global.App.Resources.EncodedStringTable.DecodeAt30374Len10()
        Me.btEnd.Size = New System.Drawing.Size(81, 33)
        Me.btEnd.TabIndex = 4
        Me.btEnd.Text = Global.App.Resources.EncodedStringTable.DecodeAt5146Len4()
        Me.btEnd.UseVisualStyleBackColor = True
        '
        'ShowURL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btEnd
        Me.ClientSize = New System.Drawing.Size(565, 202)
        Me.Controls.Add(Me.btEnd)
        Me.Controls.Add(Me.btOpen)
        Me.Controls.Add(Me.FooterLabel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.HeaderLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject(Global.App.Resources.EncodedStringTable.DecodeAt29936Len20()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.App.Resources.EncodedStringTable.DecodeAt30230Len14()
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.App.Resources.EncodedStringTable.DecodeAt30230Len14()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents FooterLabel As System.Windows.Forms.Label
    Friend WithEvents btOpen As System.Windows.Forms.Button
    Friend WithEvents btEnd As System.Windows.Forms.Button
End Class
