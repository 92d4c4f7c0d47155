<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Elem2DDraw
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

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents Button4 As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
	Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
	Friend WithEvents Button5 As System.Windows.Forms.Button
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.Button1 = New System.Windows.Forms.Button
		Me.Button2 = New System.Windows.Forms.Button
		Me.Button3 = New System.Windows.Forms.Button
		Me.Button4 = New System.Windows.Forms.Button
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.TextBox1 = New System.Windows.Forms.TextBox
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.CheckBox2 = New System.Windows.Forms.CheckBox
		Me.CheckBox1 = New System.Windows.Forms.CheckBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
		Me.Button5 = New System.Windows.Forms.Button
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label9 = New System.Windows.Forms.Label
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Label1.Location = New System.Drawing.Point(160, 56)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(408, 24)
		Me.Label1.TabIndex = 7
		Me.Label1.Text = "Label1"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'PictureBox1
		'
		Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.PictureBox1.Location = New System.Drawing.Point(160, 88)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(600, 450)
		Me.PictureBox1.TabIndex = 1
		Me.PictureBox1.TabStop = False
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.Button1.Location = New System.Drawing.Point(32, 16)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(88, 24)
		Me.Button1.TabIndex = 2
		Me.Button1.Text = "コピー印刷"
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Button2
		'
		Me.Button2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.Button2.Location = New System.Drawing.Point(160, 16)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(88, 24)
		Me.Button2.TabIndex = 3
		Me.Button2.Text = "中止"
		Me.Button2.UseVisualStyleBackColor = False
		'
		'Button3
		'
		Me.Button3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.Button3.Location = New System.Drawing.Point(288, 16)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(88, 24)
		Me.Button3.TabIndex = 4
		Me.Button3.Text = "全要素描画"
		Me.Button3.UseVisualStyleBackColor = False
		'
		'Button4
		'
		Me.Button4.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.Button4.Location = New System.Drawing.Point(416, 16)
		Me.Button4.Name = "Button4"
		Me.Button4.Size = New System.Drawing.Size(88, 24)
		Me.Button4.TabIndex = 5
		Me.Button4.Text = "再描画"
		Me.Button4.UseVisualStyleBackColor = False
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
		Me.Label2.Location = New System.Drawing.Point(552, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(201, 12)
		Me.Label2.TabIndex = 12
		Me.Label2.Text = "マウスドラッグ矩形により部分拡大できます"
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(16, 409)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(120, 16)
		Me.Label3.TabIndex = 10
		Me.Label3.Text = "番号表示の文字サイズ"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(16, 428)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(56, 16)
		Me.Label4.TabIndex = 11
		Me.Label4.Text = "（ポイント）"
		'
		'TextBox1
		'
		Me.TextBox1.Location = New System.Drawing.Point(76, 428)
		Me.TextBox1.Name = "TextBox1"
		Me.TextBox1.Size = New System.Drawing.Size(56, 19)
		Me.TextBox1.TabIndex = 0
		Me.TextBox1.Text = "TextBox1"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.CheckBox2)
		Me.GroupBox1.Controls.Add(Me.CheckBox1)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Location = New System.Drawing.Point(18, 270)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(120, 120)
		Me.GroupBox1.TabIndex = 1
		Me.GroupBox1.TabStop = False
		'
		'CheckBox2
		'
		Me.CheckBox2.Location = New System.Drawing.Point(24, 64)
		Me.CheckBox2.Name = "CheckBox2"
		Me.CheckBox2.Size = New System.Drawing.Size(80, 16)
		Me.CheckBox2.TabIndex = 2
		Me.CheckBox2.Text = "節点番号"
		'
		'CheckBox1
		'
		Me.CheckBox1.Location = New System.Drawing.Point(24, 40)
		Me.CheckBox1.Name = "CheckBox1"
		Me.CheckBox1.Size = New System.Drawing.Size(80, 16)
		Me.CheckBox1.TabIndex = 1
		Me.CheckBox1.Text = "要素番号"
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(8, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(96, 16)
		Me.Label5.TabIndex = 0
		Me.Label5.Text = "番号表示の項目"
		'
		'PrintDocument1
		'
		'
		'Button5
		'
		Me.Button5.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.Button5.Location = New System.Drawing.Point(18, 68)
		Me.Button5.Name = "Button5"
		Me.Button5.Size = New System.Drawing.Size(114, 24)
		Me.Button5.TabIndex = 13
		Me.Button5.Text = "標準・全画面切換"
		Me.Button5.UseVisualStyleBackColor = False
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.ForeColor = System.Drawing.SystemColors.Highlight
		Me.Label6.Location = New System.Drawing.Point(18, 125)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(118, 36)
		Me.Label6.TabIndex = 14
		Me.Label6.Text = "マウス中ボタン、ホイール" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "により移動、拡大・縮小" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "できます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ""
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Location = New System.Drawing.Point(588, 45)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(160, 12)
		Me.Label8.TabIndex = 16
		Me.Label8.Text = "要素の右クリックでも各番号表示"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(608, 62)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(93, 12)
		Me.Label9.TabIndex = 17
		Me.Label9.Text = "（ESCキーで解除）"
		'
		'Elem2DDraw
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.BackColor = System.Drawing.SystemColors.ControlLightLight
		Me.ClientSize = New System.Drawing.Size(776, 558)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Button5)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.TextBox1)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Button4)
		Me.Controls.Add(Me.Button3)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.Label1)
		Me.KeyPreview = True
		Me.Name = "Elem2DDraw"
		Me.Text = "Elem2DDraw"
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
