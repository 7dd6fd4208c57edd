''' <summary>
''' Builds a post-processing launcher form: it checks that the files named in TextBox1 and TextBox2
''' open, loads the first through DfileInputU, and then acts on KindPost. Some values of KindPost
''' open a viewer form. Others run one of two jobs in this class. One job collects key lines from
''' the result file into CalcRes and offers to copy them to the clipboard. The other is a two-pass
''' rounding rewrite: a scan pass records the largest magnitude of each column group and per-column
''' settings from RoundPrep, and a writer then copies the file line by line through RoundTreat into
''' a buffer under DirOpen that replaces the chosen save name. KfileOK, set by the dialog FileOk
''' handlers, gates every dialog result, and Nout and Nside carry row counts from the scan to the
''' writer.
''' </summary>
Public Class FL3DPost
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ResDataTreat fills Nout and Nside, and ResDataTreat2 also counts Nside; the ResFileMake
    ''' writers read them back as loop bounds, so a writer is only valid after its matching scan in
    ''' the same call.
    ''' </summary>
    Private Nout, Nside As Integer

    ''' <summary>
    ''' CalcRes gets the title, then the min/max header and the 12 lines after it, then a ruled
    ''' line, then the inflow-total header and the 7 lines after it; these fixed counts assume that
    ''' layout.
    ''' </summary>
    Private Sub ResDataKeyDisp2U()

        Dim str1 As String
        Dim i As Integer

        Dim fp As System.IO.StreamReader
        fp = New System.IO.StreamReader(Fy)

        ' The first line is skipped and the second becomes Title, which also seeds CalcRes.
        str1 = fp.ReadLine
        Title = fp.ReadLine

        CalcRes = Title

        '最大・最小値データのヘッダを探す
        Do
            str1 = fp.ReadLine
            ' Reaching the end of the file before the header hands the open reader to
            ' ResultFileError and leaves CalcRes partly built, with no clipboard prompt.
            If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
        Loop While str1 <> "＜最大・最小値データ＞"
        CalcRes = CalcRes & Cr & str1

        ' The lines are appended with no end-of-file check; a missing line adds only a Cr.
        For i = 1 To 12
            str1 = fp.ReadLine
            CalcRes = CalcRes & Cr & str1
        Next

        '流入側合計の前後に罫線を表示
        str1 = "----------------------------------------"
        CalcRes = CalcRes & Cr & str1

        Do
            str1 = fp.ReadLine
            If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
        Loop While str1 <> "［流入側合計］"
        CalcRes = CalcRes & Cr & str1

        For i = 1 To 7
            str1 = fp.ReadLine
            CalcRes = CalcRes & Cr & str1
        Next

        CalcRes = CalcRes & Cr

        fp.Close()

        ' The question is added only to the prompt; the clipboard receives CalcRes alone.
        str1 = CalcRes & Cr & Cr & "クリップボードにコピーしますか？"
        If MsgBox(str1, MsgBoxStyle.YesNo, "解析結果の主要値表示") = MsgBoxResult.Yes Then
            Clipboard.SetData(DataFormats.Text, CalcRes)
        End If
    End Sub

    '解析結果の主要値表示　一般版
    Private Sub ResDataKeyDispU()

        ' This is the general variant, used when IncVisc is not 0; where the totals block goes
        ' depends on Mstat, and the length of the maximum block depends on KindTherm.
        Dim str1 As String
        Dim i, Nmax As Integer

        Dim fp As System.IO.StreamReader
        fp = New System.IO.StreamReader(Fy)

        str1 = fp.ReadLine
        Title = fp.ReadLine

        CalcRes = Title

        ' For Mstat = 1 the search runs Ntime times, so it stops at the Ntime-th inflow-total
        ' header; e.g. Ntime = 3 passes two earlier occurrences and shows the third.
        If Mstat = 1 Then '非定常解析の場合
            For i = 1 To Ntime
                '時刻データのヘッダを探す
                Do
                    str1 = fp.ReadLine
                    If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
                Loop While str1 <> "［流入側合計］"
            Next
            CalcRes = CalcRes & Cr & str1
            For i = 1 To 7
                str1 = fp.ReadLine
                CalcRes = CalcRes & Cr & str1
            Next

            '最大値データの前後に罫線を表示
            str1 = "----------------------------------------"
            CalcRes = CalcRes & Cr & str1
        End If

        '最大値データのヘッダを探す
        Do
            str1 = fp.ReadLine
            If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
        Loop While str1 <> "＜最大値データ＞"
        CalcRes = CalcRes & Cr & str1

        '出力項目数（物性値種類によって異なる）
        If KindTherm = 0 Then '等温流の場合
            ' The count includes the two lines after the header that ResDataTreat skips: 2 + 7
            ' rows gives 9 when isothermal, and 2 + 8 rows gives 10 otherwise, because
            ' ResDataTreat reads its fifth row only when KindTherm > 0.
            Nmax = 9
        Else '一般の場合
            Nmax = 10
        End If
        For i = 1 To Nmax
            str1 = fp.ReadLine
            CalcRes = CalcRes & Cr & str1
        Next

        ' With Mstat = 0 the totals come after the maximum data, so the search resumes where that
        ' block ended; a Mstat other than 0 or 1 shows neither totals block.
        If Mstat = 0 Then '定常解析の場合
            '流入側合計の前後に罫線を表示
            str1 = "----------------------------------------"
            CalcRes = CalcRes & Cr & str1

            Do
                str1 = fp.ReadLine
                If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
            Loop While str1 <> "［流入側合計］"
            CalcRes = CalcRes & Cr & str1
            For i = 1 To 7
                str1 = fp.ReadLine
                CalcRes = CalcRes & Cr & str1
            Next
        End If
        CalcRes = CalcRes & Cr

        fp.Close()

        str1 = CalcRes & Cr & Cr & "クリップボードにコピーしますか？"
        If MsgBox(str1, MsgBoxStyle.YesNo, "解析結果の主要値表示") = MsgBoxResult.Yes Then
            Clipboard.SetData(DataFormats.Text, CalcRes)
        End If
    End Sub

    '結果ファイルの端数処理
    Private Sub ResDataTreat()
        ' Scan pass for rounding: reads option flags and row counts from the file named by Fy and
        ' keeps five column maxima in dat1(1) to dat1(5), then lets the user pick an output name
        ' and runs the writer that matches Mstat.
        Dim str1, str2, fx As String
        Dim fp As System.IO.StreamReader
        Dim strings() As String
        Dim i, Itmp(5), Jtmp(5) As Integer
        Dim Xmax, r1, r2 As Single
        Dim dat1(5) As Single

        ' r1 scales each column's largest magnitude before RoundPrep; e.g. a maximum of 2500 gives
        ' r2 = 0.0025.
        r1 = 0.000001
        dat1(1) = 0
        dat1(2) = 0
        dat1(3) = 0
        dat1(4) = 0
        dat1(5) = 0

        fp = New System.IO.StreamReader(Fy)

        str1 = fp.ReadLine
        ' A first line longer than 20 characters sets Kreverse = 1; any other length sets 0.
        If Len(str1) > 20 Then
            Kreverse = 1
        Else
            Kreverse = 0
        End If

        str1 = fp.ReadLine

        str1 = fp.ReadLine

        ' The second comma field of the fourth line becomes Mstat; when it is positive, the fourth
        ' field of the fifth line becomes Nout, the repeat count that ResFileMakeTU needs.
        str1 = fp.ReadLine
        strings = str1.Split(",")
        Mstat = strings(1)
        If Mstat > 0 Then
            str1 = fp.ReadLine
            strings = str1.Split(",")
            Nout = strings(3)
        End If

        ' Each option scan reads forward until one of two marker lines appears: the first marker
        ' sets its flag and exits, the second ends the loop condition and is handled by the If
        ' that follows, and end of file goes to ResultFileError; the scans must stay in file order
        ' because the reader only moves forward.
        Do
            str1 = fp.ReadLine
            If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
            If str1 = "ニュートン流" Then
                KindFlow = 0
                Exit Do
            End If
        Loop While str1 <> "非ニュートン流"
        'KindFlow 1=非ニュートン流

        If str1 = "非ニュートン流" Then KindFlow = 1


        '等温流
        str1 = fp.ReadLine
        ' Unlike the other options, the line right after the flow kind is taken as it stands:
        ' anything but the isothermal marker gives KindTherm = 1.
        If str1 = "等温流" Then
            KindTherm = 0
        Else
            KindTherm = 1
        End If

        '壁面の自動設定
        Do
            str1 = fp.ReadLine
            If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
            If str1 = "壁面の自動設定有" Then
                KindWall = 0
                Exit Do
            End If
        Loop While str1 <> "壁面の自動設定なし"
        'KindWall 0=自動設定 1=なし

        If str1 = "壁面の自動設定なし" Then KindWall = 1

        '対流項
        Do
            str1 = fp.ReadLine
            If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
            If str1 = "対流項なし" Then
                Kconv = 0
                Exit Do
            End If
        Loop While str1 <> "対流項有り"
        ' 対流項の有無(0=無し 1=有り)

        If str1 = "対流項有り" Then Kconv = 1

        '要素面の流出入量（非定常の場合）
        If Mstat > 0 Then
            ' Transient files list element-face rows before the maximum data; one line after the
            ' header is skipped, then rows are counted until a first field of at least 7
            ' characters, e.g. a 4-character first field counts and a 7-character one stops the
            ' count.
            Do
                str1 = fp.ReadLine
                If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
            Loop While str1 <> "＊＊ 要素面の流出入量の出力 ＊＊"
            str1 = fp.ReadLine
            Nside = 0
            Do
                str1 = fp.ReadLine
                If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
                strings = str1.Split(",")
                If Len(strings(0)) >= 7 Then Exit Do
                Nside = Nside + 1
            Loop

        End If

        '最大値データ
        Do
            str1 = fp.ReadLine
            If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
        Loop While str1 <> "＜最大値データ＞"
        ' Two lines after the maximum header are skipped before the value rows.
        str1 = fp.ReadLine
        str1 = fp.ReadLine

        ' Row 5 is present only for non-isothermal results; rows 1 and 2 share dat1(1) as the
        ' larger magnitude, row 4 sets dat1(2), rows 6 to 8 set dat1(3) to dat1(5), and rows 3 and
        ' 5 are read but not kept; e.g. -3.2 and 1.5 give dat1(1) = 3.2.
        For i = 1 To 8
            If i <> 5 Or (i = 5 And KindTherm > 0) Then
                str1 = fp.ReadLine
                strings = str1.Split(",")
                Xmax = Math.Abs(CSng(strings(1)))
                If i <= 2 Then
                    If Xmax > dat1(1) Then dat1(1) = Xmax
                ElseIf i = 4 Then
                    dat1(i - 2) = Xmax
                ElseIf i > 5 Then
                    dat1(i - 3) = Xmax
                End If
            End If
        Next

        ' Steady files put the face rows after the maximum data, so the same count runs here after
        ' two skipped lines; Nout is not read for them.
        If Mstat = 0 Then '定常解析の場合
            str1 = fp.ReadLine
            str1 = fp.ReadLine
            Nside = 0
            Do
                str1 = fp.ReadLine
                If str1 Is Nothing Then ResultFileError(fp) : Exit Sub
                strings = str1.Split(",")
                If Len(strings(0)) >= 7 Then Exit Do
                Nside = Nside + 1
            Loop
        End If

        fp.Close()

        ' A column whose maximum is zero skips RoundPrep, so its Itmp and Jtmp stay 0 when they
        ' are passed to the writer as kind and nx.
        For i = 1 To 5

            r2 = dat1(i) * r1
            If r2 <> 0 Then
                RoundPrep(Itmp(i), Jtmp(i), r2)
            End If
        Next

        ' KfileOK is cleared first so that only SaveFileDialog1_FileOk, which sets it to 1, lets
        ' the write proceed; cancelling leaves 0 and nothing is written.
        KfileOK = 0
        str1 = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = str1 & "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        If KfileOK > 0 Then

            fx = SaveFileDialog1.FileName
            ' The writer fills a buffer under DirOpen, which is then copied over the chosen name;
            ' the writer has already read Fy to the end, so choosing Fy itself as the target still
            ' works.
            str2 = DirOpen & "\ResFileBuf.dat"

            ' Mstat = 0 uses the single-pass writer; any other value uses the per-step writer that
            ' depends on Nout.
            If Mstat = 0 Then
                ResFileMakeU(Fy, str2, Itmp, Jtmp)

            Else
                ResFileMakeTU(Fy, str2, Itmp, Jtmp)
            End If

            ' The target is removed first because File.Copy without an overwrite flag fails when
            ' the destination exists.
            If System.IO.File.Exists(fx) Then
                System.IO.File.Delete(fx)
            End If
            System.IO.File.Copy(str2, fx)
            System.IO.File.Delete(str2)
            str1 = "端数処理した解析結果のファイル出力が終了しました。"
            MsgBox(str1, MsgBoxStyle.OkOnly, "ファイル出力理完了")

        End If

    End Sub
    ''' <summary>
    ''' Variant used when IncVisc = 0: legacy Input reads one comma field per call, and each row is
    ''' read as a label, a Single and an integer; dat1(1) keeps the larger of 2 rows, dat1(2) the
    ''' larger of rows 1 and 3 out of 6, and dat1(3) the larger of 2 rows.
    ''' </summary>
    Private Sub ResDataTreat2()


        Dim str1, str2, fx As String
        Dim i, ii, fp, Itmp(5), Jtmp(5) As Integer
        Dim Xmax, Xabs, r1, r2 As Single
        Dim dat1(5) As Single

        r1 = 0.000001
        str1 = ""
        ' FreeFile supplies an unused file number for the FileOpen, Input and LineInput calls.
        fp = FreeFile()

        FileOpen(fp, Fy, OpenMode.Input)

        Do
            ' End of file before the header closes the file and shows a message box, rather than
            ' calling ResultFileError.
            If EOF(fp) Then FileClose(fp) : MsgBox("結果データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー") : Exit Sub
            Input(fp, str1)
        Loop While str1 <> "＜最大・最小値データ＞"
        str1 = LineInput(fp)
        str1 = LineInput(fp)
        dat1(1) = 0
        dat1(2) = 0
        dat1(3) = 0
        For i = 1 To 2
            Input(fp, str1)
            Input(fp, Xmax)
            If i = 1 Then
                dat1(1) = Math.Abs(Xmax)
            Else
                Xabs = Math.Abs(Xmax)
                If Xabs > dat1(1) Then
                    dat1(1) = Xabs
                End If
            End If
            Input(fp, ii)
        Next

        For i = 1 To 6
            Input(fp, str1)
            Input(fp, Xmax)
            Select Case i
                Case 1
                    dat1(2) = Math.Abs(Xmax)
                Case 3
                    Xabs = Math.Abs(Xmax)
                    If Xabs > dat1(2) Then
                        dat1(2) = Xabs
                    End If

            End Select
            Input(fp, ii)
        Next
        For i = 1 To 2
            Input(fp, str1)
            Input(fp, Xmax)
            If i = 1 Then
                dat1(3) = Math.Abs(Xmax)
            Else
                Xabs = Math.Abs(Xmax)
                If Xabs > dat1(3) Then
                    dat1(3) = Xabs
                End If
            End If
            Input(fp, ii)
        Next

        ' Three lines are skipped to reach the element-face rows.
        str1 = LineInput(fp)
        str1 = LineInput(fp)
        str1 = LineInput(fp)
        '要素面の流出入量
        Do
            ' Each face row is five fields; Nside grows as soon as the first integer is read, and
            ' the loop ends only when an Input call throws, as on a non-numeric field or at end of
            ' file.
            Try
                Input(fp, ii)
                Nside = Nside + 1
                Input(fp, ii)
                Input(fp, Xmax) : Input(fp, Xmax)
                Input(fp, Xmax)
            Catch ex As Exception
                Exit Do
            End Try
        Loop

        FileClose(fp)

        ' Only three columns are prepared, matching the kind(1) to kind(3) indexes that
        ' ResFileMake2U reads.
        For i = 1 To 3

            r2 = dat1(i) * r1
            If r2 <> 0 Then
                RoundPrep(Itmp(i), Jtmp(i), r2)
            End If
        Next


        KfileOK = 0
        str1 = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = str1 & "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        fx = SaveFileDialog1.FileName
        If KfileOK > 0 Then
            str2 = DirOpen & "\ResFileBuf.dat"
            ResFileMake2U(Fy, str2, Itmp, Jtmp)

            If System.IO.File.Exists(fx) Then
                System.IO.File.Delete(fx)
            End If
            System.IO.File.Copy(str2, fx)
            System.IO.File.Delete(str2)
            str1 = "端数処理した解析結果のファイル出力が終了しました。"
            MsgBox(str1, MsgBoxStyle.OkOnly, "ファイル出力理完了")

        End If
    End Sub

    '結果ファイルの端数処理
    Private Sub ResFileMake2U(ByVal fyy As String, ByVal fxx As String, ByVal kind() As Integer, ByVal nx() As Integer)

        ' Copies fyy to fxx line by line and rewrites only numeric rows at fixed positions: Npoint
        ' node rows, 2/6/2 maximum rows, Nside face rows and two total rows, then the rest
        ' unchanged; row counts are not checked against headers, so Npoint and Nside must match
        ' the file.
        Dim fp As System.IO.StreamReader
        Dim fb As System.IO.StreamWriter
        Dim str1 As String
        Dim i, j, ntmp, Nmax As Integer
        Dim dat1 As Single
        Dim strings() As String

        '入力計算結果ファイルのOpen
        ntmp = kind(1)
        Nmax = nx(1)

        fp = New System.IO.StreamReader(fyy)

        '端数処理計算結果ファイルのOpen
        fb = New System.IO.StreamWriter(fxx)

        '節点の結果処理
        Do
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Loop While str1 <> "＊＊ 節点の結果出力 ＊＊"

        str1 = fp.ReadLine
        fb.WriteLine(str1)

        ' Each node row keeps field 0 as text; field 1 uses kind(1), fields 2 to 4 use kind(2) and
        ' field 5 uses kind(3), the same groups whose maxima ResDataTreat2 gathered.
        For i = 1 To Npoint
            str1 = fp.ReadLine
            strings = str1.Split(",")
            str1 = strings(0)
            For j = 1 To 5

                dat1 = strings(j)

                If j = 1 Then
                    RoundTreat(kind(1), nx(1), dat1)
                ElseIf j = 5 Then
                    RoundTreat(kind(3), nx(3), dat1)
                Else
                    RoundTreat(kind(2), nx(2), dat1)
                End If

                ' Str gives non-negative numbers a leading space, so 1.5 becomes " 1.5" and
                ' positive and negative values share a sign position.
                str1 = str1 & ",  " & Str(dat1)

            Next
            fb.WriteLine(str1)
        Next

        For j = 1 To 4
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Next

        ' Maximum rows are rebuilt from fields 0 to 2 only; anything after the third field is
        ' dropped.
        For j = 1 To 2

            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            RoundTreat(kind(1), nx(1), dat1)
            str1 = strings(0) & ",  " & Str(dat1)
            str1 = str1 & ",  " & strings(2)

            fb.WriteLine(str1)
        Next

        For j = 1 To 6
            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            RoundTreat(kind(2), nx(2), dat1)
            str1 = strings(0) & ",  " & Str(dat1)
            str1 = str1 & ",  " & strings(2)

            fb.WriteLine(str1)
        Next

        For j = 1 To 2
            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            RoundTreat(kind(3), nx(3), dat1)
            str1 = strings(0) & ",  " & Str(dat1)
            str1 = str1 & ",  " & strings(2)

            fb.WriteLine(str1)
        Next

        For j = 1 To 2
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Next

        ' Face rows keep fields 0 and 1 as text, pass fields 2 and 3 through Single and Str
        ' without rounding, and round field 4 with kind(2).
        For i = 1 To Nside
            str1 = fp.ReadLine
            strings = str1.Split(",")
            str1 = strings(0) & ",  " & strings(1)

            For j = 1 To 3
                dat1 = strings(j + 1)
                If j = 3 Then
                    RoundTreat(kind(2), nx(2), dat1)

                End If
                str1 = str1 & ",  " & Str(dat1)

            Next
            fb.WriteLine(str1)
        Next

        ' Each total block is three copied lines and then one label and value, where the value is
        ' rounded with kind(1) and rejoined with a bare comma.
        For i = 1 To 2
            For j = 1 To 3
                str1 = fp.ReadLine
                fb.WriteLine(str1)
            Next

            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            RoundTreat(kind(1), nx(1), dat1)
            str1 = strings(0) & "," & Str(dat1)

            fb.WriteLine(str1)
        Next

        ' Peek returns -1 at end of stream, so everything after the last rewritten row is copied
        ' unchanged.
        Do While fp.Peek <> -1
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Loop

        fp.Close()
        fb.Close()

    End Sub
    ''' <summary>
    ''' Transient writer: after the velocity header it makes Nout + 1 passes, where pass 0 holds
    ''' only the node rows plus one copied line, and each later pass adds a 3-line heading, the node
    ''' rows, a second node block, face rows and two totals; e.g. Nout = 2 writes the node rows
    ''' three times, and kind and nx use indexes 1 to 5 from ResDataTreat.
    ''' </summary>
    Private Sub ResFileMakeTU(ByVal fyy As String, ByVal fxx As String, ByVal kind() As Integer, ByVal nx() As Integer)

        Dim fp As System.IO.StreamReader
        Dim fb As System.IO.StreamWriter
        Dim str1 As String
        Dim i, j, k, ii As Integer
        Dim dat1 As Single
        Dim strings() As String

        '入力計算結果ファイルのOpen

        fp = New System.IO.StreamReader(fyy)

        '端数処理計算結果ファイルのOpen
        fb = New System.IO.StreamWriter(fxx)

        Do
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Loop While str1 <> "＊＊ 速度・圧力等の出力 ＊＊"

        str1 = fp.ReadLine
        fb.WriteLine(str1)

        For ii = 0 To Nout
            If ii > 0 Then
                For j = 1 To 3
                    str1 = fp.ReadLine
                    fb.WriteLine(str1)
                Next
            End If
            For i = 1 To Npoint
                str1 = fp.ReadLine
                strings = str1.Split(",")
                ' Field 0 is replaced by Str(i), so node rows are renumbered from 1 in file order
                ' rather than copied.
                str1 = Str(i)
                For j = 1 To 4

                    dat1 = strings(j)

                    If j <= 3 Then
                        RoundTreat(kind(1), nx(1), dat1)
                    Else
                        RoundTreat(kind(2), nx(2), dat1)
                    End If

                    str1 = str1 & ",  " & Str(dat1)

                Next
                ' With heat transfer a fifth value is appended as read, without rounding.
                If KindTherm > 0 Then

                    dat1 = strings(5)
                    str1 = str1 & ",  " & Str(dat1)

                End If
                fb.WriteLine(str1)
            Next
            If ii > 0 Then
                For j = 1 To 2
                    str1 = fp.ReadLine
                    fb.WriteLine(str1)
                Next

                For i = 1 To Npoint
                    str1 = fp.ReadLine
                    strings = str1.Split(",")
                    str1 = Str(i)
                    For j = 1 To 3

                        dat1 = strings(j)

                        Select Case j
                            Case 1
                                RoundTreat(kind(3), nx(3), dat1)
                            Case 2
                                ' The second field is rounded only for non-Newtonian flow;
                                ' otherwise it is only reformatted by Str.
                                If KindFlow > 0 Then
                                    RoundTreat(kind(4), nx(4), dat1)
                                End If
                            Case 3
                                RoundTreat(kind(5), nx(5), dat1)
                        End Select


                        str1 = str1 & ",  " & Str(dat1)

                    Next
                    fb.WriteLine(str1)
                Next

                For j = 1 To 2
                    str1 = fp.ReadLine
                    fb.WriteLine(str1)
                Next

                For i = 1 To Nside
                    str1 = fp.ReadLine
                    strings = str1.Split(",")
                    str1 = strings(0) & ",  " & strings(1)

                    For j = 1 To 3
                        dat1 = strings(j + 1)
                        If j = 3 Then
                            ' Field 4 of each face row is rounded with kind(1) in this writer.
                            RoundTreat(kind(1), nx(1), dat1)

                        End If
                        str1 = str1 & ",  " & Str(dat1)

                    Next
                    fb.WriteLine(str1)
                Next
                '流入側合計
                For i = 1 To 2
                    For j = 1 To 3
                        str1 = fp.ReadLine
                        fb.WriteLine(str1)
                    Next

                    str1 = fp.ReadLine
                    strings = str1.Split(",")
                    dat1 = strings(1)
                    RoundTreat(kind(1), nx(1), dat1)
                    str1 = strings(0) & "," & Str(dat1)


                    fb.WriteLine(str1)
                Next
            End If
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Next

        For j = 1 To 3
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Next
        ' Ndim rows are laid out in fixed columns, with Space padding the value to start after
        ' column 10, the integer after column 30 and the last value after column 42; e.g. the
        ' label U gives "U,  " of 4 characters plus 6 spaces, and each prefix must stay within its
        ' mark because Space does not accept a negative count.
        For i = 1 To Ndim

            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            ' Only the first three of these rows are rounded, with kind(1).
            If i <= 3 Then
                RoundTreat(kind(1), nx(1), dat1)
            End If
            k = strings(2)

            str1 = strings(0) & ",  "
            str1 = str1 & Space(10 - Len(str1)) & Str(dat1) & ",  "
            str1 = str1 & Space(30 - Len(str1)) & Str(k) & ",  "

            dat1 = strings(3)
            str1 = str1 & Space(42 - Len(str1)) & Str(dat1)

            fb.WriteLine(str1)

        Next

        If KindTherm > 0 Then
            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            k = strings(2)

            str1 = strings(0) & ",  "
            str1 = str1 & Space(10 - Len(str1)) & Str(dat1) & ",  "
            str1 = str1 & Space(30 - Len(str1)) & Str(k) & ",  "

            dat1 = strings(3)
            str1 = str1 & Space(42 - Len(str1)) & Str(dat1)

            fb.WriteLine(str1)

        End If

        ' The three rows after the optional thermal row use the same columns without rounding.
        For i = 1 To 3

            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            k = strings(2)

            str1 = strings(0) & ",  "
            str1 = str1 & Space(10 - Len(str1)) & Str(dat1) & ",  "
            str1 = str1 & Space(30 - Len(str1)) & Str(k) & ",  "

            dat1 = strings(3)
            str1 = str1 & Space(42 - Len(str1)) & Str(dat1)

            fb.WriteLine(str1)
        Next

        Do While fp.Peek <> -1
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Loop

        fp.Close()
        fb.Close()

    End Sub
    ''' <summary>
    ''' Steady writer: the node handling matches ResFileMakeTU but runs once, Ndim rows have three
    ''' columns, and face rows and the two totals come at the end; the counts of copied lines
    ''' between sections (2, 4, 2) are fixed, so the file must follow this layout exactly.
    ''' </summary>
    Private Sub ResFileMakeU(ByVal fyy As String, ByVal fxx As String, ByVal kind() As Integer, ByVal nx() As Integer)

        Dim fp As System.IO.StreamReader
        Dim fb As System.IO.StreamWriter
        Dim str1 As String
        Dim i, j, k As Integer
        Dim dat1 As Single
        Dim strings() As String

        '入力計算結果ファイルのOpen

        fp = New System.IO.StreamReader(fyy)

        '端数処理計算結果ファイルのOpen
        fb = New System.IO.StreamWriter(fxx)

        Do
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Loop While str1 <> "＊＊ 速度・圧力等の出力 ＊＊"

        str1 = fp.ReadLine
        fb.WriteLine(str1)

        For i = 1 To Npoint
            str1 = fp.ReadLine
            strings = str1.Split(",")
            str1 = Str(i)
            For j = 1 To 4

                dat1 = strings(j)

                If j <= 3 Then
                    RoundTreat(kind(1), nx(1), dat1)
                Else
                    RoundTreat(kind(2), nx(2), dat1)
                End If

                str1 = str1 & ",  " & Str(dat1)

            Next
            If KindTherm > 0 Then

                dat1 = strings(5)

                str1 = str1 & ",  " & Str(dat1)

            End If
            fb.WriteLine(str1)
        Next

        For j = 1 To 2
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Next

        For i = 1 To Npoint
            str1 = fp.ReadLine
            strings = str1.Split(",")
            str1 = Str(i)
            For j = 1 To 3

                dat1 = strings(j)

                Select Case j
                    Case 1
                        RoundTreat(kind(3), nx(3), dat1)
                    Case 2
                        If KindFlow > 0 Then
                            RoundTreat(kind(4), nx(4), dat1)
                        End If
                    Case 3
                        RoundTreat(kind(5), nx(5), dat1)
                End Select


                str1 = str1 & ",  " & Str(dat1)

            Next
            fb.WriteLine(str1)
        Next

        For j = 1 To 4
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Next

        For i = 1 To Ndim

            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            If i <= 3 Then
                RoundTreat(kind(1), nx(1), dat1)
            End If
            k = strings(2)

            str1 = strings(0) & ",  "
            str1 = str1 & Space(10 - Len(str1)) & Str(dat1) & ",  "
            ' Steady rows carry only the label, value and integer; there is no column at 42.
            str1 = str1 & Space(30 - Len(str1)) & Str(k)


            fb.WriteLine(str1)

        Next

        If KindTherm > 0 Then
            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            k = strings(2)
            str1 = strings(0) & ",  "
            str1 = str1 & Space(10 - Len(str1)) & Str(dat1) & ",  "
            str1 = str1 & Space(30 - Len(str1)) & Str(k)


            fb.WriteLine(str1)

        End If

        For i = 1 To 3

            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            k = strings(2)
            str1 = strings(0) & ",  "
            str1 = str1 & Space(10 - Len(str1)) & Str(dat1) & ",  "
            str1 = str1 & Space(30 - Len(str1)) & Str(k)


            fb.WriteLine(str1)
        Next

        For j = 1 To 2
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Next

        For i = 1 To Nside
            str1 = fp.ReadLine
            strings = str1.Split(",")
            str1 = strings(0) & ",  " & strings(1)

            For j = 1 To 3
                dat1 = strings(j + 1)
                If j = 3 Then RoundTreat(kind(1), nx(1), dat1)

                str1 = str1 & ",  " & Str(dat1)

            Next
            fb.WriteLine(str1)
        Next

        For i = 1 To 2
            For j = 1 To 3
                str1 = fp.ReadLine
                fb.WriteLine(str1)
            Next

            str1 = fp.ReadLine
            strings = str1.Split(",")
            dat1 = strings(1)
            RoundTreat(kind(1), nx(1), dat1)
            str1 = strings(0) & "," & Str(dat1)


            fb.WriteLine(str1)
        Next

        Do While fp.Peek <> -1
            str1 = fp.ReadLine
            fb.WriteLine(str1)
        Loop

        fp.Close()
        fb.Close()

    End Sub
    ''' <summary>
    ''' Each early Exit Sub leaves the form open so the paths can be corrected; only a completed
    ''' dispatch reaches Me.Close.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fp As System.IO.StreamReader
        Dim str9, fx As String
        Dim i, Nkey As Integer

        str9 = ""

        Fm = TextBox1.Text
        Fy = TextBox2.Text

        ' i = 1 checks Fm and i = 2 checks Fy, by opening and closing a reader on each; the
        ' message names the one that failed.
        For i = 1 To 2
            If i = 1 Then
                fx = Fm
            Else
                fx = Fy
            End If
            Try
                fp = New System.IO.StreamReader(fx)
                fp.Close()

            Catch
                If i = 1 Then
                    str9 = "入力"
                Else
                    str9 = "結果"
                End If
                KfileOK = 0
                str9 = str9 & "データファイルが開けません！"
                MsgBox(str9, MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End Try
        Next

        Nkey = 0
        ' Any exception from DfileInputU becomes Nkey = -1 and a message, so a bad input file
        ' stops here, before TmpFileOut runs.
        Try
            DfileInputU(Fm)
        Catch ex As Exception
            Nkey = -1
        End Try

        If Nkey < 0 Then
            KfileOK = 0
            str9 = "入力データファイルを読み込めません！"
            MsgBox(str9, MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If

        '中間節点の除去
        If KindPost = 0 Or KindPost = 2 Then
            ' Only for vector modes 0 and 2: KvecStep becomes 2 when CheckBox1 is ticked and 1
            ' otherwise; FL3DPost_Load hides the box for the other modes.
            If CheckBox1.Checked Then
                KVecStep = 2
            Else
                KVecStep = 1
            End If
        End If

        TmpFileOut()
        CfileIn1U(Fy)
        ' Mstat is tested only after CfileIn1U(Fy) has run; slideshow modes 2 and 3 are refused
        ' for Mstat = 0.
        If Mstat = 0 And (KindPost = 2 Or KindPost = 3) Then
            str9 = "定常解析ではスライドショーを実行できません！"
            MsgBox(str9, MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If

        Elem3DPrep()


        ' Modes 0 and 6 pick their form by Mstat, and modes 4 and 5 run this class's routines,
        ' choosing the IncVisc = 0 variant or the general one.
        Select Case KindPost
            Case 0
                If Mstat = 0 Then
                    Dim fl6 As New FL3DPos6
                    fl6.Show()
                Else
                    Dim fl5 As New FL3DPos5
                    fl5.Show()
                End If
            Case 1
                Dim fl1 As New FL3DPos1
                fl1.Show()
            Case 2
                Dim fl5 As New FL3DPos5
                fl5.Show()
            Case 3
                Dim fl1 As New FL3DPos1
                fl1.Show()
            Case 4
                If IncVisc = 0 Then
                    ResDataTreat2()
                Else
                    ResDataTreat()
                End If
            Case 5
                If IncVisc = 0 Then
                    ResDataKeyDisp2U()
                Else
                    ResDataKeyDispU()
                End If
            Case 6
                If Mstat = 0 Then
                    Dim fl8 As New FL3DPos8
                    fl8.Show()
                Else
                    Dim fl5 As New FL3DPos5
                    fl5.Show()
                End If
        End Select

        ' The form closes after every mode, even when the rounding save dialog was cancelled.
        Me.Close()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim str1 As String
        str1 = ""

        ' Only an accepted dialog updates Fm, and Fy is then rebuilt as FileName's result with
        ' .rep appended, replacing whatever TextBox2 held.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm <> "" Then
                Call FileName(Fm, str1)
                Fy = str1 & ".rep"
                TextBox2.Text = Fy

            End If
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Picking a result file changes only Fy and leaves Fm as it is.
        KfileOK = 0
        Dim str1 As String
        str1 = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."

        OpenFileDialog1.Filter = str1 & "rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2
        If TextBox2.Text <> "" Then
            OpenFileDialog1.FileName = TextBox2.Text
        End If
        OpenFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            Fy = OpenFileDialog1.FileName
            TextBox2.Text = Fy

        End If

    End Sub

    Private Sub FL3DPost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str1 As String
        str1 = ""
        ' The label follows KindPost values 0 to 6, the same values that Button1_Click dispatches
        ' on.
        Select Case KindPost
            Case 0
                Label1.Text = "速度ベクトル図の作画"
            Case 1
                Label1.Text = "等高線図の作画"
            Case 2
                Label1.Text = "速度ベクトル図スライドショー"
            Case 3
                Label1.Text = "等高線図スライドショー"
            Case 4
                Label1.Text = "解析結果の端数処理"
            Case 5
                Label1.Text = "解析結果の主要値表示"
            Case 6
                Label1.Text = "外部領域への作用力の計算"

        End Select

        ' TmpFileIn is called only when Fm is empty, and Fy is derived from Fm only when Fy is
        ' also empty, so an existing Fy is kept.
        If Fm = "" Then Call TmpFileIn()

        TextBox1.Text = Fm
        If Fm <> "" And Fy = "" Then
            Call FileName(Fm, str1)
            Fy = str1 & ".rep"
        End If
        TextBox2.Text = Fy

        ' Vector modes start with KvecStep = 1 and the box unticked.
        If KindPost = 0 Or KindPost = 2 Then
            KVecStep = 1
            CheckBox1.Checked = False
        Else
            CheckBox1.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Both FileOk handlers set KfileOK = 1; callers clear it before ShowDialog and test it
    ''' afterwards to tell an accepted dialog from a cancelled one.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
