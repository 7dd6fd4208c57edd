<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FL3DPost
	Inherits System.Windows.Forms.Form

	'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
	Friend WithEvents Button4 As System.Windows.Forms.Button
	Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
	Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Label1 = New System.Windows.Forms.Label()
		Button1 = New System.Windows.Forms.Button()
		Button2 = New System.Windows.Forms.Button()
		Button3 = New System.Windows.Forms.Button()
		TextBox1 = New System.Windows.Forms.TextBox()
		Button4 = New System.Windows.Forms.Button()
		TextBox2 = New System.Windows.Forms.TextBox()
		OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
		SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
		CheckBox1 = New System.Windows.Forms.CheckBox()
		SuspendLayout()
		' 
		' Label1
		' 
		Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Label1.Location = New System.Drawing.Point(144, 16)
		Label1.Name = "Label1"
		Label1.Size = New System.Drawing.Size(162, 24)
		Label1.TabIndex = 6
		Label1.Text = "等高線図の作成"
		Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		' 
		' Button1
		' 
		Button1.BackColor = System.Drawing.SystemColors.ControlLight
		Button1.Location = New System.Drawing.Point(123, 189)
		Button1.Name = "Button1"
		Button1.Size = New System.Drawing.Size(80, 24)
		Button1.TabIndex = 4
		Button1.Text = "設定"
		Button1.UseVisualStyleBackColor = False
		' 
		' Button2
		' 
		Button2.BackColor = System.Drawing.SystemColors.ControlLight
		Button2.Location = New System.Drawing.Point(279, 189)
		Button2.Name = "Button2"
		Button2.Size = New System.Drawing.Size(80, 24)
		Button2.TabIndex = 5
		Button2.Text = "中止"
		Button2.UseVisualStyleBackColor = False
		' 
		' Button3
		' 
		Button3.BackColor = System.Drawing.SystemColors.ControlLight
		Button3.Location = New System.Drawing.Point(16, 64)
		Button3.Name = "Button3"
		Button3.Size = New System.Drawing.Size(136, 24)
		Button3.TabIndex = 0
		Button3.Text = "入力データファイル指定"
		Button3.UseVisualStyleBackColor = False
		' 
		' TextBox1
		' 
		TextBox1.Location = New System.Drawing.Point(160, 64)
		TextBox1.Name = "TextBox1"
		TextBox1.Size = New System.Drawing.Size(352, 19)
		TextBox1.TabIndex = 1
		TextBox1.Text = "TextBox1"
		' 
		' Button4
		' 
		Button4.BackColor = System.Drawing.SystemColors.ControlLight
		Button4.Location = New System.Drawing.Point(16, 112)
		Button4.Name = "Button4"
		Button4.Size = New System.Drawing.Size(136, 24)
		Button4.TabIndex = 2
		Button4.Text = "解析結果ファイル指定"
		Button4.UseVisualStyleBackColor = False
		' 
		' TextBox2
		' 
		TextBox2.Location = New System.Drawing.Point(160, 112)
		TextBox2.Name = "TextBox2"
		TextBox2.Size = New System.Drawing.Size(352, 19)
		TextBox2.TabIndex = 3
		TextBox2.Text = "TextBox2"
		' 
		' CheckBox1
		' 
		CheckBox1.AutoSize = True
		CheckBox1.Location = New System.Drawing.Point(84, 157)
		CheckBox1.Name = "CheckBox1"
		CheckBox1.Size = New System.Drawing.Size(106, 16)
		CheckBox1.TabIndex = 7
		CheckBox1.Text = "中間節点の除去"
		CheckBox1.UseVisualStyleBackColor = True
		' 
		' FL3DPost
		' 
		AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		BackColor = System.Drawing.SystemColors.ControlLightLight
		ClientSize = New System.Drawing.Size(524, 230)
		Controls.Add(CheckBox1)
		Controls.Add(TextBox2)
		Controls.Add(Button4)
		Controls.Add(TextBox1)
		Controls.Add(Button3)
		Controls.Add(Button2)
		Controls.Add(Button1)
		Controls.Add(Label1)
		Name = "FL3DPost"
		Text = "FL3DPost"
		ResumeLayout(False)
		PerformLayout()
	End Sub
End Class
