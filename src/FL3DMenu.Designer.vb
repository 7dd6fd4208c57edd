Partial Class FL3DMenu
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Data As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile8 As System.Windows.Forms.MenuItem
    Friend WithEvents menuCalc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCal0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCal1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuPost As System.Windows.Forms.MenuItem
    Friend WithEvents menuEnd As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents menuVector As System.Windows.Forms.MenuItem
    Friend WithEvents menuContour As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuFile9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVolume As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVSlide As System.Windows.Forms.MenuItem
    Friend WithEvents MenuContSlide As System.Windows.Forms.MenuItem
    Friend WithEvents MenuBoundS As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOption As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpt1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpt2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpt3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCal2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuEnt As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostM As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostKD As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOutForce As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.Data = New System.Windows.Forms.MenuItem()
        Me.MenuFile0 = New System.Windows.Forms.MenuItem()
        Me.MenuFile1 = New System.Windows.Forms.MenuItem()
        Me.MenuFile3 = New System.Windows.Forms.MenuItem()
        Me.MenuOption = New System.Windows.Forms.MenuItem()
        Me.MenuOpt1 = New System.Windows.Forms.MenuItem()
        Me.MenuOpt2 = New System.Windows.Forms.MenuItem()
        Me.MenuOpt3 = New System.Windows.Forms.MenuItem()
        Me.MenuFile5 = New System.Windows.Forms.MenuItem()
        Me.MenuFile6 = New System.Windows.Forms.MenuItem()
        Me.MenuFile7 = New System.Windows.Forms.MenuItem()
        Me.MenuBoundS = New System.Windows.Forms.MenuItem()
        Me.MenuEnt = New System.Windows.Forms.MenuItem()
        Me.MenuFile8 = New System.Windows.Forms.MenuItem()
        Me.MenuFile9 = New System.Windows.Forms.MenuItem()
        Me.UseFileA = New System.Windows.Forms.MenuItem()
        Me.UseFileA1 = New System.Windows.Forms.MenuItem()
        Me.UseFileA2 = New System.Windows.Forms.MenuItem()
        Me.UseFileA3 = New System.Windows.Forms.MenuItem()
        Me.UseFileA4 = New System.Windows.Forms.MenuItem()
        Me.UseFileA5 = New System.Windows.Forms.MenuItem()
        Me.UseFileA6 = New System.Windows.Forms.MenuItem()
        Me.MenuFile11 = New System.Windows.Forms.MenuItem()
        Me.menuCalc = New System.Windows.Forms.MenuItem()
        Me.MenuCal0 = New System.Windows.Forms.MenuItem()
        Me.MenuCal1 = New System.Windows.Forms.MenuItem()
        Me.MenuCal2 = New System.Windows.Forms.MenuItem()
        Me.MenuVolume = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.menuPost = New System.Windows.Forms.MenuItem()
        Me.menuVector = New System.Windows.Forms.MenuItem()
        Me.menuContour = New System.Windows.Forms.MenuItem()
        Me.MenuVSlide = New System.Windows.Forms.MenuItem()
        Me.MenuContSlide = New System.Windows.Forms.MenuItem()
        Me.MenuPostM = New System.Windows.Forms.MenuItem()
        Me.MenuPostKD = New System.Windows.Forms.MenuItem()
        Me.MenuOutForce = New System.Windows.Forms.MenuItem()
        Me.menuEnd = New System.Windows.Forms.MenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Data, Me.menuCalc, Me.menuPost, Me.menuEnd})
        '
        'Data
        '
        Me.Data.Index = 0
        Me.Data.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile0, Me.MenuFile1, Me.MenuFile3, Me.MenuOption, Me.MenuFile5, Me.MenuFile6, Me.MenuFile7, Me.MenuBoundS, Me.MenuEnt, Me.MenuFile8, Me.MenuFile9, Me.UseFileA, Me.MenuFile11})
        Me.Data.Text = "解析データ    "
        '
        'MenuFile0
        '
        Me.MenuFile0.Index = 0
        Me.MenuFile0.Text = "ファイル読み込み"
        '
        'MenuFile1
        '
        Me.MenuFile1.Index = 1
        Me.MenuFile1.Text = "データ入力・修正"
        '
        'MenuFile3
        '
        Me.MenuFile3.Index = 2
        Me.MenuFile3.Text = "ファイルへ保存"
        '
        'MenuOption
        '
        Me.MenuOption.Index = 3
        Me.MenuOption.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpt1, Me.MenuOpt2, Me.MenuOpt3})
        Me.MenuOption.Text = "オプション"
        '
        'MenuOpt1
        '
        Me.MenuOpt1.Index = 0
        Me.MenuOpt1.Text = "バックアップファイル作成"
        '
        'MenuOpt2
        '
        Me.MenuOpt2.Index = 1
        Me.MenuOpt2.Text = "要素入力画面の表示"
        '
        'MenuOpt3
        '
        Me.MenuOpt3.Index = 2
        Me.MenuOpt3.Text = "節点入力画面の表示"
        '
        'MenuFile5
        '
        Me.MenuFile5.Index = 4
        Me.MenuFile5.Text = "構造の作画"
        '
        'MenuFile6
        '
        Me.MenuFile6.Index = 5
        Me.MenuFile6.Text = "構造モデルの移動"
        '
        'MenuFile7
        '
        Me.MenuFile7.Index = 6
        Me.MenuFile7.Text = "構造の合成"
        '
        'MenuBoundS
        '
        Me.MenuBoundS.Index = 7
        Me.MenuBoundS.Text = "各種境界面の一括設定"
        '
        'MenuEnt
        '
        Me.MenuEnt.Index = 8
        Me.MenuEnt.Text = "入口速度・圧力の読み込み"
        '
        'MenuFile8
        '
        Me.MenuFile8.Index = 9
        Me.MenuFile8.Text = "データチェック"
        '
        'MenuFile9
        '
        Me.MenuFile9.Index = 10
        Me.MenuFile9.Text = "X3Dファイルの出力"
        '
        'UseFileA
        '
        Me.UseFileA.Index = 11
        Me.UseFileA.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileA1, Me.UseFileA2, Me.UseFileA3, Me.UseFileA4, Me.UseFileA5, Me.UseFileA6})
        Me.UseFileA.Text = "最近使用したファイル"
        '
        'UseFileA1
        '
        Me.UseFileA1.Index = 0
        Me.UseFileA1.Text = "UseFileA1"
        '
        'UseFileA2
        '
        Me.UseFileA2.Index = 1
        Me.UseFileA2.Text = "UseFileA2"
        '
        'UseFileA3
        '
        Me.UseFileA3.Index = 2
        Me.UseFileA3.Text = "UseFileA3"
        '
        'UseFileA4
        '
        Me.UseFileA4.Index = 3
        Me.UseFileA4.Text = "UseFileA4"
        '
        'UseFileA5
        '
        Me.UseFileA5.Index = 4
        Me.UseFileA5.Text = "UseFileA5"
        '
        'UseFileA6
        '
        Me.UseFileA6.Index = 5
        Me.UseFileA6.Text = "UseFileA6"
        '
        'MenuFile11
        '
        Me.MenuFile11.Index = 12
        Me.MenuFile11.Text = "要素の削除"
        '
        'menuCalc
        '
        Me.menuCalc.Index = 1
        Me.menuCalc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuCal0, Me.MenuCal1, Me.MenuCal2, Me.MenuVolume, Me.MenuItem4})
        Me.menuCalc.Text = "計算      "
        '
        'MenuCal0
        '
        Me.MenuCal0.Index = 0
        Me.MenuCal0.Text = "定常解析"
        '
        'MenuCal1
        '
        Me.MenuCal1.Index = 1
        Me.MenuCal1.Text = "非定常解析"
        '
        'MenuCal2
        '
        Me.MenuCal2.Index = 2
        Me.MenuCal2.Text = "入口速度対応の逆解析"
        '
        'MenuVolume
        '
        Me.MenuVolume.Index = 3
        Me.MenuVolume.Text = "体積計算"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MenuItem6})
        Me.MenuItem4.Text = "AI初期化"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        Me.MenuItem5.Text = "予備データなし"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "予備データ有り"
        '
        'menuPost
        '
        Me.menuPost.Index = 2
        Me.menuPost.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuVector, Me.menuContour, Me.MenuVSlide, Me.MenuContSlide, Me.MenuPostM, Me.MenuPostKD, Me.MenuOutForce})
        Me.menuPost.Text = "後処理      "
        '
        'menuVector
        '
        Me.menuVector.Index = 0
        Me.menuVector.Text = "速度ベクトル図の作画"
        '
        'menuContour
        '
        Me.menuContour.Index = 1
        Me.menuContour.Text = "等高線図の作画"
        '
        'MenuVSlide
        '
        Me.MenuVSlide.Index = 2
        Me.MenuVSlide.Text = "速度ベクトル図スライドショー"
        '
        'MenuContSlide
        '
        Me.MenuContSlide.Index = 3
        Me.MenuContSlide.Text = "等高線図スライドショー"
        '
        'MenuPostM
        '
        Me.MenuPostM.Index = 4
        Me.MenuPostM.Text = "解析結果の端数処理"
        '
        'MenuPostKD
        '
        Me.MenuPostKD.Index = 5
        Me.MenuPostKD.Text = "解析結果の主要値表示"
        '
        'MenuOutForce
        '
        Me.MenuOutForce.Index = 6
        Me.MenuOutForce.Text = "外部領域への作用力計算"
        '
        'menuEnd
        '
        Me.menuEnd.Index = 3
        Me.menuEnd.Text = "終了"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(70, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(366, 137)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = vbCrLf + "　　＜非粘性流れ解析＞定常のみ" + vbCrLf + "  " + vbCrLf + "　　＜粘性流れ解析＞定常・非定常とも可、非等温も可　　" + vbCrLf + vbCrLf + "　　　　" +
            "六面体２次要素を使用" + vbCrLf + vbCrLf + "　　　　［粘度］粘度式も利用可" + vbCrLf + vbCrLf
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(128, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "３次元流れ解析"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(112, 236)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "説明書（PDFファイル）を参照"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(301, 297)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(187, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "フリーソフト（著作権開放）　　　braberio"
        '
        'FL3DMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(509, 332)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "FL3DMenu"
        Me.Text = "FL3DMenu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
