<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FL3DDat1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.TextBox1 = New System.Windows.Forms.TextBox()
		Me.TextBox2 = New System.Windows.Forms.TextBox()
		Me.TextBox3 = New System.Windows.Forms.TextBox()
		Me.TextBox4 = New System.Windows.Forms.TextBox()
		Me.TextBox6 = New System.Windows.Forms.TextBox()
		Me.TextBox8 = New System.Windows.Forms.TextBox()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Button2 = New System.Windows.Forms.Button()
		Me.Button3 = New System.Windows.Forms.Button()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label15 = New System.Windows.Forms.Label()
		Me.Label16 = New System.Windows.Forms.Label()
		Me.Label17 = New System.Windows.Forms.Label()
		Me.Label19 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.TextBox5 = New System.Windows.Forms.TextBox()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.TextBox7 = New System.Windows.Forms.TextBox()
		Me.Label23 = New System.Windows.Forms.Label()
		Me.TextBox9 = New System.Windows.Forms.TextBox()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.TextBox10 = New System.Windows.Forms.TextBox()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.TextBox11 = New System.Windows.Forms.TextBox()
		Me.Label20 = New System.Windows.Forms.Label()
		Me.TextBox12 = New System.Windows.Forms.TextBox()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.RadioButton2 = New System.Windows.Forms.RadioButton()
		Me.RadioButton1 = New System.Windows.Forms.RadioButton()
		Me.Label24 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(176, 16)
		Me.Label1.TabIndex = 12
		Me.Label1.Text = "データを入力してください。"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(24, 32)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(48, 16)
		Me.Label2.TabIndex = 13
		Me.Label2.Text = "タイトル"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(24, 64)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(48, 16)
		Me.Label4.TabIndex = 14
		Me.Label4.Text = "節点数"
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(224, 64)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(48, 16)
		Me.Label5.TabIndex = 15
		Me.Label5.Text = "要素数"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(24, 94)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(129, 12)
		Me.Label6.TabIndex = 16
		Me.Label6.Text = "速度・圧力固定の節点数"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(24, 150)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(99, 24)
		Me.Label7.TabIndex = 19
		Me.Label7.Text = "温度固定の節点数" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（非等温の場合）"
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(24, 234)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(104, 16)
		Me.Label8.TabIndex = 24
		Me.Label8.Text = "粘度式の種類番号"
		'
		'TextBox1
		'
		Me.TextBox1.Location = New System.Drawing.Point(80, 32)
		Me.TextBox1.Name = "TextBox1"
		Me.TextBox1.Size = New System.Drawing.Size(360, 19)
		Me.TextBox1.TabIndex = 0
		Me.TextBox1.Text = "TextBox1"
		'
		'TextBox2
		'
		Me.TextBox2.Location = New System.Drawing.Point(72, 64)
		Me.TextBox2.Name = "TextBox2"
		Me.TextBox2.Size = New System.Drawing.Size(64, 19)
		Me.TextBox2.TabIndex = 1
		Me.TextBox2.Text = "TextBox2"
		'
		'TextBox3
		'
		Me.TextBox3.Location = New System.Drawing.Point(272, 64)
		Me.TextBox3.Name = "TextBox3"
		Me.TextBox3.Size = New System.Drawing.Size(64, 19)
		Me.TextBox3.TabIndex = 2
		Me.TextBox3.Text = "TextBox3"
		'
		'TextBox4
		'
		Me.TextBox4.Location = New System.Drawing.Point(184, 92)
		Me.TextBox4.Name = "TextBox4"
		Me.TextBox4.Size = New System.Drawing.Size(64, 19)
		Me.TextBox4.TabIndex = 3
		Me.TextBox4.Text = "TextBox4"
		'
		'TextBox6
		'
		Me.TextBox6.Location = New System.Drawing.Point(134, 147)
		Me.TextBox6.Name = "TextBox6"
		Me.TextBox6.Size = New System.Drawing.Size(64, 19)
		Me.TextBox6.TabIndex = 5
		Me.TextBox6.Text = "TextBox6"
		'
		'TextBox8
		'
		Me.TextBox8.Location = New System.Drawing.Point(134, 231)
		Me.TextBox8.Name = "TextBox8"
		Me.TextBox8.Size = New System.Drawing.Size(64, 19)
		Me.TextBox8.TabIndex = 7
		Me.TextBox8.Text = "TextBox8"
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.ControlLight
		Me.Button1.Location = New System.Drawing.Point(90, 415)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(80, 24)
		Me.Button1.TabIndex = 9
		Me.Button1.Text = "設定"
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Button2
		'
		Me.Button2.BackColor = System.Drawing.SystemColors.ControlLight
		Me.Button2.Location = New System.Drawing.Point(226, 415)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(80, 24)
		Me.Button2.TabIndex = 10
		Me.Button2.Text = "中止"
		Me.Button2.UseVisualStyleBackColor = False
		'
		'Button3
		'
		Me.Button3.BackColor = System.Drawing.SystemColors.ControlLight
		Me.Button3.Location = New System.Drawing.Point(360, 415)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(80, 24)
		Me.Button3.TabIndex = 11
		Me.Button3.Text = "すべて確定"
		Me.Button3.UseVisualStyleBackColor = False
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Location = New System.Drawing.Point(272, 109)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(316, 24)
		Me.Label10.TabIndex = 18
		Me.Label10.Text = "非定常解析の流出入口は、速度でなく圧力固定にしてください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "壁面は速度・圧力を固定しなくても、計算時に自動設定できます。"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Location = New System.Drawing.Point(443, 147)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(143, 36)
		Me.Label11.TabIndex = 23
		Me.Label11.Text = "入力データ以外に、計算時に" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "壁面を自動設定して、一定" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "温度にできます。"
		'
		'Label12
		'
		Me.Label12.Location = New System.Drawing.Point(270, 224)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(200, 16)
		Me.Label12.TabIndex = 32
		Me.Label12.Text = "η：粘度、Temp：温度、GD：剪断速度"
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.Location = New System.Drawing.Point(270, 244)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(252, 12)
		Me.Label13.TabIndex = 33
		Me.Label13.Text = "LGT：底が10の対数（常用対数）　　LOG：自然対数"
		'
		'Label15
		'
		Me.Label15.Location = New System.Drawing.Point(40, 256)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(88, 16)
		Me.Label15.TabIndex = 26
		Me.Label15.Text = "0)粘度式なし"
		'
		'Label16
		'
		Me.Label16.Location = New System.Drawing.Point(40, 274)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(184, 16)
		Me.Label16.TabIndex = 27
		Me.Label16.Text = "1)η=A0*EXP(A1*Temp)*(GD^A2)"
		'
		'Label17
		'
		Me.Label17.AutoSize = True
		Me.Label17.Location = New System.Drawing.Point(40, 292)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(469, 12)
		Me.Label17.TabIndex = 28
		Me.Label17.Text = "2)LGT(η)=A0+A1*LGT(GD)+A2*Temp+A3*(LGT(GD)^2)+A4*LGT(GD)*Temp+A5*(Temp^2)"
		'
		'Label19
		'
		Me.Label19.AutoSize = True
		Me.Label19.Location = New System.Drawing.Point(40, 310)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(475, 12)
		Me.Label19.TabIndex = 30
		Me.Label19.Text = "3)LOG(η）=A0+A1*LOG(GD)+A2*Temp+A3*(LOG(GD)^2)+A4*LOG(GD)*Temp+A5*(Temp^2)"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(24, 121)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(127, 12)
		Me.Label3.TabIndex = 17
		Me.Label3.Text = "速度・圧力固定の面の数"
		'
		'TextBox5
		'
		Me.TextBox5.Location = New System.Drawing.Point(184, 118)
		Me.TextBox5.Name = "TextBox5"
		Me.TextBox5.Size = New System.Drawing.Size(64, 19)
		Me.TextBox5.TabIndex = 4
		Me.TextBox5.Text = "TextBox5"
		'
		'Label21
		'
		Me.Label21.AutoSize = True
		Me.Label21.Location = New System.Drawing.Point(239, 150)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(97, 24)
		Me.Label21.TabIndex = 21
		Me.Label21.Text = "温度固定の面の数" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（非等温の場合）"
		'
		'TextBox7
		'
		Me.TextBox7.Location = New System.Drawing.Point(360, 147)
		Me.TextBox7.Name = "TextBox7"
		Me.TextBox7.Size = New System.Drawing.Size(64, 19)
		Me.TextBox7.TabIndex = 6
		Me.TextBox7.Text = "TextBox7"
		'
		'Label23
		'
		Me.Label23.Location = New System.Drawing.Point(24, 343)
		Me.Label23.Name = "Label23"
		Me.Label23.Size = New System.Drawing.Size(160, 16)
		Me.Label23.TabIndex = 25
		Me.Label23.Text = "物体力の有無（0:なし、1:有り）"
		'
		'TextBox9
		'
		Me.TextBox9.Location = New System.Drawing.Point(190, 343)
		Me.TextBox9.Name = "TextBox9"
		Me.TextBox9.Size = New System.Drawing.Size(56, 19)
		Me.TextBox9.TabIndex = 8
		Me.TextBox9.Text = "TextBox9"
		'
		'Label14
		'
		Me.Label14.AutoSize = True
		Me.Label14.Location = New System.Drawing.Point(24, 376)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(214, 12)
		Me.Label14.TabIndex = 34
		Me.Label14.Text = "速度・圧力の初期値の有無（0:なし、1:有り）"
		'
		'TextBox10
		'
		Me.TextBox10.Location = New System.Drawing.Point(247, 375)
		Me.TextBox10.Name = "TextBox10"
		Me.TextBox10.Size = New System.Drawing.Size(56, 19)
		Me.TextBox10.TabIndex = 35
		'
		'Label18
		'
		Me.Label18.AutoSize = True
		Me.Label18.Location = New System.Drawing.Point(338, 376)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(184, 12)
		Me.Label18.TabIndex = 36
		Me.Label18.Text = "温度の初期値の有無（0:なし、1:有り）"
		'
		'TextBox11
		'
		Me.TextBox11.Location = New System.Drawing.Point(532, 374)
		Me.TextBox11.Name = "TextBox11"
		Me.TextBox11.Size = New System.Drawing.Size(56, 19)
		Me.TextBox11.TabIndex = 37
		'
		'Label20
		'
		Me.Label20.AutoSize = True
		Me.Label20.Location = New System.Drawing.Point(239, 191)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(109, 12)
		Me.Label20.TabIndex = 38
		Me.Label20.Text = "熱流束境界の面の数"
		'
		'TextBox12
		'
		Me.TextBox12.Location = New System.Drawing.Point(360, 188)
		Me.TextBox12.Name = "TextBox12"
		Me.TextBox12.Size = New System.Drawing.Size(64, 19)
		Me.TextBox12.TabIndex = 39
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.RadioButton2)
		Me.GroupBox1.Controls.Add(Me.RadioButton1)
		Me.GroupBox1.Controls.Add(Me.Label24)
		Me.GroupBox1.Location = New System.Drawing.Point(490, 12)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(93, 82)
		Me.GroupBox1.TabIndex = 40
		Me.GroupBox1.TabStop = False
		'
		'RadioButton2
		'
		Me.RadioButton2.AutoSize = True
		Me.RadioButton2.Location = New System.Drawing.Point(24, 57)
		Me.RadioButton2.Name = "RadioButton2"
		Me.RadioButton2.Size = New System.Drawing.Size(43, 16)
		Me.RadioButton2.TabIndex = 2
		Me.RadioButton2.TabStop = True
		Me.RadioButton2.Text = "有り"
		Me.RadioButton2.UseVisualStyleBackColor = True
		'
		'RadioButton1
		'
		Me.RadioButton1.AutoSize = True
		Me.RadioButton1.Location = New System.Drawing.Point(24, 32)
		Me.RadioButton1.Name = "RadioButton1"
		Me.RadioButton1.Size = New System.Drawing.Size(42, 16)
		Me.RadioButton1.TabIndex = 1
		Me.RadioButton1.TabStop = True
		Me.RadioButton1.Text = "なし"
		Me.RadioButton1.UseVisualStyleBackColor = True
		'
		'Label24
		'
		Me.Label24.AutoSize = True
		Me.Label24.Location = New System.Drawing.Point(6, 11)
		Me.Label24.Name = "Label24"
		Me.Label24.Size = New System.Drawing.Size(63, 12)
		Me.Label24.TabIndex = 0
		Me.Label24.Text = "粘性の有無"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(270, 274)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(166, 12)
		Me.Label9.TabIndex = 41
		Me.Label9.Text = "4)μ=A0+A1*Temp+A2*Temp^2"
		'
		'FL3DDat1
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.BackColor = System.Drawing.SystemColors.ControlLightLight
		Me.ClientSize = New System.Drawing.Size(606, 453)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.TextBox12)
		Me.Controls.Add(Me.Label20)
		Me.Controls.Add(Me.TextBox11)
		Me.Controls.Add(Me.Label18)
		Me.Controls.Add(Me.TextBox10)
		Me.Controls.Add(Me.Label14)
		Me.Controls.Add(Me.TextBox9)
		Me.Controls.Add(Me.Label23)
		Me.Controls.Add(Me.TextBox7)
		Me.Controls.Add(Me.Label21)
		Me.Controls.Add(Me.TextBox5)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label19)
		Me.Controls.Add(Me.Label17)
		Me.Controls.Add(Me.Label16)
		Me.Controls.Add(Me.Label15)
		Me.Controls.Add(Me.Label13)
		Me.Controls.Add(Me.Label12)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Button3)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.TextBox8)
		Me.Controls.Add(Me.TextBox6)
		Me.Controls.Add(Me.TextBox4)
		Me.Controls.Add(Me.TextBox3)
		Me.Controls.Add(Me.TextBox2)
		Me.Controls.Add(Me.TextBox1)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Name = "FL3DDat1"
		Me.Text = "FL3DDat1"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
