''' <summary>
''' Run-conditions form for the steady (Mstat 0), unsteady (Mstat 1) and inverse (Kreverse 1) runs.
''' 設定 reads the data file Fm, stores the conditions in FL3DCom and opens the solver FL3DCal4.
''' </summary>
Public Class FL3DCalc

    '***** フォームのロード *****
    Private Sub FL3DCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Fname As String = ""

        '----- 解析の種類 -----
        If Kreverse > 0 Then
            Label1.Text = "入口速度対応の逆解析の実行"
            Label10.Text = "平均流速の誤差許容値"
        ElseIf Mstat > 0 Then
            Label1.Text = "非定常解析の実行"
        Else
            Label1.Text = "定常解析の実行"
        End If
        Me.Text = Label1.Text

        '----- ファイル名 -----
        If Fm = "" Then
            Call TmpFileIn()
        End If
        TextBox1.Text = Fm
        If Fm <> "" Then
            Call FileName(Fm, Fname)
            TextBox2.Text = Fname & ".rep"
        Else
            TextBox2.Text = Fy
        End If

        '----- 計算条件（前回の値、なければ標準値） -----
        CheckBox1.Checked = (KindFlow > 0)
        CheckBox2.Checked = (KindTherm > 0)
        CheckBox3.Checked = (KindWall = 0)
        CheckBox4.Checked = (Kconv > 0)
        If Tempi = 0 And TempWall = 0 Then
            Tempi = 20
            TempWall = -1
        End If
        If NKmax < 1 Then NKmax = 20
        If EpsCalc <= 0 Then EpsCalc = 0.001
        If TimeMax <= 0 Then TimeMax = 1
        If Ntime < 1 Then Ntime = 10
        If DtimeInit <= 0 Then DtimeInit = 0.01
        If DvelMax <= 0 Then DvelMax = 0.01
        If VelAve <= 0 Then VelAve = 1
        TextBox3.Text = LTrim(Str(Tempi))
        TextBox4.Text = LTrim(Str(TempWall))
        TextBox5.Text = LTrim(Str(NKmax))
        TextBox6.Text = LTrim(Str(EpsCalc))
        TextBox7.Text = LTrim(Str(TimeMax))
        TextBox8.Text = LTrim(Str(Ntime))
        TextBox9.Text = LTrim(Str(DtimeInit))
        TextBox10.Text = LTrim(Str(DvelMax))
        TextBox11.Text = LTrim(Str(VelAve))

        '----- 解析の種類で使わない条件は入力できない -----
        TextBox5.Enabled = (Mstat = 0)
        TextBox6.Enabled = (Mstat = 0)
        TextBox7.Enabled = (Mstat > 0)
        TextBox8.Enabled = (Mstat > 0)
        TextBox9.Enabled = (Mstat > 0)
        TextBox10.Enabled = (Mstat > 0 Or Kreverse > 0)
        TextBox11.Enabled = (Kreverse > 0)
    End Sub

    '***** 設定（計算の実行） *****
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ierr As Integer

        '----- 入力データファイルの読み込み -----
        If TextBox1.Text = "" Or System.IO.File.Exists(TextBox1.Text) = False Then
            MsgBox("入力データファイルがありません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        If TextBox2.Text = "" Then
            MsgBox("計算結果ファイルを指定してください！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If

        '----- 計算条件 -----
        If CheckBox1.Checked Then KindFlow = 1 Else KindFlow = 0
        If CheckBox2.Checked Then KindTherm = 1 Else KindTherm = 0
        If CheckBox3.Checked Then KindWall = 0 Else KindWall = 1
        If CheckBox4.Checked Then Kconv = 1 Else Kconv = 0
        Tempi = Val(TextBox3.Text)
        TempWall = Val(TextBox4.Text)
        If Mstat = 0 Then
            NKmax = CInt(Val(TextBox5.Text))
            EpsCalc = Val(TextBox6.Text)
            If (KindFlow > 0 Or KindTherm > 0 Or Kconv > 0) And (NKmax < 1 Or EpsCalc <= 0) Then
                MsgBox("繰り返し計算回数と収束基準誤差率は正の値としてください！", MsgBoxStyle.OkOnly, "計算条件エラー")
                Exit Sub
            End If
        Else
            TimeMax = Val(TextBox7.Text)
            Ntime = CInt(Val(TextBox8.Text))
            DtimeInit = Val(TextBox9.Text)
            If TimeMax <= 0 Or Ntime < 1 Or DtimeInit <= 0 Then
                MsgBox("計算打切り時間、出力時間メッシュ数、計算時間間隔は正の値としてください！", MsgBoxStyle.OkOnly, "計算条件エラー")
                Exit Sub
            End If
        End If
        If Mstat > 0 Or Kreverse > 0 Then
            DvelMax = Val(TextBox10.Text)
        End If
        If Kreverse > 0 Then
            VelAve = Val(TextBox11.Text)
            If VelAve <= 0 Or DvelMax <= 0 Then
                MsgBox("入口平均流速と誤差許容値は正の値としてください！", MsgBoxStyle.OkOnly, "計算条件エラー")
                Exit Sub
            End If
        End If

        ierr = 0
        Try
            Call DfileInputU(TextBox1.Text)
        Catch ex As Exception
            ierr = -1
        End Try
        If ierr < 0 Then
            MsgBox("入力データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        Fm = TextBox1.Text
        Fy = TextBox2.Text
        KdataChange = 0
        Call TmpFileOut()

        '----- 粘性なしのデータには解析機能がない -----
        If IncVisc = 0 Then
            MsgBox("粘性なしでは、流れ解析の計算はありません！", , "データエラー")
            Exit Sub
        End If

        '----- 安定化τpの追加係数の初期値 -----
        If Cratio <= 0 Then Call CratioInit()

        '----- 計算の実行 -----
        Me.Hide()
        Dim targetform As FL3DCal4 = New FL3DCal4()
        targetform.Show()
        Me.Close()
    End Sub

    '***** 中止 *****
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    '***** 入力ファイル指定 *****
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Fname As String = ""

        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = TextBox1.Text
        OpenFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            TextBox1.Text = OpenFileDialog1.FileName
            Call FileName(TextBox1.Text, Fname)
            TextBox2.Text = Fname & ".rep"
        End If
    End Sub

    '***** 出力ファイル指定 *****
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = TextBox2.Text
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            TextBox2.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
