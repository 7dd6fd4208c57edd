Imports System.IO

''' <summary>
''' Reads (InOut = 0) or saves (InOut = 1) the analysis data file. After either, the file becomes
''' Fm, the result name Fy follows it, the model counts as saved and the file heads the recent list.
''' </summary>
Public Class AnalDat6

    Private Sub AnalDat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '   フォームをロードする
        '
        If InOut = 0 Then
            Me.Text = "解析データ／ファイル読み込み"
            Label1.Text = "解析データファイルの読み込み"
        Else
            Me.Text = "解析データ／ファイルへ保存"
            Label1.Text = "解析データファイルへの保存"
        End If
        ' A recent-file entry sets Fm before the form is created, so the box shows that file.
        TextBox1.Text = Fm
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        '   読み込み・保存の実行
        '
        Dim fx As String
        Dim fbody As String = ""
        Dim Kstore As Integer
        Dim i, k As Integer

        fx = TextBox1.Text
        If fx = "" Then
            MsgBox("ファイル名が指定されていません！", MsgBoxStyle.OkOnly, "ファイル名エラー")
            Exit Sub
        End If

        If InOut = 0 Then
            '----- ファイル読み込み -----
            If File.Exists(fx) = False Then
                MsgBox("データファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End If
            ' DfileInputU changes nothing when it throws, so the model stays as it was.
            Try
                Call DfileInputU(fx)
            Catch ex As Exception
                MsgBox("データファイルを読み込めません！" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "ファイルエラー")
                Exit Sub
            End Try
        Else
            '----- ファイルへ保存 -----
            If Nelem < 1 Or Npoint < 1 Then
                MsgBox("構造データが入力されていません！", , "データエラー")
                Exit Sub
            End If
            Call DataCheck(0, Kstore)
            If Kstore = 7 Then Exit Sub
            Try
                ' With the backup option on, the file about to be overwritten is kept as name.bak.
                If Koption(1) > 0 And File.Exists(fx) Then
                    Call FileName(fx, fbody)
                    File.Copy(fx, fbody & ".bak", True)
                End If
                Call DfileOutputU(fx)
            Catch ex As Exception
                MsgBox("データファイルへ保存できません！" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "ファイルエラー")
                Exit Sub
            End Try
        End If

        '----- ファイル名の更新 -----
        Fm = fx
        Call FileName(Fm, fbody)
        Fy = fbody & ".rep"
        KdataChange = 0

        '----- 最近使用したファイル（先頭へ移し、重複は除く） -----
        k = 6
        For i = 1 To 6
            If UFileA(i) = Fm Then
                k = i
                Exit For
            End If
        Next
        For i = k To 2 Step -1
            UFileA(i) = UFileA(i - 1)
        Next
        UFileA(1) = Fm
        KnewUFileA = 1
        Call UseFileAOut()
        Call TmpFileOut()

        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        '   中止する
        '
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '
        '   ファイル指定
        '
        ' Only the FileOk handlers set KfileOK to 1, so a cancelled dialog leaves the name as it was.
        KfileOK = 0
        If InOut = 0 Then
            OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            OpenFileDialog1.FilterIndex = 2
            OpenFileDialog1.FileName = TextBox1.Text
            OpenFileDialog1.ShowDialog()
            If KfileOK > 0 Then
                TextBox1.Text = OpenFileDialog1.FileName
            End If
        Else
            SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            SaveFileDialog1.FilterIndex = 2
            SaveFileDialog1.FileName = TextBox1.Text
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.ShowDialog()
            If KfileOK > 0 Then
                TextBox1.Text = SaveFileDialog1.FileName
            End If
        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
