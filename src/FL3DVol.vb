' Computes the total volume, mass and centroid of a 3D mesh of 20-node elements by Gauss
' quadrature and writes them to a report file. Button1_Click checks that the input file opens,
' loads it with DfileInputU, checks that the output file opens, then runs CalcExe. CalcExe sums
' each element's contribution through ElemCalc and hands the totals to ResFile1U. The dialog
' buttons set the paths Fm and Fz, and the FileOk handlers raise the flag KfileOK, so a cancelled
' dialog leaves the input path unchanged.
Imports System.IO

Public Class FL3DVol

    Dim Fz As String
    Dim RmTotal As Single     '全部の質量
    dim VTotal As single      '全体積
    Dim XGS As Single
    Dim YGS As Single
    Dim ZGS As Single
    Dim SWeight() As Single

    Private Sub CalcExe()
        '
        '   体積と質量そして重心位置を求める
        '
        Dim k As Integer
        ' These accumulators start at zero because VB initializes locals. ElemCalc adds into them
        ' ByRef, so they hold sums over all elements, not per element.
        Dim rmxv As Single
        Dim rmyv As Single
        Dim rmzv As Single
        Dim VBuf As Single

        Dim Rvx As Integer
        '
        '   ガウス点と重みを設定する
        '
        Call GausSetStd()
        '
        '   全体積と全体質量をゼロに初期化
        '
        RmTotal = 0.0
        VTotal = 0.0
        Rvx = 0
        '
        '   各要素の体積を積分する
        '
        For k = 1 To Nelem
            ' Elements are integrated only when KindElem is 0, and the test does not depend on k.
            If (KindElem = 0) Then
                Call ElemCalc(k, rmxv, rmyv, rmzv, VBuf)
            End If
            '
            '   問題経過表示
            '
            If (Rvx < 99) Then
                Rvx = Rvx + 1
            Else
                ' With Rvx starting at 0, the first 99 elements only count up to 99 and the 100th
                ' reaches this branch, so the message loop runs once per 100 elements.
                Application.DoEvents()
                Rvx = 0
            End If
        Next k
        '
        '   総質量と重心の位置を求める
        '
        XGS = rmxv / VBuf
        YGS = rmyv / VBuf
        ZGS = rmzv / VBuf
        VTotal = VBuf
        ' Mass assumes the single density Rou applies to the whole volume.
        RmTotal = Rou * VTotal
        '
        '   結果を出力する
        '
        Call ResFile1U()
        Label2.Visible = False
    End Sub

    ''' <summary>
    ''' Copies the element's 20 node coordinates into XE/YE/ZE, then visits an Ngaus×Ngaus×Ngaus
    ''' grid of Gauss points. At each point, dVol is the Jacobian determinant times the three
    ''' weights, which is the volume that point stands for. That volume is added to vbuf, and its
    ''' moments are added using FL3DCom.XG/YG/ZG at index Jg. The local XG shadows FL3DCom.XG, so
    ''' the module name must be written out.
    ''' </summary>
    Private Sub ElemCalc(ByVal ie As Integer, _
                         ByRef rmxv As Single, _
                         ByRef rmyv As Single, _
                         ByRef rmzv As Single, _
                         ByRef vbuf As Single)

        Dim Jg As Integer
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim dVol As Single
        Dim XG As Single
        Dim YG As Single
        Dim ZG As Single
        Dim detj As Double
        '
        '   節点番号と座標２０個
        '
        For J = 1 To 20
            K = NNelem(ie, J)
            XE(J) = Xdata(K)
            YE(J) = Ydata(K)
            ZE(J) = Zdata(K)
        Next J
        ' Jg restarts for each element and numbers points with L varying fastest. With Ngaus=2,
        ' (J,K,L)=(1,2,1) gives Jg=3.
        Jg = 0
        '
        '   ガウスの積分の数の３回ループ
        '
        For J = 1 To Ngaus

            XG = PosGaus(J)

            For K = 1 To Ngaus

                YG = PosGaus(K)

                For L = 1 To Ngaus

                    Jg = Jg + 1

                    ZG = PosGaus(L)

                    Call ShapeFunc(1, XG, YG, ZG)
                    '
                    '   ヤコビアン行列式を求める
                    '
                    Call JacobElem(ie, 1, Jg, detj)
                    '
                    '   重み掛けして足す
                    '
                    dVol = detj * WeightG(J) * WeightG(K) * WeightG(L)
                    vbuf = vbuf + dVol
                    rmxv = rmxv + dVol * FL3DCom.XG(Jg)
                    rmyv = rmyv + dVol * FL3DCom.YG(Jg)
                    rmzv = rmzv + dVol * FL3DCom.ZG(Jg)
                Next L
            Next K
        Next J
    End Sub

    ''' <summary>
    ''' Writes the title, the input path, one line with volume and mass, and one line with the
    ''' centroid, followed by END. The writer is not in append mode, so an existing report is
    ''' replaced. Str adds a leading space to non-negative values.
    ''' </summary>
    Private Sub ResFile1U()
        Dim f As StreamWriter
        Dim Buf As String
        '
        '   結果を出力する
        '
        f = New StreamWriter(Fz)
        '
        '   タイトル
        '
        f.WriteLine("＜＜体積の計算結果＞＞")
        f.WriteLine(Title)
        Buf = "［入力データファイル］," & Fm
        f.WriteLine(Buf)
        '
        '   体積、質量、重心座標
        '
        f.WriteLine("-----------------------------------------------")

        Buf = "体積、質量"
        f.WriteLine(Buf)
        Buf = Str(VTotal) & ",  " & Str(RmTotal)
        f.WriteLine(Buf)
        Buf = "重心のX座標、Y座標、Z座標"
        f.WriteLine(Buf)
        Buf = Str(XGS) & ",  " & Str(YGS) & ",  " & Str(ZGS)
        f.WriteLine(Buf)

        f.WriteLine("END")
        f.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        '   計算の実行
        '
        Dim f As StreamReader
        Dim ierr As Integer

        Fm = TextBox1.Text
        Fz = TextBox2.Text
        '
        '   入力ファイルのオープンチェック
        '
        Try
            ' The file is opened only to prove it can be read, and is closed at once.
            f = New StreamReader(Fm)
            f.Close()
        Catch
            KfileOK = 0
            MsgBox("構造ファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
            Exit Sub
        End Try
        '
        '   計算中の表示
        '
        Label2.Visible = True
        '
        '   入力データの読み込み
        '
        ierr = 0
        ' Any exception from DfileInputU is folded into ierr = -1.
        Try
            Call DfileInputU(Fm)
        Catch ex As Exception
            ierr = -1
        End Try
        '
        '   入力ファイルの読込チェック
        '
        If (ierr < 0) Then
            KfileOK = 0
            Label2.Visible = False
            MsgBox("入力データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        '
        '   出力ファイルのオープンチェック
        '
        Try
            ' Opened for appending, so an existing file keeps its contents until ResFile1U
            ' writes it again.
            Dim fo As New StreamWriter(Fz, True)
            fo.Close()
        Catch
            Label2.Visible = False
            MsgBox("出力ファイルが開けません！" & vbCrLf & Fz, MsgBoxStyle.OkOnly, "オープンエラー")
            Exit Sub
        End Try
        '
        '   計算の実行
        '
        ' The buttons stay disabled: CalcExe yields to the message loop, and the form closes after it.
        Button1.Enabled = False : Button2.Enabled = False
        ' The form closes after the result box, so each run happens on a fresh form.
        Call CalcExe()
        MsgBox("計算が終了しました。" & vbCrLf & "体積" & vbCrLf & Str(VTotal), MsgBoxStyle.OkOnly, "計算確認")
        '
        '   終了
        '
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        '   終了する
        '
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '
        '   入力ファイル指定
        '
        Dim Fname As String = ""

        ' KfileOK is cleared first, so only the FileOk handler setting it to 1 counts as
        ' acceptance. A cancelled dialog leaves Fm and both text boxes as they were.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()

        If (KfileOK > 0) Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If (Fm <> "") Then
                Call FileName(Fm, Fname)
                ' Choosing a new input always replaces the output path with one derived from it.
                Fz = Fname & "-Vol.rep"
                TextBox2.Text = Fz
            End If
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '
        '   出力ファイル指定
        '
        Dim Buf As String
        Dim Fname As String = ""

        ' Fz is rebuilt from Fm before the dialog, so the dialog proposes the input-derived name
        ' rather than the current text box value.
        If (Fm <> "") Then
            Call FileName(Fm, Fname)
            Fz = Fname & "-Vol.rep"
        End If

        KfileOK = 0
        Buf = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = Buf & "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fz
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        If (KfileOK > 0) Then
            Fz = SaveFileDialog1.FileName
            TextBox2.Text = Fz
        End If
    End Sub

    Private Sub FL3DVol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '   フォームをロードする
        '
        Dim Fname As String = ""

        Label2.Visible = False

        ' TmpFileIn is consulted only when no input path is set yet. Afterwards both text boxes
        ' show Fm and its derived output name.
        If (Fm = "") Then
            Call TmpFileIn()
        End If

        TextBox1.Text = Fm
        If (Fm <> "") Then
            Call FileName(Fm, Fname)
            Fz = Fname & "-Vol.rep"
            TextBox2.Text = Fz
        Else
            TextBox2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' FileOk is raised only when the user accepts a file, which is what sets the flag read by
    ''' Button3_Click and Button4_Click.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
