' Builds the settings form for plotting one result variable and reads a text result file to find
' that variable's smallest and largest node values. On load, IncVisc decides which reader runs.
' CfileInput2U reads one node block through VarData2U. CfileInputU reads the analysis type, the
' time settings and one block per output time through VarDataU. Every reader fills the shared Tfp
' array at indices 1 to Npoint and reports the range through ByRef z1 and z2, which prefill the
' Min and Max boxes. Button1 saves the display settings and opens the 3D or 2D plot form according
' to KindPost.
Imports System.IO
Public Class FL3DPos2
    Private Sub CfileInput2U(ByVal fxx As String, ByRef z1 As Single, ByRef z2 As Single)
        'ファイル データの読込（Result座標系なし用)
        Dim fs1 As String
        Dim sr1 As New StreamReader(fxx)
        ' Lines are skipped until the node results marker appears. Reaching the end of the file
        ' first hands the reader to ResultFileError and leaves the range outputs unset.
        Do While sr1.ReadLine <> "＊＊ 節点の結果出力 ＊＊"
            If sr1.EndOfStream Then ResultFileError(sr1, Me) : Exit Sub
        Loop
        ' The line after the marker is a header and is discarded, so VarData2U starts at the first
        ' node row.
        fs1 = sr1.ReadLine
        VarData2U(z1, z2, sr1)
        ' Only one block is read here, so progress jumps straight to 100.
        ProgressBar1.Value = 100
        sr1.Close()
    End Sub
    Private Sub CfileInputU(ByVal fxx As String, ByRef z1 As Single, ByRef z2 As Single)
        'ファイル データの読込（Result座標系なし用）
        Dim fs1 As String
        Dim sr1 As New StreamReader(fxx)
        Dim i, in1, nn1, ich As Integer
        Dim d1 As Single
        Dim line As String, split() As String
        '
        Do
            line = sr1.ReadLine
            If line Is Nothing Then ResultFileError(sr1, Me) : Exit Sub
            split = line.Split(","c)
        Loop While split(0) <> "解析種類（0:定常、1:非定常）"

        Mstat = CInt(split(1))
        If Mstat > 0 Then
            ' For a transient run, the next line holds TimeMax in field 1 and Ntime in field 3.
            line = sr1.ReadLine
            split = line.Split(","c)
            TimeMax = CSng(split(1))
            Ntime = CInt(split(3))
        End If
        ' A steady run reads one block. A transient run reads blocks 0 to Ntime for Kvalue below
        ' 3, or blocks 1 to Ntime otherwise.
        If Mstat = 0 Then
            in1 = 1
            nn1 = 1
        Else
            If Kvalue < 3 Then
                in1 = 0
            Else
                in1 = 1
            End If
            nn1 = Ntime
        End If

        ' ich is reset once, outside the loop, so VarDataU keeps one min/max across all time
        ' blocks instead of restarting for each one.
        ich = 0
        d1 = nn1 - in1 + 1
        For i = in1 To nn1
            ' Pressure, temperature and total speed come from the velocity/pressure block. Shear
            ' quantities come from the shear rate block.
            If Kvalue < 3 Or Kvalue = 5 Then
                Do While sr1.ReadLine <> "＊＊ 速度・圧力等の出力 ＊＊"
                    If sr1.EndOfStream Then ResultFileError(sr1, Me) : Exit Sub
                Loop
            Else
                Do While sr1.ReadLine <> "＊＊ 剪断速度等の出力 ＊＊"
                    If sr1.EndOfStream Then ResultFileError(sr1, Me) : Exit Sub
                Loop
            End If
            '
            fs1 = sr1.ReadLine
            VarDataU(ich, z1, z2, sr1)
            ' With in1=0 and Ntime=4, d1 is 5, so progress is 20 after block 0 and 100 after block
            ' 4. With in1=1 and Ntime=4, d1 is 4, so progress is 25 after block 1.
            ProgressBar1.Value = (100 * ((i + 1.0) - in1)) / d1
            Application.DoEvents()
        Next

        sr1.Close()

    End Sub
    ''' <summary>
    ''' Reads Npoint records with VB's Input from file number ii and keeps the same column layout
    ''' and selection as VarDataU.
    ''' </summary>
    Private Sub VarData(ByRef ic As Integer, ByVal ii As Integer, ByRef z1 As Single, ByRef z2 As Single)
        '変数値の取得
        Dim ip, i1 As Integer
        Dim x, y, z As Single
        Dim v1, v2 As Single
        '
        For i1 = 1 To Npoint
            Input(ii, ip)
            Input(ii, x)
            Input(ii, y)
            Input(ii, z)
            Select Case Kvalue
                Case Is < 3
                    Input(ii, v1)
                    If KindTherm > 0 Then
                        Input(ii, v2)
                    End If
                    '
                    If Kvalue = 1 Then
                        Tfp(i1) = v1
                    Else
                        Tfp(i1) = v2
                    End If
                    '
                Case Is = 5
                    '変数として全速を使用
                    Input(ii, v1)
                    If KindTherm > 0 Then
                        Input(ii, v2)
                    End If
                    ' For Kvalue 5 the node value is the vector length of x, y and z. For example,
                    ' (3,4,0) gives 5.
                    Tfp(i1) = Math.Sqrt((x * x) + (y * y) + (z * z))
                Case 3
                    Tfp(i1) = x
                Case Else
                    Tfp(i1) = z
            End Select
            '
            If ic = 0 Then
                z1 = Tfp(i1)
                z2 = z1
                ic = 1
            Else
                If Tfp(i1) < z1 Then
                    z1 = Tfp(i1)
                ElseIf Tfp(i1) > z2 Then
                    z2 = Tfp(i1)
                End If
            End If
            '
        Next
    End Sub
    ''' <summary>
    ''' Reads six values per node from file number ii; ic is local, so the range starts fresh on
    ''' every call.
    ''' </summary>
    Private Sub VarData2(ByVal ii As Integer, ByRef z1 As Single, ByRef z2 As Single)
        '変数値の取得（Result座標系なし用）
        Dim ip, i1, ic As Integer
        Dim p, x, y, z, tt As Single
        '
        ic = 0
        For i1 = 1 To Npoint
            Input(ii, ip)
            Input(ii, p)
            Input(ii, x)
            Input(ii, y)
            Input(ii, z)
            Input(ii, tt)
            Select Case Kvalue
                Case 1
                    '圧力
                    Tfp(i1) = tt
                Case 2
                    '温度
                    Tfp(i1) = p
                Case 5
                    '全速
                    Tfp(i1) = Math.Sqrt((x * x) + (y * y) + (z * z))
            End Select
            '
            If ic = 0 Then
                z1 = Tfp(i1)
                z2 = z1
                ic = 1
            Else
                If Tfp(i1) < z1 Then
                    z1 = Tfp(i1)
                ElseIf Tfp(i1) > z2 Then
                    z2 = Tfp(i1)
                End If
            End If
            '
        Next
    End Sub
    ''' <summary>
    ''' Each row is read as index, p, x, y, z, tt at fields 0 to 5, and field 0 is not used. Kvalue
    ''' 1 takes tt and Kvalue 2 takes p. Other Kvalue cases assign nothing, so Tfp keeps its earlier
    ''' contents.
    ''' </summary>
    Private Sub VarData2U(ByRef z1 As Single, ByRef z2 As Single, ByVal sr As StreamReader)
        '変数値の取得（Result座標系なし用）テキスト形式
        Dim i1, ic As Integer
        Dim p, x, y, z, tt As Single
        Dim line As String, split() As String
        '
        ic = 0
        For i1 = 1 To Npoint
            line = sr.ReadLine
            split = line.Split(","c)
            p = CSng(split(1))
            x = CSng(split(2))
            y = CSng(split(3))
            z = CSng(split(4))
            tt = CSng(split(5))
            Select Case Kvalue
                Case 1
                    '圧力
                    Tfp(i1) = tt
                Case 2
                    '温度
                    Tfp(i1) = p
                Case 5
                    '全速
                    Tfp(i1) = Math.Sqrt((x * x) + (y * y) + (z * z))
            End Select
            '
            If ic = 0 Then
                z1 = Tfp(i1)
                z2 = z1
                ic = 1
            Else
                If Tfp(i1) < z1 Then
                    z1 = Tfp(i1)
                ElseIf Tfp(i1) > z2 Then
                    z2 = Tfp(i1)
                End If
            End If
            '
        Next
    End Sub
    ''' <summary>
    ''' ic is ByRef so the caller's flag survives between time blocks. Fields 1 to 3 feed x, y and
    ''' z. Field 4 always holds v1, and field 5 holds v2 only when KindTherm is above 0.
    ''' </summary>
    Private Sub VarDataU(ByRef ic As Integer, ByRef z1 As Single, ByRef z2 As Single, ByVal sr As StreamReader)
        '変数値の取得（Result座標系なし用）テキスト形式
        Dim i1 As Integer
        Dim x, y, z As Single
        Dim v1, v2 As Single
        Dim line As String, split() As String
        '
        For i1 = 1 To Npoint
            line = sr.ReadLine
            split = line.Split(","c)
            x = CSng(split(1))
            y = CSng(split(2))
            z = CSng(split(3))
            Select Case Kvalue
                Case Is < 3
                    v1 = CSng(split(4))
                    If KindTherm > 0 Then
                        v2 = CSng(split(5))
                    End If
                    '
                    If Kvalue = 1 Then
                        Tfp(i1) = v1
                    Else
                        ' Kvalue 2 uses the second value, which is only read when KindTherm is
                        ' above 0.
                        Tfp(i1) = v2
                    End If
                    '
                Case Is = 5
                    '変数として全速を使用
                    v1 = CSng(split(4))
                    If KindTherm > 0 Then
                        v2 = CSng(split(5))
                    End If
                    Tfp(i1) = Math.Sqrt((x * x) + (y * y) + (z * z))
                Case 3
                    ' Kvalue 3 takes the first vector column and any other value, here Kvalue 4,
                    ' takes the third.
                    Tfp(i1) = x
                Case Else
                    Tfp(i1) = z
            End Select
            '
            If ic = 0 Then
                z1 = Tfp(i1)
                z2 = z1
                ic = 1
            Else
                If Tfp(i1) < z1 Then
                    z1 = Tfp(i1)
                ElseIf Tfp(i1) > z2 Then
                    z2 = Tfp(i1)
                End If
            End If
            '
        Next
    End Sub


    ''' <summary>
    ''' Copies the Min, Max and division count into shared settings that the opened plot form reads.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        VdispMin = CSng(TextBox1.Text)
        VdispMax = CSng(TextBox2.Text)
        NDisp = CInt(TextBox3.Text)
        If CheckBox1.Checked = True Then
            Kcolorfill = 1
        Else
            Kcolorfill = 0
        End If
        ' More than 20 divisions switches to a 256-step gradient and forces color fill on. For
        ' example, 30 becomes 256.
        If NDisp > 20 Then
            '分割数が20を超えたらQC256のグラデーションにする
            NDisp = 256
            Kcolorfill = 1
        End If
        '
        If (Mstat > 0) And (KindPost = 1) Then
            Ktime = Val(TextBox4.Text)
            If Ktime > Ntime Then
                MsgBox("指定の計算メッシュ番号がオーバーです！", , "入力エラー")
                Exit Sub
            End If
            If Ktime = 0 And Kvalue > 2 Then
                MsgBox("計算メッシュ番号0は指定できません！", , "入力エラー")
                Exit Sub
            End If
        End If
        If KindPost = 1 Then
            '３次元
            If CheckBox2.Checked = True Then
                KcontourPoint = 1
            Else
                KcontourPoint = 0
            End If
            Dim Fm3 As New FL3DPos3
            Fm3.Show()
        Else
            '２次元
            Dim Fm4 As New FL3DPos4
            Fm4.Show()
        End If
        '
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs each time the form gains focus. It pulls Ktime back to Ntime when Ktime is 0 or out of
    ''' range and shows the matching time. For example, TimeMax 10, Ntime 5 and Ktime 2 give 4.
    ''' </summary>
    Private Sub FL3DPos2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim s1, s2 As String
        Dim t1 As Single
        '
        If (Mstat > 0) And (KindPost = 1) Then
            s1 = "出力時間メッシュ数は" & Str(Ntime)
            s2 = "計算打切り時間は" & Str(TimeMax)
            Label10.Text = s1 & Space(6) & s2
            '
            If Ktime = 0 Or Ktime > Ntime Then
                Ktime = Ntime
            End If
            TextBox4.Text = LTrim(Str(Ktime))
            '
            t1 = TimeMax * Ktime / Ntime
            Label12.Text = "左記指定時の時間は" & Str(t1)
        End If
    End Sub

    Private Sub FL3DPos2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s1 As String
        Dim tt1, tt2 As Single
        '
        VdispMin = 0
        VdispMax = 0
        NDisp = 0
        ' NDisp was just set to 0, so the default of 10 divisions always applies.
        If NDisp = 0 Then
            NDisp = 10
        End If
        TextBox3.Text = CStr(NDisp)
        Label3.Text = "変数値メッシュを設定してください。"
        Kcolorfill = 1
        KcontourPoint = 1
        CheckBox1.Checked = True
        If KindPost = 1 Then
            CheckBox2.Checked = True
        Else
            CheckBox2.Visible = False
            CheckBox2.Enabled = False
        End If
        '
        s1 = "［対象変数］"
        Select Case Kvalue
            Case 1
                s1 = s1 & "圧力"
            Case 2
                s1 = s1 & "温度"
            Case 3
                s1 = s1 & "剪断速度"
            Case 4
                s1 = s1 & "剪断応力"
            Case 5
                s1 = s1 & "全速"
        End Select
        Label2.Text = s1
        s1 = ""
        Label4.Text = s1
        ' The time index controls are shown only for a transient run, and they are hidden when
        ' KindPost is 3.
        If (Mstat = 0) Or (KindPost = 3) Then
            Label10.Visible = False
            Label11.Visible = False
            Label12.Visible = False
            TextBox4.Visible = False
            TextBox4.Enabled = False
        Else
            Label10.Text = ""
            Label12.Text = ""
            TextBox4.Visible = True
            TextBox4.Enabled = True
        End If
        ' The form is shown before reading so the progress bar can update during the long file
        ' read.
        Me.Show()
        '変数値の取得
        ReDim Tfp(Npoint)
        If IncVisc = 0 Then
            Call CfileInput2U(Fy, tt1, tt2)
        Else
            Call CfileInputU(Fy, tt1, tt2)
        End If
        ' Both bounds are still 0 from the start of Load, so the Min and Max boxes always start at
        ' the range found in the file.
        If VdispMin = 0 And VdispMax = 0 Then
            VdispMin = tt1
            VdispMax = tt2
        End If
        TextBox1.Text = CStr(VdispMin)
        TextBox2.Text = CStr(VdispMax)
        Label4.Text = "   最小値" & Str(tt1) & "      最大値" & Str(tt2)
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim fs1 As String
        Dim t1 As Single
        Dim ip As Integer
        '
        fs1 = ""
        ' Enter (character 13) commits the index. Only the upper bound is checked here, and an
        ' accepted index updates the time label with TimeMax*Ktime/Ntime.
        If e.KeyChar = Chr(13) Then
            ip = 0
            Ktime = CInt(Val(TextBox4.Text))
            If Ktime > Ntime Then
                fs1 = "指定の計算メッシュ番号がオーバーです！"
                ip = 1
            Else
                t1 = TimeMax * Ktime / Ntime
                Label12.Text = "上記指定時の時間は" & Str(t1)
            End If
            '
            If ip > 0 Then
                MsgBox(fs1, , "入力エラー")
            End If
            '
        End If
    End Sub
End Class
