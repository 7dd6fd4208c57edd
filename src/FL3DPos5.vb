Imports System.IO

''' <summary>
''' Time-mesh choice for unsteady results: sets Ktime, then opens FL3DPos7 for the vector plot and
''' the vector slide show (KindPost 0, 2) or FL3DPos8 for the force on an outer region (KindPost 6).
''' </summary>
Public Class FL3DPos5

    '----- 全時間メッシュの最大速度 -----
    ' VecMaxb is the largest speed over every node and every time mesh of the result file, so the
    ' arrows of FL3DPos7 keep one scale through the slides.
    Private Sub VecMaxAll(ByVal fxx As String)
        Dim sr As New StreamReader(fxx)
        Dim sbuf As String
        Dim dat() As String
        Dim i As Integer
        Dim v As Single

        VecMaxb = 0.0#
        Do
            sbuf = sr.ReadLine()
            If sbuf Is Nothing Then Exit Do
            If sbuf = "＊＊ 速度・圧力等の出力 ＊＊" Then
                sbuf = sr.ReadLine()
                For i = 1 To Npoint
                    dat = sr.ReadLine().Split(","c)
                    v = CSng(Math.Sqrt(CSng(dat(1)) ^ 2 + CSng(dat(2)) ^ 2 + CSng(dat(3)) ^ 2))
                    If v > VecMaxb Then VecMaxb = v
                Next i
            End If
        Loop
        sr.Close()
    End Sub

    Private Sub TimeDisp()
        Label4.Text = "指定時の時間は" & Str(TimeMax * Ktime / Ntime)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '設定
        Ktime = CInt(Val(TextBox1.Text))
        If Ktime < 0 Or Ktime > Ntime Then
            MsgBox("指定の計算メッシュ番号がオーバーです！", , "入力エラー")
            Exit Sub
        End If
        ' Time mesh 0 holds no shear block, which the viscous force needs.
        If KindPost = 6 And IncVisc > 0 And Ktime = 0 Then
            MsgBox("計算メッシュ番号0は指定できません！", , "入力エラー")
            Exit Sub
        End If

        If KindPost = 6 Then
            Dim fp8 As New FL3DPos8
            fp8.Show()
        Else
            Call VecMaxAll(Fy)
            Dim fp7 As New FL3DPos7
            fp7.Show()
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FL3DPos5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case KindPost
            Case 0
                Label1.Text = "速度ベクトル図の作画"
            Case 2
                Label1.Text = "速度ベクトル図スライドショー"
            Case 6
                Label1.Text = "外部領域への作用力の計算"
        End Select
        Label2.Text = "出力時間メッシュ数は" & Str(Ntime) & Space(6) & "計算打切り時間は" & Str(TimeMax)
        ' The slide show starts from the first mesh; the single views start from the last one.
        If KindPost = 2 Then
            Ktime = 0
        Else
            Ktime = Ntime
        End If
        TextBox1.Text = LTrim(Str(Ktime))
        Call TimeDisp()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Enter shows the time of the mesh number typed.
        If e.KeyChar = Chr(13) Then
            Ktime = CInt(Val(TextBox1.Text))
            If Ktime < 0 Or Ktime > Ntime Then
                MsgBox("指定の計算メッシュ番号がオーバーです！", , "入力エラー")
            Else
                Call TimeDisp()
            End If
        End If
    End Sub
End Class
