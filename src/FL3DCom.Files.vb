Imports System.IO

''' <summary>
''' The analysis data file (UTF-8 CSV): DfileInputU reads a whole file into FL3DCom, DfileOutputU
''' writes one. FL3DDat4.DfileInput2U reads the head (lines 1 to 8), the elements and the fixed
''' points and faces of the same file, so those parts keep its line positions and exact headings.
''' </summary>
Partial Module FL3DCom

    '----- 解析データファイルの見出し -----
    Private Const HdElem As String = "要素データ (要素番号、20節点番号)"
    ''' <summary>
    ''' These headings are shared by the reader and the writer, so a change here changes both sides
    ''' at once, but files written with the old text will no longer be found by DfSeek or by the
    ''' title loop.
    ''' </summary>
    Private Const HdCoord As String = "節点座標データ"
    Private Const HdBoundP As String = "速度・圧力固定の節点データ"
    Private Const HdBoundS As String = "速度・圧力固定の面のデータ"
    Private Const HdTempP As String = "温度固定の節点データ"
    Private Const HdTempS As String = "温度固定の面のデータ"
    Private Const HdFlux As String = "流入・流出境界の面のデータ"
    Private Const HdInitV As String = "速度・圧力の初期値データ"
    Private Const HdInitT As String = "温度の初期値データ"

    ''' <summary>
    ''' Reads the analysis data file fxx into the model. Everything is read into locals first and
    ''' copied into FL3DCom only after the whole file has been read, so a file that cannot be read
    ''' throws and leaves the model as it was. Fm, Fy and Fadd are not changed.
    ''' </summary>
    Public Sub DfileInputU(ByVal fxx As String)
        Dim ff As StreamReader
        Dim CC() As String
        Dim aa As String
        Dim I, J As Integer
        Dim kind, inc, np, ne, nbp, nbs, ntp, nts, nfl, kvs, kbf, ivd, itd, kpp As Integer
        Dim pstd, rho, rmu, cth, rlm As Single
        Dim av(5), ac(3) As Single
        Dim tit As String
        ' Every array is sized from a header count and indexed from 1, so index 0 is left unused.
        ' With a count of 0, an array still gets its single index-0 slot and its loop does not
        ' run.
        Dim nne(,), nrp(), jfp(,), ksr(,), jfs(,), ntr(), kst(,), ksf(,) As Integer
        Dim xd(), yd(), zd(), vfp(,), vfs(,), tfp(), tfs(), pnm(), vin(,), tin() As Single

        ' The file is opened before the Try. If opening fails, the exception leaves at once, with
        ' nothing to close and the model unchanged.
        ff = New StreamReader(fxx)
        Try
            '----- ヘッダー（位置固定） -----
            CC = DfLine(ff).Split(",")
            ' The first line must carry the exact label in field 0. Any other first line throws
            ' before anything further is read.
            If CC(0) <> "プログラム名" Or CC.Length < 2 Then
                Throw New Exception("本ソフトのUTF-8データファイルとは違います！")
            End If
            ' Trim lets the program name carry blanks around it.
            If CC(1).Trim <> "Flow3DLiq" Then
                Throw New Exception("データファイルが違います！")
            End If
            kind = DfInt(ff)                     '要素種類
            If kind <> KindElem Then
                Throw New Exception("要素種類が異なります！")
            End If
            ' The element-name line is consumed but its text is not checked.
            DfLine(ff)                           '要素名
            inc = DfInt(ff)                      '粘性の有無
            np = DfInt(ff)                       '節点数
            ne = DfInt(ff)                       '要素数
            nbp = DfInt(ff)                      '速度・圧力固定の節点数
            nbs = DfInt(ff)                      '速度・圧力固定の面の数
            ntp = DfInt(ff)                      '温度固定の節点数
            nts = DfInt(ff)                      '温度固定の面の数
            nfl = DfInt(ff)                      '流入・流出境界の面の数
            kvs = DfInt(ff)                      '粘度式の種類番号
            kbf = DfInt(ff)                      '物体力の有無
            ivd = DfInt(ff)                      '速度・圧力の初期値の有無
            itd = DfInt(ff)                      '温度の初期値の有無
            kpp = DfInt(ff)                      '基準圧力の節点番号
            ' The reference pressure is read as a Single from field 1, not through DfInt.
            pstd = Val(DfLine(ff).Split(",")(1)) '基準圧力の値

            '----- タイトル（次の１行全体） -----
            Do
            Loop Until DfHead(DfLine(ff)) = "タイトル"
            ' The whole line after the heading is the title, so commas in a title survive.
            tit = DfLine(ff)

            '----- 物性値など（キー,値：要素データの見出しまで） -----
            Do
                ' Property lines may come in any order. Unknown labels are ignored, and a missing
                ' label leaves its local at 0, which is then copied into the model.
                aa = DfLine(ff)
                ' This read also consumes the element heading, so the element rows must follow it
                ' directly, with no column-header line.
                If DfHead(aa) = HdElem Then Exit Do
                CC = aa.Split(",")
                Select Case CC(0).Trim
                    Case "密度"
                        rho = Val(CC(1))
                    Case "粘度"
                        rmu = Val(CC(1))
                    Case "比熱"
                        cth = Val(CC(1))
                    Case "熱伝導率"
                        rlm = Val(CC(1))
                    Case "粘度式の係数（A0～A5）"
                        For J = 0 To 5
                            ' The coefficient line needs the label plus six values. A shorter line
                            ' throws IndexOutOfRangeException, which also leaves the model
                            ' unchanged.
                            av(J) = Val(CC(J + 1))
                        Next
                    Case "物体力の加速度（Ｘ、Ｙ、Ｚ）"
                        For J = 1 To 3
                            ' ac(0) stays unused; fields 1 to 3 hold X, Y and Z.
                            ac(J) = Val(CC(J))
                        Next
                End Select
            Loop

            '----- 要素データ（１要素２行、見出し行なし） -----
            ReDim nne(ne, 20)
            ' Rows are taken in order, and the element number in field 0 of the first line is not
            ' checked. For element I, the first line gives nodes 1 to 10 from CC(1..10), and the
            ' second line gives nodes 11 to 20 from CC(0..9), so node 11 comes from CC(0).
            For I = 1 To ne
                CC = DfLine(ff).Split(",")
                For J = 1 To 10
                    nne(I, J) = CInt(Val(CC(J)))
                Next
                CC = DfLine(ff).Split(",")
                For J = 11 To 20
                    nne(I, J) = CInt(Val(CC(J - 11)))
                Next
            Next

            '----- 節点座標データ -----
            ReDim xd(np), yd(np), zd(np)
            ' The seek runs only for a non-empty section, so a section with count 0 may be absent
            ' from the file. Because reading only moves forward, the sections must appear in this
            ' order, and any lines before a heading are skipped.
            If np > 0 Then DfSeek(ff, HdCoord)
            For I = 1 To np
                CC = DfLine(ff).Split(",")
                xd(I) = Val(CC(1))
                yd(I) = Val(CC(2))
                zd(I) = Val(CC(3))
            Next

            '----- 速度・圧力固定の節点データ -----
            ReDim nrp(nbp), jfp(nbp, 4), vfp(nbp, 4)
            If nbp > 0 Then DfSeek(ff, HdBoundP)
            For I = 1 To nbp
                CC = DfLine(ff).Split(",")
                ' A row reads number, node, then four flag/value pairs for U, V, W and P. Pair J
                ' sits in CC(2J) and CC(2J+1), so P is in CC(8) and CC(9).
                nrp(I) = CInt(Val(CC(1)))
                For J = 1 To 4
                    jfp(I, J) = CInt(Val(CC(2 * J)))
                    vfp(I, J) = Val(CC(2 * J + 1))
                Next
            Next

            '----- 速度・圧力固定の面のデータ -----
            ReDim ksr(nbs, 2), jfs(nbs, 4), vfs(nbs, 4)
            If nbs > 0 Then DfSeek(ff, HdBoundS)
            For I = 1 To nbs
                CC = DfLine(ff).Split(",")
                ksr(I, 1) = CInt(Val(CC(1)))
                ksr(I, 2) = CInt(Val(CC(2)))
                For J = 1 To 4
                    ' Here the element and face numbers take fields 1 and 2, so each pair shifts
                    ' right by one. U is in CC(3) and CC(4), and P is in CC(9) and CC(10).
                    jfs(I, J) = CInt(Val(CC(2 * J + 1)))
                    vfs(I, J) = Val(CC(2 * J + 2))
                Next
            Next

            '----- 温度固定の節点データ -----
            ReDim ntr(ntp), tfp(ntp)
            If ntp > 0 Then DfSeek(ff, HdTempP)
            For I = 1 To ntp
                CC = DfLine(ff).Split(",")
                ntr(I) = CInt(Val(CC(1)))
                tfp(I) = Val(CC(2))
            Next

            '----- 温度固定の面のデータ -----
            ReDim kst(nts, 2), tfs(nts)
            If nts > 0 Then DfSeek(ff, HdTempS)
            For I = 1 To nts
                CC = DfLine(ff).Split(",")
                kst(I, 1) = CInt(Val(CC(1)))
                kst(I, 2) = CInt(Val(CC(2)))
                tfs(I) = Val(CC(3))
            Next

            '----- 流入・流出境界の面のデータ -----
            ReDim ksf(nfl, 2), pnm(nfl)
            If nfl > 0 Then DfSeek(ff, HdFlux)
            For I = 1 To nfl
                CC = DfLine(ff).Split(",")
                ksf(I, 1) = CInt(Val(CC(1)))
                ksf(I, 2) = CInt(Val(CC(2)))
                pnm(I) = Val(CC(3))
            Next

            '----- 速度・圧力の初期値データ -----
            ReDim vin(np, 4)
            ' vin is allocated even without initial data, so the model then receives zeros. Each
            ' node gets one row, and the node number in field 0 is ignored.
            If ivd > 0 Then
                DfSeek(ff, HdInitV)
                For I = 1 To np
                    CC = DfLine(ff).Split(",")
                    For J = 1 To 4
                        vin(I, J) = Val(CC(J))
                    Next
                Next
            End If

            '----- 温度の初期値データ -----
            ReDim tin(np)
            If itd > 0 Then
                DfSeek(ff, HdInitT)
                For I = 1 To np
                    CC = DfLine(ff).Split(",")
                    tin(I) = Val(CC(1))
                Next
            End If
        Finally
            ' The file is closed on success and on any throw, before the model is touched.
            ff.Close()
        End Try

        '----- 読み込んだデータを共通領域へ移す -----
        Title = tit
        IncVisc = inc
        Npoint = np
        Nelem = ne
        NboundP = nbp
        NboundS = nbs
        NBtempP = ntp
        NBtempS = nts
        Nflux = nfl
        Kvisc = kvs
        KBodyForce = kbf
        InitDataV = ivd
        InitDataT = itd
        KpressP = kpp
        PressStd = pstd
        Rou = rho
        Rmyu = rmu
        Ctherm = cth
        Rlamda = rlm
        ' Avisc and Accel are filled element by element into the existing arrays rather than
        ' replaced.
        For J = 0 To 5
            Avisc(J) = av(J)
        Next
        For J = 1 To 3
            Accel(J) = ac(J)
        Next
        NNelem = nne
        Xdata = xd
        Ydata = yd
        Zdata = zd
        NrestP = nrp
        JfixP = jfp
        VfixP = vfp
        KsurfRest = ksr
        JfixS = jfs
        VfixS = vfs
        NTrestP = ntr
        TempFixP = tfp
        KsurfTrest = kst
        TempFixS = tfs
        KsurfFlux = ksf
        Pnorm = pnm
        Vinit = vin
        TempInit = tin
        '   入力画面の比較用の個数
        NboundPb = NboundP
        NboundSb = NboundS
        NBtempPb = NBtempP
        NBtempSb = NBtempS
        Nfluxb = Nflux
        ' Ngaus is set to 3 by every read.
        Ngaus = 3
    End Sub

    ''' <summary>
    ''' Writes the model to the analysis data file fxx (UTF-8, CRLF). Every heading is written, in
    ''' the order DfileInputU and FL3DDat4.DfileInput2U scan for them, even for a count of 0. The
    ''' temperature data and the initial values belong to the viscous model only, so they are
    ''' written as absent when IncVisc is 0.
    ''' </summary>
    Public Sub DfileOutputU(ByVal fxx As String)
        Dim I, J As Integer
        Dim ntp, nts, ivd, itd As Integer
        Dim aa As String

        ' ntp, nts, ivd and itd stay 0 unless IncVisc is 1. The header then reports no temperature
        ' data, and those sections get their headings but no rows.
        If IncVisc = 1 Then
            ntp = NBtempP
            nts = NBtempS
            ivd = InitDataV
            itd = InitDataT
        End If

        Using ff As New StreamWriter(fxx)
            ' CRLF is set explicitly, so line ends do not depend on the platform.
            ff.NewLine = vbCrLf
            '----- ヘッダー（位置固定） -----
            ff.WriteLine("プログラム名,Flow3DLiq")
            ' Str reserves a leading blank for the sign of a non-negative number, for example
            ' Str(5) gives " 5"; LTrim removes it.
            ff.WriteLine("要素種類（0:20節点六面体）," & LTrim(Str(KindElem)))
            ff.WriteLine("要素名,六面体２次要素（20節点）")
            ff.WriteLine("粘性の有無（0:なし、1:有り）," & LTrim(Str(IncVisc)))
            ff.WriteLine("節点数," & LTrim(Str(Npoint)))
            ff.WriteLine("要素数," & LTrim(Str(Nelem)))
            ff.WriteLine("速度・圧力固定の節点数," & LTrim(Str(NboundP)))
            ff.WriteLine("速度・圧力固定の面の数," & LTrim(Str(NboundS)))
            ff.WriteLine("温度固定の節点数," & LTrim(Str(ntp)))
            ff.WriteLine("温度固定の面の数," & LTrim(Str(nts)))
            ff.WriteLine("流入・流出境界の面の数," & LTrim(Str(Nflux)))
            ff.WriteLine("粘度式の種類番号," & LTrim(Str(Kvisc)))
            ff.WriteLine("物体力の有無（0:なし、1:有り）," & LTrim(Str(KBodyForce)))
            ff.WriteLine("速度・圧力の初期値の有無（0:なし、1:有り）," & LTrim(Str(ivd)))
            ff.WriteLine("温度の初期値の有無（0:なし、1:有り）," & LTrim(Str(itd)))
            ff.WriteLine("基準圧力の節点番号," & LTrim(Str(KpressP)))
            ' Reals go through DfNum, so Val reads back the same Single in any culture.
            ff.WriteLine("基準圧力の値," & DfNum(PressStd))
            '----- タイトル -----
            ff.WriteLine("タイトル")
            ' The title is written alone on its line because the reader takes that whole line as
            ' the title.
            ff.WriteLine(Title)
            '----- 物性値など -----
            ff.WriteLine("密度," & DfNum(Rou))
            ff.WriteLine("粘度," & DfNum(Rmyu))
            ff.WriteLine("比熱," & DfNum(Ctherm))
            ff.WriteLine("熱伝導率," & DfNum(Rlamda))
            ' The coefficient line holds seven fields: the label, then A0 to A5, matching what the
            ' reader indexes.
            aa = "粘度式の係数（A0～A5）"
            For J = 0 To 5
                aa = aa & "," & DfNum(Avisc(J))
            Next
            ff.WriteLine(aa)
            aa = "物体力の加速度（Ｘ、Ｙ、Ｚ）"
            For J = 1 To 3
                aa = aa & "," & DfNum(Accel(J))
            Next
            ff.WriteLine(aa)

            '----- 要素データ -----
            ff.WriteLine(HdElem)
            ' Each element is written as two lines: "I" plus nodes 1 to 10 (11 fields), then nodes
            ' 11 to 20 (10 fields). This is the layout that the reader takes from CC(1..10) and
            ' CC(0..9).
            For I = 1 To Nelem
                aa = LTrim(Str(I))
                For J = 1 To 10
                    aa = aa & "," & LTrim(Str(NNelem(I, J)))
                Next
                ff.WriteLine(aa)
                aa = LTrim(Str(NNelem(I, 11)))
                For J = 12 To 20
                    aa = aa & "," & LTrim(Str(NNelem(I, J)))
                Next
                ff.WriteLine(aa)
            Next

            '----- 節点座標データ -----
            ff.WriteLine(HdCoord)
            ' This column-header line is the line that DfSeek skips after finding the heading.
            ff.WriteLine("節点番号,Ｘ座標,Ｙ座標,Ｚ座標")
            For I = 1 To Npoint
                ff.WriteLine(LTrim(Str(I)) & "," & DfNum(Xdata(I)) & "," & DfNum(Ydata(I)) & "," & DfNum(Zdata(I)))
            Next

            '----- 速度・圧力固定の節点データ -----
            ff.WriteLine(HdBoundP)
            ff.WriteLine("固定番号,節点番号,U拘束,U値,V拘束,V値,W拘束,W値,P拘束,P値")
            ' The row number comes from I; the reader ignores it and relies on row order.
            For I = 1 To NboundP
                aa = LTrim(Str(I)) & "," & LTrim(Str(NrestP(I)))
                For J = 1 To 4
                    aa = aa & "," & LTrim(Str(JfixP(I, J))) & "," & DfNum(VfixP(I, J))
                Next
                ff.WriteLine(aa)
            Next

            '----- 速度・圧力固定の面のデータ -----
            ff.WriteLine(HdBoundS)
            ff.WriteLine("固定番号,要素番号,面番号,U拘束,U値,V拘束,V値,W拘束,W値,P拘束,P値")
            For I = 1 To NboundS
                aa = LTrim(Str(I)) & "," & LTrim(Str(KsurfRest(I, 1))) & "," & LTrim(Str(KsurfRest(I, 2)))
                For J = 1 To 4
                    aa = aa & "," & LTrim(Str(JfixS(I, J))) & "," & DfNum(VfixS(I, J))
                Next
                ff.WriteLine(aa)
            Next

            '----- 温度固定の節点データ -----
            ff.WriteLine(HdTempP)
            ff.WriteLine("固定番号,節点番号,温度")
            ' The loop uses ntp rather than NBtempP, so the row count always matches the count
            ' written in the header.
            For I = 1 To ntp
                ff.WriteLine(LTrim(Str(I)) & "," & LTrim(Str(NTrestP(I))) & "," & DfNum(TempFixP(I)))
            Next

            '----- 温度固定の面のデータ -----
            ff.WriteLine(HdTempS)
            ff.WriteLine("固定番号,要素番号,面番号,温度")
            For I = 1 To nts
                ff.WriteLine(LTrim(Str(I)) & "," & LTrim(Str(KsurfTrest(I, 1))) & "," & LTrim(Str(KsurfTrest(I, 2))) & "," & DfNum(TempFixS(I)))
            Next

            '----- 流入・流出境界の面のデータ -----
            ff.WriteLine(HdFlux)
            ff.WriteLine("番号,要素番号,面番号,流速または熱流束")
            For I = 1 To Nflux
                ff.WriteLine(LTrim(Str(I)) & "," & LTrim(Str(KsurfFlux(I, 1))) & "," & LTrim(Str(KsurfFlux(I, 2))) & "," & DfNum(Pnorm(I)))
            Next

            '----- 速度・圧力の初期値データ -----
            ff.WriteLine(HdInitV)
            ff.WriteLine("節点番号,初期U,初期V,初期W,初期P")
            ' With ivd 0, only the heading and column header are written. The reader does not seek
            ' this section in that case.
            If ivd > 0 Then
                For I = 1 To Npoint
                    aa = LTrim(Str(I))
                    For J = 1 To 4
                        aa = aa & "," & DfNum(Vinit(I, J))
                    Next
                    ff.WriteLine(aa)
                Next
            End If

            '----- 温度の初期値データ -----
            ff.WriteLine(HdInitT)
            ff.WriteLine("節点番号,初期温度")
            If itd > 0 Then
                For I = 1 To Npoint
                    ff.WriteLine(LTrim(Str(I)) & "," & DfNum(TempInit(I)))
                Next
            End If
            ' The reader stops before this closing line and never checks it.
            ff.WriteLine("END")
        End Using
    End Sub

    ''' <summary>
    ''' The next line of the file; the end of the file here means a truncated file, so it throws.
    ''' </summary>
    Private Function DfLine(ByVal ff As StreamReader) As String
        ' ReadLine returns Nothing only at the end of the stream. The exception raised here passes
        ' through the reader's Finally, so the model is left as it was.
        Dim aa As String = ff.ReadLine()
        If aa Is Nothing Then
            Throw New EndOfStreamException("データファイルが途中で終わっています！")
        End If
        Return aa
    End Function

    ''' <summary>The integer in field 1 of the next "label,value" line.</summary>
    Private Function DfInt(ByVal ff As StreamReader) As Integer
        ' Val gives 0 for text that does not start with a number, and CInt rounds a fraction. A
        ' line without a comma throws IndexOutOfRangeException.
        Return CInt(Val(DfLine(ff).Split(",")(1)))
    End Function

    ''' <summary>
    ''' A line as a heading: without the blanks, commas and tabs that a spreadsheet may add at the end.
    ''' </summary>
    Private Function DfHead(ByVal aa As String) As String
        ' Only the end is trimmed, so "節点座標データ,,," matches its heading, but leading blanks still
        ' prevent a match.
        Return aa.TrimEnd(" "c, ","c, ControlChars.Tab)
    End Function

    ''' <summary>Skips forward past the heading hd and its column-header line.</summary>
    Private Sub DfSeek(ByVal ff As StreamReader, ByVal hd As String)
        ' If the heading never appears, the scan reaches the end and DfLine throws. This is how a
        ' missing non-empty section is reported.
        Do
        Loop Until DfHead(DfLine(ff)) = hd
        ' This discards the column-header line that DfileOutputU writes under each heading.
        DfLine(ff)
    End Sub

    ''' <summary>
    ''' A Single as text that reads back to the same value ("R"), with "." as decimal mark, as Val reads it.
    ''' </summary>
    Private Function DfNum(ByVal v As Single) As String
        ' "R" keeps enough digits for the exact Single, and exponent forms such as "1E-07" are
        ' still read by Val.
        Return v.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
