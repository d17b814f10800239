<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Quavonia_SabunForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CheckBox1_Conc = New System.Windows.Forms.CheckBox()
        Me.CheckBox6_Yori = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CheckBox_Buzai = New System.Windows.Forms.CheckBox()
        Me.CheckBox5_Level = New System.Windows.Forms.CheckBox()
        Me.CheckBox2_Span = New System.Windows.Forms.CheckBox()
        Me.CheckBox1_Kaidaka = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBox7_Mate = New System.Windows.Forms.CheckBox()
        Me.CheckBox3_Sect = New System.Windows.Forms.CheckBox()
        Me.CheckBox4_Rein = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11_Remove = New System.Windows.Forms.CheckBox()
        Me.Label11_Remove = New System.Windows.Forms.Label()
        Me.TextBox11_Remove = New System.Windows.Forms.TextBox()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(278, 374)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "キャンセル"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(197, 374)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "OK"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(22, 210)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(123, 16)
        Me.CheckBox8.TabIndex = 1
        Me.CheckBox8.Text = "上フランジを出力"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBox1_Conc)
        Me.GroupBox4.Controls.Add(Me.CheckBox6_Yori)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.CheckBox_Buzai)
        Me.GroupBox4.Controls.Add(Me.CheckBox5_Level)
        Me.GroupBox4.Controls.Add(Me.CheckBox2_Span)
        Me.GroupBox4.Controls.Add(Me.CheckBox1_Kaidaka)
        Me.GroupBox4.Location = New System.Drawing.Point(156, 18)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(177, 170)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "部材表示"
        '
        'CheckBox1_Conc
        '
        Me.CheckBox1_Conc.AutoSize = True
        Me.CheckBox1_Conc.Location = New System.Drawing.Point(30, 148)
        Me.CheckBox1_Conc.Name = "CheckBox1_Conc"
        Me.CheckBox1_Conc.Size = New System.Drawing.Size(98, 16)
        Me.CheckBox1_Conc.TabIndex = 6
        Me.CheckBox1_Conc.Text = "コンクリート"
        Me.CheckBox1_Conc.UseVisualStyleBackColor = True
        '
        'CheckBox6_Yori
        '
        Me.CheckBox6_Yori.AutoSize = True
        Me.CheckBox6_Yori.Location = New System.Drawing.Point(30, 62)
        Me.CheckBox6_Yori.Name = "CheckBox6_Yori"
        Me.CheckBox6_Yori.Size = New System.Drawing.Size(44, 16)
        Me.CheckBox6_Yori.TabIndex = 5
        Me.CheckBox6_Yori.Text = "戻し"
        Me.CheckBox6_Yori.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 86)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "「戻し」は"
        '
        'CheckBox_Buzai
        '
        Me.CheckBox_Buzai.AutoSize = True
        Me.CheckBox_Buzai.Location = New System.Drawing.Point(30, 18)
        Me.CheckBox_Buzai.Name = "CheckBox_Buzai"
        Me.CheckBox_Buzai.Size = New System.Drawing.Size(140, 16)
        Me.CheckBox_Buzai.TabIndex = 0
        Me.CheckBox_Buzai.Text = "ヒモづけ情報を表示"
        Me.CheckBox_Buzai.UseVisualStyleBackColor = True
        '
        'CheckBox5_Level
        '
        Me.CheckBox5_Level.AutoSize = True
        Me.CheckBox5_Level.Location = New System.Drawing.Point(30, 126)
        Me.CheckBox5_Level.Name = "CheckBox5_Level"
        Me.CheckBox5_Level.Size = New System.Drawing.Size(53, 16)
        Me.CheckBox5_Level.TabIndex = 4
        Me.CheckBox5_Level.Text = "レベル"
        Me.CheckBox5_Level.UseVisualStyleBackColor = True
        '
        'CheckBox2_Span
        '
        Me.CheckBox2_Span.AutoSize = True
        Me.CheckBox2_Span.Location = New System.Drawing.Point(30, 40)
        Me.CheckBox2_Span.Name = "CheckBox2_Span"
        Me.CheckBox2_Span.Size = New System.Drawing.Size(64, 16)
        Me.CheckBox2_Span.TabIndex = 2
        Me.CheckBox2_Span.Text = "スパン名"
        Me.CheckBox2_Span.UseVisualStyleBackColor = True
        '
        'CheckBox1_Kaidaka
        '
        Me.CheckBox1_Kaidaka.AutoSize = True
        Me.CheckBox1_Kaidaka.Location = New System.Drawing.Point(30, 104)
        Me.CheckBox1_Kaidaka.Name = "CheckBox1_Kaidaka"
        Me.CheckBox1_Kaidaka.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox1_Kaidaka.TabIndex = 1
        Me.CheckBox1_Kaidaka.Text = "階高"
        Me.CheckBox1_Kaidaka.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox7_Mate)
        Me.GroupBox1.Controls.Add(Me.CheckBox3_Sect)
        Me.GroupBox1.Controls.Add(Me.CheckBox4_Rein)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 18)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(138, 170)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "部材内容"
        '
        'CheckBox7_Mate
        '
        Me.CheckBox7_Mate.AutoSize = True
        Me.CheckBox7_Mate.Location = New System.Drawing.Point(6, 62)
        Me.CheckBox7_Mate.Name = "CheckBox7_Mate"
        Me.CheckBox7_Mate.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox7_Mate.TabIndex = 2
        Me.CheckBox7_Mate.Text = "マテリアル"
        Me.CheckBox7_Mate.UseVisualStyleBackColor = True
        '
        'CheckBox3_Sect
        '
        Me.CheckBox3_Sect.AutoSize = True
        Me.CheckBox3_Sect.Location = New System.Drawing.Point(6, 18)
        Me.CheckBox3_Sect.Name = "CheckBox3_Sect"
        Me.CheckBox3_Sect.Size = New System.Drawing.Size(72, 16)
        Me.CheckBox3_Sect.TabIndex = 0
        Me.CheckBox3_Sect.Text = "断面情報"
        Me.CheckBox3_Sect.UseVisualStyleBackColor = True
        '
        'CheckBox4_Rein
        '
        Me.CheckBox4_Rein.AutoSize = True
        Me.CheckBox4_Rein.Location = New System.Drawing.Point(6, 40)
        Me.CheckBox4_Rein.Name = "CheckBox4_Rein"
        Me.CheckBox4_Rein.Size = New System.Drawing.Size(124, 16)
        Me.CheckBox4_Rein.TabIndex = 1
        Me.CheckBox4_Rein.Text = "鉄筋情報(会長用)"
        Me.CheckBox4_Rein.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(341, 194)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "差分増分出力"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "◆追加したい範囲"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "開始階"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(179, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "終了階"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(30, 56)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(120, 20)
        Me.ComboBox1.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(157, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "～"
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(181, 56)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(120, 20)
        Me.ComboBox2.TabIndex = 5
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(33, 87)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(170, 16)
        Me.CheckBox9.TabIndex = 6
        Me.CheckBox9.Text = "既存階に柱・基礎を含める"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBox9)
        Me.GroupBox3.Controls.Add(Me.ComboBox2)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.ComboBox1)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 211)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(342, 111)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "追加する範囲と表示設定"
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(176, 27)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(48, 16)
        Me.CheckBox10.TabIndex = 1
        Me.CheckBox10.Text = "表示"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox11_Remove
        '
        Me.CheckBox11_Remove.AutoSize = True
        Me.CheckBox11_Remove.Location = New System.Drawing.Point(24, 338)
        Me.CheckBox11_Remove.Name = "CheckBox11_Remove"
        Me.CheckBox11_Remove.Size = New System.Drawing.Size(194, 16)
        Me.CheckBox11_Remove.TabIndex = 7
        Me.CheckBox11_Remove.Text = "消去部材範囲の指定はこちら"
        Me.CheckBox11_Remove.UseVisualStyleBackColor = True
        '
        'Label11_Remove
        '
        Me.Label11_Remove.AutoSize = True
        Me.Label11_Remove.Location = New System.Drawing.Point(271, 339)
        Me.Label11_Remove.Name = "Label11_Remove"
        Me.Label11_Remove.Size = New System.Drawing.Size(38, 12)
        Me.Label11_Remove.TabIndex = 8
        Me.Label11_Remove.Text = "まで消去"
        '
        'TextBox11_Remove
        '
        Me.TextBox11_Remove.Location = New System.Drawing.Point(217, 335)
        Me.TextBox11_Remove.Name = "TextBox11_Remove"
        Me.TextBox11_Remove.Size = New System.Drawing.Size(51, 19)
        Me.TextBox11_Remove.TabIndex = 9
        '
        'Quavonia_SabunForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 405)
        Me.Controls.Add(Me.TextBox11_Remove)
        Me.Controls.Add(Me.Label11_Remove)
        Me.Controls.Add(Me.CheckBox11_Remove)
        Me.Controls.Add(Me.CheckBox10)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CheckBox8)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Quavonia_SabunForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SABUN出力"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button4 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents CheckBox6_Yori As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents CheckBox_Buzai As CheckBox
    Friend WithEvents CheckBox5_Level As CheckBox
    Friend WithEvents CheckBox2_Span As CheckBox
    Friend WithEvents CheckBox1_Kaidaka As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents CheckBox7_Mate As CheckBox
    Friend WithEvents CheckBox3_Sect As CheckBox
    Friend WithEvents CheckBox4_Rein As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents CheckBox1_Conc As CheckBox
    Friend WithEvents CheckBox11_Remove As CheckBox
    Friend WithEvents Label11_Remove As Label
    Friend WithEvents TextBox11_Remove As TextBox
End Class
