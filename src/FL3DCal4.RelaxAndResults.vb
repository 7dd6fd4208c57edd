' Sizes and allocates the banded FEM matrix storage, relaxes and clamps solved velocity and
' pressure values, updates the weights of a one-hidden-layer back-propagation network, and writes
' parameter sets, progress and results. Node variables are reached through Lcomp, where node i
' owns Ndim consecutive slots starting at Ndim*(i-1)+1: the first three are velocity components
' and the fourth is pressure, and slots that are not positive are skipped. Relaxation routines
' write each new value to both Tf and Tff, so later steps and the result writers see the same
' number. ResFile1U and ResFile1UAI open the writers SwK and SwK2, which the other ResFile
' routines append to, so they must run first.
Imports System.Math
Imports System.IO
Partial Public Class FL3DCal4
    Inherits System.Windows.Forms.Form

    '**** メモリー割当 ****
    Private Sub MemorySet(ByVal mbf As Integer, ByVal mbft As Integer)
        ' Picks NDmatrix, the number of blocks the flow matrix Tk is split into, from the free
        ' memory reading, then allocates Tk; with one block Tk holds all Neff rows of bandwidth
        ' mbf. On a failed allocation or an impossible split it shows a message and closes the
        ' form, and if even a split cannot fit it ends the application with End.
        Dim er1 As Single
        Dim er2 As Single
        Dim er3 As Integer
        Dim mma As Single
        ' mma is in the same units as the estimates below, which count 8 per matrix entry.
        mma = 1000 * FreeMemoryGet()
        ' Whole band matrix plus a 5% margin. Example: Neff=100000 and mbf=500 give
        ' 8*100000*500*1.05 = 420,000,000.
        er1 = 8.0 * Neff * mbf * 1.05
        If er1 < mma Then
            NDmatrix = 1
        Else
            ' Minimum needed for a split: about mbf+10 by mbf+100 entries, far less than the whole
            ' matrix.
            er1 = 8.0 * (mbf + 10) * (mbf + 100)
            If er1 > mma Then
                ' Rounds the need up to tenths of 1e9 for the message: er1=2,448,000,000 gives
                ' er2=24.48, then (24+1)/10 = 2.5.
                er2 = er1 / 1.0E+08
                er1 = (Int(er2) + 1) / 10

                MsgBox("バンド幅が大き過ぎるため、配列変数のメモリーが足りません！" _
                    & vbCrLf & "バンドマトリックス法で必要な空きメモリー容量は約" _
                    & Str(er1) & "ＧＢです。", MsgBoxStyle.OkOnly, "メモリー不足")
                End
            End If
            ' er2 is how many rows fit per block after reserving mbf rows of overlap. With
            ' mma=300,000,000 and the numbers above: 300000000/8/510 - 500 ≈ 73029, so NDmatrix =
            ' CInt(100000/73029 + 1) = CInt(2.37) = 2.
            er2 = mma / 8 / (mbf + 10) - mbf
            NDmatrix = CInt(Neff / er2 + 1)
        End If
        If NDmatrix = 1 Then
            ReDim Tk(Neff, mbf)
        Else
            Dim KT As Integer = 0
            ' NxF is Neff over the block count, rounded up: Neff=100000 with NDmatrix=3 gives
            ' 33334.
            NxF = CInt(Int(CDbl(Neff) / CDbl(NDmatrix)))
            If (Neff Mod NDmatrix) > 0 Then NxF = NxF + 1
            ' KT=1 flags a last block shorter than the bandwidth; with the numbers above it holds
            ' 100000-2*33334 = 33332 rows, which passes for mbf=500.
            If (Neff - NxF * (NDmatrix - 1)) < mbf Then KT = 1
            ' When a thermal solve is active, the temperature matrix of Npoint rows and bandwidth
            ' mbft must pass the same test.
            If KT = 0 And KindTherm > 0 Then
                NxT = CInt(Int(CDbl(Npoint) / CDbl(NDmatrix)))
                If (Npoint Mod NDmatrix) > 0 Then NxT = NxT + 1
                If (Npoint - NxT * (NDmatrix - 1)) < mbft Then KT = 1
            End If
            If KT = 0 Then
                Try
                    ' One block of rows plus mbf-1 extra rows for the band reaching past the block
                    ' end.
                    ReDim Tk(NxF + mbf - 1, mbf)
                Catch
                    MsgBox("ＦＥＭ行列の分割メモリーがオーバーしました！" _
                        & vbCrLf & "自動分割の分割数" & LTrim(Str(NDmatrix)) _
                        & "では不足です。", MsgBoxStyle.OkOnly, "メモリーエラー")
                    Me.Close()
                End Try
            Else
                ' Largest block count for which each block would still hold mbf+1 rows; it is
                ' shown in the message.
                er3 = CInt(Int(CDbl(Neff) / (CDbl(mbf) + 1)))
                MsgBox("ＦＥＭ行列分割数が大きすぎます！" _
                    & vbCrLf & "自動分割の分割数" & LTrim(Str(NDmatrix)) _
                    & "を" & Str(er3) & "以下にできません。", MsgBoxStyle.OkOnly, "計算条件エラー")
                Me.Close()
            End If
        End If

    End Sub

    '**** バックプロパゲーションの中間層からの学習 ****
    Private Sub MidLearn(ByVal i As Integer, ByVal tfb As Single)
        ' Updates hidden-layer weights WM for training sample i, whose network output is tfb. The
        ' output delta (TfZ(i)-tfb)*tfb*(1-tfb) is the error times the logistic derivative,
        ' carried back through output weight W(j) and the hidden activation's own derivative
        ' TfM(j)*(1-TfM(j)).
        Dim j, k As Integer
        Dim dlt As Single
        For j = 1 To MCell
            ' Reads W(j), so running this before OutLearn for the same sample uses the output
            ' weights that produced tfb; after OutLearn it would use the updated ones.
            dlt = TfM(j) * (1 - TfM(j)) * W(j) * (TfZ(i) - tfb) * tfb * (1 - tfb)
            For k = 1 To Ninp
                WM(j, k) = WM(j, k) + Alpha * DSet(i, k) * dlt
            Next k
            ' Column Ninp+1 is the threshold; it is subtracted, so it acts with opposite sign to a
            ' weight on a constant input of 1.
            WM(j, Ninp + 1) = WM(j, Ninp + 1) - Alpha * dlt
        Next j
    End Sub

    '**** バックプロパゲーションの出力層からの学習 ****
    Private Sub OutLearn(ByVal i As Integer, ByVal tfb As Single)
        ' Output-layer update for sample i: each W(j) moves by Alpha times hidden activation
        ' TfM(j) times the output delta, and the threshold W(MCell+1) moves the opposite way.
        Dim j As Integer
        Dim dlt As Single
        dlt = (TfZ(i) - tfb) * tfb * (1 - tfb)
        For j = 1 To MCell
            W(j) = W(j) + Alpha * TfM(j) * dlt
        Next j
        W(MCell + 1) = W(MCell + 1) - Alpha * dlt
    End Sub
    '*** セット・パラメーターの入力 ***
    Private Sub ParaInp(ByVal ftemp As String, ByRef kh As Integer)
        ' Reads stored parameter sets and, when present, network weights from ftemp in the layout
        ' ParaOut writes. kh returns 0 on success and -1 when the file has no sets, cannot be
        ' parsed, or holds fewer than mnp=7 sets; if the file is missing, kh depends only on the
        ' NparaSet already held.
        Dim i, j As Integer
        Dim csb() As String
        Dim mnp As Integer = 7
        kh = 0
        If File.Exists(ftemp) Then
            Dim StrmR As StreamReader = Nothing
            Try
                StrmR = New StreamReader(ftemp)
                StrmR.ReadLine()
                csb = StrmR.ReadLine().Split(","c)
                NparaSet = CInt(csb(1))
                StrmR.ReadLine()
                If NparaSet = 0 Then
                    kh = -1
                    StrmR.Close()
                    Exit Sub
                End If
                ' Field 0 of each row is the set number and is not stored; fields 1..6 fill
                ' ParaSet(i,1..6).
                ReDim ParaSet(NparaSet, mnp - 1)
                For i = 1 To NparaSet
                    csb = StrmR.ReadLine().Split(","c)
                    For j = 1 To mnp - 1
                        ParaSet(i, j) = CSng(csb(j))
                    Next
                Next
                ' After the sets comes "label, KAICalc"; a positive value means trained weights
                ' follow.
                csb = StrmR.ReadLine().Split(","c)
                KAICalc = CInt(csb(1))
                If KAICalc > 0 Then
                    csb = StrmR.ReadLine().Split(","c)
                    Ninp = CInt(csb(1))
                    csb = StrmR.ReadLine().Split(","c)
                    MCell = CInt(csb(1))
                    ' WM holds Ninp weights plus a threshold per hidden cell; W holds MCell output
                    ' weights plus a threshold.
                    ReDim W(MCell + 1), WM(MCell, Ninp + 1)
                    StrmR.ReadLine()
                    For i = 1 To MCell
                        csb = StrmR.ReadLine().Split(","c)
                        For j = 1 To Ninp + 1
                            WM(i, j) = CSng(csb(j))
                        Next j
                    Next i
                    StrmR.ReadLine()
                    ' The output-layer line has no leading index, so W(i) comes from field i-1.
                    csb = StrmR.ReadLine().Split(","c)
                    For i = 1 To MCell + 1
                        W(i) = CSng(csb(i - 1))
                    Next i
                End If
                StrmR.Close()
            Catch
                kh = -1
                If StrmR IsNot Nothing Then StrmR.Close()
            End Try
        End If
        ' Applies after a successful read too, so fewer than seven sets counts as not enough data.
        If NparaSet < mnp Then kh = -1
    End Sub

    '*** パラメーター・セットの出力 ***
    Private Sub ParaOut(ByVal ftemp As String, ByVal e1 As Single, _
                            ByVal e2 As Single, ByVal e3 As Single, ByVal re As Single)
        ' Appends one parameter set built from Cratio, Nelem, re, e1, e2 and e3 to the file,
        ' keeping at most jmax=20 sets. At the limit the oldest row is dropped by shifting rows
        ' up, so 19 old rows plus the new one are written. The new set goes to the file only;
        ' ParaSet keeps the old rows and NparaSet stays reduced.
        Dim jmax As Integer = 20
        Dim i, j As Integer
        Dim txs As String
        If NparaSet = jmax Then
            For i = 1 To NparaSet - 1
                For j = 1 To 6
                    ParaSet(i, j) = ParaSet(i + 1, j)
                Next j
            Next i
            NparaSet = NparaSet - 1
        End If
        Dim StrmW As New StreamWriter(ftemp)
        StrmW.WriteLine("パラメーター評価セット")
        ' The count written includes the new row, and ParaInp reads it back as NparaSet.
        txs = "組数,  " & Str(NparaSet + 1)
        StrmW.WriteLine(txs)
        txs = "＜組番号、追加係数、要素数、Re、収束回数評価、流出入評価、速度変化評価＞"
        StrmW.WriteLine(txs)
        For i = 1 To NparaSet
            txs = Str(i)
            For j = 1 To 6
                txs = txs & ",  " & Str(ParaSet(i, j))
            Next j
            StrmW.WriteLine(txs)
        Next i
        ' Field order must match the header line and ParaInp's columns 1..6.
        txs = Str(NparaSet + 1)
        txs = txs & ",  " & Str(Cratio)
        txs = txs & ",  " & Str(Nelem)
        txs = txs & ",  " & Str(re)
        txs = txs & ",  " & Str(e1)
        txs = txs & ",  " & Str(e2)
        txs = txs & ",  " & Str(e3)
        StrmW.WriteLine(txs)

        ' The weight block uses the layout ParaInp expects: index-prefixed hidden rows, then one
        ' unindexed output row.
        txs = "AICalcの結果,  " & Str(KAICalc)
        StrmW.WriteLine(txs)
        If KAICalc > 0 Then
            txs = "入力数,  " & Str(Ninp)
            StrmW.WriteLine(txs)
            txs = "中間層のセル数,  " & Str(MCell)
            StrmW.WriteLine(txs)
            txs = "中間層No.、各入力の重み、しきい値"
            StrmW.WriteLine(txs)
            For i = 1 To MCell
                txs = Str(i)
                For j = 1 To Ninp + 1
                    txs = txs & ",  " & Str(WM(i, j))
                Next j
                StrmW.WriteLine(txs)
            Next i
            txs = "出力層の各入力の重み、しきい値"
            StrmW.WriteLine(txs)
            For i = 1 To MCell + 1
                If i = 1 Then
                    txs = Str(W(i))
                Else
                    txs = txs & ",  " & Str(W(i))
                End If
            Next i
            StrmW.WriteLine(txs)


        End If
        StrmW.Close()
    End Sub
    '*** 変数圧力が負の時ゼロとする条件の計算 ***
    Private Sub PressCheck()
        ' Clamps each node's pressure to zero when negative. ju is the node's first slot, so ju+3
        ' is the fourth slot, the pressure; nodes are visited in the order Kcomp gives.
        Dim i, j, jp, ju As Integer
        For i = 1 To Npoint
            j = Kcomp(i)
            ju = Ndim * (j - 1) + 1
            jp = Lcomp(ju + 3)
            If Tf(jp) < 0.0 Then
                Tf(jp) = 0.0
            End If
        Next i
    End Sub
    '*** 圧力のみ緩和計算を行う ***
    Private Sub RelaxPress1()
        ' Relaxes pressure only: each node's fourth slot Ndim*(i-1)+4 maps to variable Jc, and
        ' only variables with Jc>0 and a positive KRelax flag are blended by RelaxCalF1 from
        ' current Tf and previous Vold. The result goes to both Tf and Tff.
        Dim i, j, Jc As Integer
        Dim TNow, TLst, TX As Double
        For i = 1 To Npoint
            j = Ndim * (i - 1) + 4
            Jc = Lcomp(j)
            If Jc > 0 And KRelax(Jc) > 0 Then
                TNow = Tf(Jc)
                TLst = Vold(Jc)
                TX = Voldx(Jc)
                TX = RelaxCalF1(TNow, TLst)
                Tf(Jc) = TX
                Tff(Jc) = TX
            End If
        Next i
    End Sub
    '*** 圧力のみ緩和計算を行う ***
    Private Sub RelaxPress2()
        ' Performs the same steps as RelaxPress1.
        Dim i, j, Jc As Integer
        Dim TNow, TLst, TX As Double
        For i = 1 To Npoint
            j = Ndim * (i - 1) + 4
            Jc = Lcomp(j)
            If Jc > 0 And KRelax(Jc) > 0 Then
                TNow = Tf(Jc)
                TLst = Vold(Jc)
                TX = Voldx(Jc)
                TX = RelaxCalF1(TNow, TLst)
                Tf(Jc) = TX
                Tff(Jc) = TX
            End If
        Next i
    End Sub
    '*** 非定常計算時の変数緩和計算 ***
    Private Sub RelaxTreat()
        ' Limits each flagged variable's change in an unsteady step to DtdxMax times the previous
        ' step's change |Tffx - Tff0|. DtdxMax is Dtime over the span TimeNew-TimeStd, or 1.5 when
        ' that span is not positive.
        Dim i As Integer
        Dim TX, DtdxMax, DtdxNow, DtdxW As Double
        DtdxW = TimeNew - TimeStd
        If DtdxW > 0 Then
            DtdxMax = Dtime / DtdxW
        Else
            DtdxMax = 1.5
        End If
        For i = 1 To Neff
            If KRelax(i) <= 0 Then GoTo j1
            TX = Tf(i)
            ' A zero previous change gives DtdxW=0, which leaves the step unlimited.
            DtdxW = DtdxMax * Abs(Tffx(i) - Tff0(i))
            DtdxNow = Abs(TX - Tffx(i))
            If DtdxW > 0 And DtdxNow > DtdxW Then DtdxNow = DtdxW

            ' Restores the sign after limiting. Example: Tff0=1.0, Tffx=1.2, DtdxMax=1.5 give a
            ' limit of 0.3; Tf=2.0 becomes 1.5, while Tf=0.9 moves by 0.3 and stays 0.9.
            If TX < Tffx(i) Then DtdxNow = -DtdxNow
            Tf(i) = Tffx(i) + DtdxNow
            Tff(i) = Tf(i)
j1:
        Next i
    End Sub
    '*** 全体圧力の計算後の速度緩和計算（非定常用） ***
    Private Sub RelaxVel1()
        ' Relaxes the three velocity slots of each node, offsets 0..2 from ju, with RelaxCalFS on
        ' current and previous values; pressure at offset 3 is left alone.
        Dim i, j, jc, ju As Integer
        Dim TNow, TLst, TX As Double
        For i = 1 To Npoint
            ju = Ndim * (i - 1) + 1
            j = 0
            Do
                jc = Lcomp(ju + j)
                If jc > 0 And KRelax(jc) > 0 Then
                    TNow = Tf(jc)
                    TLst = Vold(jc)
                    TX = RelaxCalFS(TNow, TLst)
                    Tf(jc) = TX
                    Tff(jc) = TX
                End If
                j = j + 1
            Loop While j <= 2
        Next i
    End Sub

    '*** 全体圧力の計算後の速度緩和計算（定常用） ***
    Private Sub RelaxVel2()
        ' Steady-state variant: RelaxCalcB gets the current value and two earlier ones, Vold and
        ' Voldx. Tf and Tff receive TNow as it stands afterward, so a new value arrives only
        ' through the TNow argument.
        Dim i, j, jc, ju As Integer
        Dim TNow, TLst, TLst2 As Double
        For i = 1 To Npoint
            ju = Ndim * (i - 1) + 1
            j = 0
            Do
                jc = Lcomp(ju + j)
                If jc > 0 And KRelax(jc) > 0 Then
                    TNow = Tf(jc)
                    TLst = Vold(jc)
                    TLst2 = Voldx(jc)
                    RelaxCalcB(TNow, TLst, TLst2)
                    Tf(jc) = TNow
                    Tff(jc) = TNow
                End If
                j = j + 1
            Loop While j <= 2
        Next i
    End Sub

    '*** 全体圧力の計算後の速度緩和計算（定常用） 小さい方というイメージ***
    Private Sub RelaxVel2D()
        ' Same as RelaxVel2, but blends through RelaxCalcD.
        Dim i, j, jc, ju As Integer
        Dim TNow, TLst, TLst2 As Double
        For i = 1 To Npoint
            ju = Ndim * (i - 1) + 1
            j = 0
            Do
                jc = Lcomp(ju + j)
                If jc > 0 And KRelax(jc) > 0 Then
                    TNow = Tf(jc)
                    TLst = Vold(jc)
                    TLst2 = Voldx(jc)
                    RelaxCalcD(TNow, TLst, TLst2)
                    Tf(jc) = TNow
                    Tff(jc) = TNow
                End If
                j = j + 1
            Loop While j <= 2
        Next i
    End Sub
    '*** 残り時間 (Ｂ1 :経過時間、rmesh :残りの計算繰り返し回数）***
    Private Sub ReqTime(ByVal crate As Single, ByVal rmesh As Single, ByVal b1 As Single)
        ' Draws the estimated remaining time on PictureBox1: b1*rmesh/crate, formatted by TimConv.
        ' Example: b1=120, rmesh=30, crate=10 give 360.
        Dim gra As Graphics = PictureBox1.CreateGraphics()
        Dim NamX As String
        Dim btm As String = ""
        ' Adds one day of seconds to a negative elapsed time, as when a clock reading wraps past
        ' midnight.
        If b1 < 0 Then b1 = b1 + 86400
        Dim bsec As Single
        bsec = b1 * rmesh / crate
        TimConv(btm, bsec)
        NamX = "残り " & btm
        gra.Clear(Color.White)
        Using fnt As New Font("ＭＳ ゴシック", 9)
            gra.DrawString(NamX, fnt, Brushes.Black, 1, 1)
        End Using
        gra.Dispose()
    End Sub
    '*** 残り時間 (Ｂ2 :時間メッシュ１つの計算時間、Ｂ1 :その時間幅）***
    Private Sub ReqTimeT(ByVal rmesh As Single, ByVal rmeshsum As Single, ByVal b1 As Double, ByVal b2 As Single)
        ' Remaining-time estimate for an unsteady run: the fraction (rmeshsum-rmesh)/rmeshsum of
        ' TimeMax is scaled by b2 per b1 of simulated time. Example: rmeshsum=100, rmesh=40,
        ' TimeMax=10 give 6; with b2=2 and b1=0.5 the display shows 24, formatted by TimConv.
        Dim gra As Graphics = PictureBox1.CreateGraphics()
        Dim NamX As String
        Dim btm As String = ""
        If b2 < 0 Then b2 = b2 + 86400
        Dim bsec As Single
        bsec = rmeshsum - rmesh
        bsec = TimeMax * bsec / rmeshsum

        bsec = CSng(b2 * bsec / b1)
        TimConv(btm, bsec)

        NamX = "残り " & btm
        gra.Clear(Color.White)
        Using fnt As New Font("ＭＳ ゴシック", 9)
            gra.DrawString(NamX, fnt, Brushes.Black, 1, 1)
        End Using
        gra.Dispose()
    End Sub
    '*** 結果ファイル１(U) ***
    Private Sub ResFile1U()
        Dim txs As String
        ' Opens SwK on Fy and writes the run conditions; SwK is left open for ResFile2, ResFile3
        ' and ResFile3T to append.
        SwK = New StreamWriter(Fy)
        txs = "＜＜３次元流れ解析の計算結果＞＞"
        If Kreverse > 0 Then txs = txs + "（入口速度対応の逆解析）"
        SwK.WriteLine(txs)
        SwK.WriteLine(Title)
        txs = "［入力データファイル］," & Fm
        SwK.WriteLine(txs)
        txs = "解析種類（0:定常、1:非定常）," & Str(Mstat)
        SwK.WriteLine(txs)
        ' Time-stepping settings are written only for an unsteady run (Mstat>0).
        If Mstat > 0 Then
            txs = "計算打切り時間," & Str(TimeMax) & ",出力時間メッシュ数," & Str(Ntime)
            SwK.WriteLine(txs)
            txs = "計算時間間隔の初期値," & Str(DtimeInit)
            SwK.WriteLine(txs)
            txs = "計算1回の速度変化許容値," & Str(DvelMax)
            SwK.WriteLine(txs)
        End If
        If KindFlow = 0 Then
            SwK.WriteLine("ニュートン流")
        Else
            SwK.WriteLine("非ニュートン流")
        End If
        If KindTherm = 0 Then
            SwK.WriteLine("等温流")
            If KindFlow > 0 Then
                txs = "一定の温度," & Str(Tempi)
                SwK.WriteLine(txs)
            End If
        Else
            SwK.WriteLine("非等温流")
            txs = "初期温度," & Str(Tempi)
            SwK.WriteLine(txs)
        End If

        If KindWall = 0 Then
            SwK.WriteLine("壁面の自動設定有")
            If KindTherm > 0 Then
                txs = "  壁面の一括設定温度," & Str(TempWall)
                SwK.WriteLine(txs)
            End If
        Else
            SwK.WriteLine("壁面の自動設定なし")
        End If
        If Kconv = 0 Then
            SwK.WriteLine("対流項なし")
        Else
            SwK.WriteLine("対流項有り")
        End If
        ' DvelMax is printed here as the inlet mean velocity tolerance, the same variable printed
        ' above as the per-step velocity change limit.
        If Kreverse > 0 Then
            txs = "入口平均流速の絶対値," & Str(VelAve)
            SwK.WriteLine(txs)
            txs = "平均流速の誤差許容値," & Str(DvelMax)
            SwK.WriteLine(txs)
        End If
        ' Iteration limits are written only for a steady run with non-Newtonian flow or
        ' convection.
        If Mstat = 0 And (KindFlow > 0 Or Kconv > 0) Then
            txs = "最大繰り返し計算回数," & Str(NKmax)
            SwK.WriteLine(txs)
            txs = "収束基準誤差率," & Str(EpsCalc)
            SwK.WriteLine(txs)
        End If
    End Sub
    '*** 結果ファイル１(U) ***
    Private Sub ResFile1UAI()
        Dim txs As String
        Dim Fname As String = ""
        ' FileName fills Fname from input file Fm, and SwK2 opens Fname with "AI.rep" appended; it
        ' is left open for ResFile2UAI and ResFile3UAi.
        FileName(Fm, Fname)
        SwK2 = New StreamWriter(Fname & "AI.rep")
        SwK2.WriteLine("＜＜バックプロパゲーションの計算結果＞＞")
        SwK2.WriteLine(Title)
        txs = "［入力データファイル］," & Fm
        SwK2.WriteLine(txs)
        txs = "学習データの個数,  " & Str(Ndata)
        SwK2.WriteLine(txs)
        txs = "中間層のセル数,  " & Str(MCell)
        SwK2.WriteLine(txs)
        txs = "学習係数,  " & Str(Alpha)
        SwK2.WriteLine(txs)
        txs = "許容誤差,  " & Str(EpsAI)
        SwK2.WriteLine(txs)
        SwK2.WriteLine("-----------------------------------------------")
    End Sub

    '*** 結果ファイル　その２ ***
    Private Sub ResFile2(ByVal mbf As Integer, ByVal mbft As Integer)
        Dim txs As String
        txs = "ＦＥＭ行列分割数," & Str(NDmatrix)
        SwK.WriteLine(txs)
        txs = "安定化τpの追加係数," & Str(Cratio)
        SwK.WriteLine(txs)
        SwK.WriteLine("-----------------------------------------------")
        SwK.WriteLine("＊＊＊ 計算結果（バンドマトリックス法） ＊＊＊")
        txs = "流れ計算マトリックスの変数個数、バンド幅、保存インデックス数"
        SwK.WriteLine(txs)
        ' iryo counts stored band entries, rows times bandwidth: Neff=100000 and mbf=500 give
        ' 50,000,000.
        Dim iryo As Integer = Neff * mbf
        txs = "   " & Str(Neff) & ",   " & Str(mbf) & ",   " & Str(iryo)
        SwK.WriteLine(txs)
        If KindTherm > 0 Then
            txs = "温度計算マトリックスの変数個数、バンド幅、保存インデックス数"
            SwK.WriteLine(txs)
            iryo = Npoint * mbft
            txs = "   " & Str(Npoint) & ",   " & Str(mbft) & ",   " & Str(iryo)
            SwK.WriteLine(txs)
        End If
    End Sub
    '*** 結果ファイル　その２ DFAI ***
    Private Sub ResFile2UAI()
        Dim txs As String
        ' Same weight layout as the block ParaOut writes: indexed hidden rows, then one output
        ' row.
        txs = "中間層No.、各入力の重み、しきい値"
        SwK2.WriteLine(txs)
        Dim i, j As Integer
        For i = 1 To MCell
            txs = Str(i)
            For j = 1 To Ninp + 1
                txs = txs & ",  " & Str(WM(i, j))
            Next j
            SwK2.WriteLine(txs)
        Next i
        txs = "出力層の各入力の重み、しきい値"
        SwK2.WriteLine(txs)
        For i = 1 To MCell + 1
            If i = 1 Then
                txs = Str(W(i))
            Else
                txs = txs & ",  " & Str(W(i))
            End If
        Next i
        SwK2.WriteLine(txs)
        SwK2.WriteLine("-----------------------------------------------")
    End Sub
    '*** 結果ファイル　その３ ***
    Private Sub ResFile3(ByVal ikb As Integer, ByRef velmax As Double, ByVal zdvel As Single)
        ' Writes one row per node i with three velocity components and pressure from Tff, plus
        ' temperature when KindTherm>0, and returns velmax as the largest velocity magnitude.
        ' VarMax and KVarMax are not reset here, so they keep each column's largest magnitude
        ' across calls along with its row number.
        Dim i, ip, j, ju, iv As Integer
        Dim c2i As Integer
        Dim c1, c2 As Double
        Dim txs As String
        Dim vel(5) As Single
        txs = "計算繰り返し回数," & Str(ikb)
        SwK.WriteLine(txs)
        ' Iteration details are written only once more than one iteration has run.
        If ikb > 1 Then

            If KAICalc > 0 Then
                txs = "安定化τpの追加係数（AI）," & Str(Cratio)
                SwK.WriteLine(txs)
            End If

            txs = "最大速度誤差," & Str(zdvel)
            SwK.WriteLine(txs)
        End If
        If Kreverse > 0 Then
            txs = "入口圧力の修正比," & Str(RatePress1)
            SwK.WriteLine(txs)
        End If
        SwK.WriteLine("＊＊ 速度・圧力等の出力 ＊＊")
        txs = "＜節点番号、速度Ｕ、速度Ｖ、速度Ｗ、圧力"
        If KindTherm = 0 Then
            txs = txs & "＞"
        Else
            txs = txs + "、温度＞"
        End If
        SwK.WriteLine(txs)
        velmax = 0
        For i = 1 To Npoint
            ip = Kcomp(i)
            txs = Str(i)
            ' Here ju is the slot before the node's first, so ju+1..ju+3 are velocities and ju+4
            ' is pressure.
            ju = Ndim * (ip - 1)
            For j = 1 To 3
                iv = Lcomp(ju + j)
                c1 = Tff(iv)
                vel(j) = CSng(c1)
                txs = txs & ",  " & Str(vel(j))
                c2 = Abs(c1)
                If c2 > velmax Then velmax = c2
            Next
            iv = Lcomp(ju + 4)
            vel(4) = CSng(Tff(iv))
            txs = txs & ",  " & Str(vel(4))
            If KindTherm > 0 Then
                c1 = Tft(ip)
                ' Rounds temperature to two decimals around its floor: 25.4567 gives 25 +
                ' CInt(45.67)/100 = 25.46, and -3.456 gives -4 + 0.54 = -3.46.
                c2i = CInt(Int(c1))
                c2 = c1 - c2i
                vel(5) = CSng(CInt(c2 * 100) / 100 + c2i)
                txs = txs & ",  " & Str(vel(5))
            End If
            SwK.WriteLine(txs)
            For j = 1 To 5
                ' vel(5) stays 0 in an isothermal run, so VarMax(5) is never replaced then.
                If Abs(vel(j)) > Abs(VarMax(j)) Then
                    VarMax(j) = vel(j)
                    KVarMax(j) = i
                End If
            Next j
        Next i
    End Sub
    '*** 結果ファイル　その３T ***
    Private Sub ResFile3T(ByVal itime As Integer, ByRef velmax As Double)
        ' Same node table as ResFile3, preceded by the time-step number and TimeNew; when a
        ' column's maximum is exceeded, TimeVMax also records the time it occurred.
        Dim i, ip, j, ju, iv As Integer
        Dim c2i As Integer
        Dim c1, c2 As Double
        Dim txs As String
        Dim vel(5) As Single
        SwK.WriteLine("-----------------------------------------------")
        txs = "＜時間メッシュ番号、時間＞," & Str(itime) & "," & Str(TimeNew)
        SwK.WriteLine(txs)
        SwK.WriteLine("＊＊ 速度・圧力等の出力 ＊＊")
        txs = "＜節点番号、速度Ｕ、速度Ｖ、速度Ｗ、圧力"
        If KindTherm = 0 Then
            txs = txs & "＞"
        Else
            txs = txs + "、温度＞"
        End If
        SwK.WriteLine(txs)
        velmax = 0
        For i = 1 To Npoint
            ip = Kcomp(i)
            txs = Str(i)
            ju = Ndim * (ip - 1)
            For j = 1 To 3
                iv = Lcomp(ju + j)
                c1 = Tff(iv)
                vel(j) = CSng(c1)
                txs = txs & ",  " & Str(vel(j))
                c2 = Abs(c1)
                If c2 > velmax Then velmax = c2
            Next

            iv = Lcomp(ju + 4)
            vel(4) = CSng(Tff(iv))
            txs = txs & ",  " & Str(vel(4))
            If KindTherm > 0 Then
                c1 = Tft(ip)
                c2i = CInt(Int(c1))
                c2 = c1 - c2i
                vel(5) = CSng(CInt(c2 * 100) / 100 + c2i)
                txs = txs & ",  " & Str(vel(5))
            End If
            SwK.WriteLine(txs)
            For j = 1 To 5
                If Abs(vel(j)) > Abs(VarMax(j)) Then
                    VarMax(j) = vel(j)
                    KVarMax(j) = i
                    TimeVMax(j) = TimeNew

                End If
            Next j
        Next i
    End Sub
    '*** 結果ファイル　その３UAI ***
    Private Sub ResFile3UAi()
        ' Lists each training sample: its Ninp inputs, then TfZ(i), then Forward(i) computed for
        ' that sample.
        Dim txs As String
        Dim i, j As Integer
        txs = "データNo.、各入力値、出力値、学習値"
        SwK2.WriteLine(txs)
        For i = 1 To Ndata
            txs = Str(i)
            For j = 1 To Ninp
                txs = txs & ",  " & Str(DSet(i, j))
            Next j
            txs = txs & ",  " & Str(TfZ(i))
            txs = txs & ",    " & Str(Forward(i))
            SwK2.WriteLine(txs)
        Next i
        SwK2.WriteLine("-----------------------------------------------")
    End Sub


End Class
