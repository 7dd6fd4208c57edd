' Runs the whole calculation as soon as the form appears, first preparing node order, initial
' data, band widths and working arrays, then taking one of two paths. When Mstat is 0 it repeats
' quasi-steady solution passes through MatrixCalc, and for reverse analysis wraps them in up to
' ten rounds that rescale RatePress1 until the computed mean velocity matches VelAve. Otherwise it
' steps TimeNew forward through MatrixCalcT, growing the step size when the solution is steady and
' shortening it to land on Ntime evenly spaced output times. Both paths share state in FL3DCom and
' in class arrays (Tf, Vold, Told, Tft and their copies), which must be sized here before any
' solver call. Progress goes to Label1–3, ProgressBar1 and text drawn on PictureBox2, and the
' summary line goes to the writer SwK. The method then closes SwK and the form itself.
Partial Public Class FL3DCal4
    Inherits System.Windows.Forms.Form
    '
    '-----------------------------------------------------------
    '-----------------------------------------------------------
    '-----------------------------------------------------------
    '------------------------------------------------------------
    '------------------------------------------------------------
    '------------------------------------------------------------
    '------------------------------------------------------------
    '============================================================

    Private Sub FL3DCal4_Load(ByVal sender As Object, ByVal e _
            As System.EventArgs) Handles MyBase.Shown

        ' SD11 holds the elapsed-time text that FL3DCom.TimCal returns. Hym is the status line
        ' drawn on PictureBox2, and it is later reused for the log and message box text.
        Dim SD11, Hym As String

        Dim G As System.Drawing.Graphics
        ' Text drawn with a CreateGraphics surface is not kept when the control repaints, so each
        ' stage clears to white and redraws its line. G is disposed only at the very end.
        G = PictureBox2.CreateGraphics
        Dim DS As System.Drawing. _
            Font = New System.Drawing.Font("ＭＳ ゴシック", 9)
        '描画時に使用するブラシを作成する
        Dim MyBrush As System.Drawing.Brush _
                = New System.Drawing. _
            SolidBrush(System.Drawing.Color.Black)
        '--------------------------------------------------------------
        Dim Kcal, I, Kd, Tmax, Nx As Integer
        ' Nt is the planned number of passes and Ki is how many count as done. Together they drive
        ' the progress bar and the remaining-time estimate.
        Dim Nt, Ki As Single
        Dim Ie, Ke, I1, Mfin, Kt, Kf As Integer
        Dim TK, TTf, RP1, DtimeY, Stempdy, VelMax As Single
        ' Dvelmax0 is passed to MatrixCalc and DvelCalc and is later written out as Stempdy.
        ' Dvelmax is passed to FvolumeCalc and the ResFile3 routines.
        Dim Dvelmax, Dvelmax0 As Double
        ' Shown comes after the form is displayed, so the status and progress appear and Show
        ' changes nothing. The calculation runs on the UI thread and repaints only through
        ' DoEvents.
        Show()
        '----------------------------------------------------------------
        SD11 = ""
        ' TimCal is called with 0 once before any stage and with 1 at each later stage, and every
        ' stage message appends the SD11 text it gives back.
        FL3DCom.TimCal(0, SD11)
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        '　ラベル3消去
        Label3.Text = ""
        '----------------------------------------------------------------
        If FL3DCom.KindTherm = 0 Then
            ' The parameter file path depends on KindTherm: index 1 when it is 0, otherwise index
            ' 2. The same path is read at pass 2 and handed to ParaOut at the end.
            FparaX = FL3DCom.Fpara(1)         '流れ
        Else
            FparaX = FL3DCom.Fpara(2)         '熱転写動画像
        End If
        ' ParaInp reads this scratch copy in DirOpen rather than FparaX itself.
        Fdumy = FL3DCom.DirOpen & "\FL3Dbuf.tmp"
        '--------------------------------------------------------------
        Fw1 = 0       '枝状結果面積 傾き
        Fw2 = 100     '枝状結果面積 切片
        '----------------------------------------------
        ResFile1U()            '節点数等　初期処理
        '----------------------------------------------
        FL3DCom.GausSetStd()
        '--------------------------------------------------------------
        Hym = "節点順序の処理  "
        FL3DCom.TimCal(1, SD11)
        Hym = Hym & SD11
        G.Clear(Color.White)
        G.DrawString(Hym, DS, MyBrush, 1, 1)
        '------------------------------------------------------------------
        '節点計算順処理
        Dim AX(FL3DCom.Npoint) As Single
        Dim AY(FL3DCom.Npoint) As Single
        Dim AZ(FL3DCom.Npoint) As Single
        FL3DCom.AxisValueTreat(AX, AY, AZ)
        '------------------------------------------
        ReDim FL3DCom.Kcomp(FL3DCom.Npoint)
        ReDim FL3DCom.KRcomp(FL3DCom.Npoint)
        For Ie = 1 To FL3DCom.Npoint
            FL3DCom.Kcomp(Ie) = Ie              '処理節点順序
        Next
        Dim LMax, LRR As Integer
        FL3DCom.BandWidth2(LRR, FL3DCom.Kcomp)
        FL3DCom.PnumImproveNew(LMax, LRR, AX, AY, AZ)
        '------------------------------------------------------------
        Erase AX
        Erase AY
        Erase AZ
        System.Windows.Forms.Application.DoEvents()   '強制的に画面描画

        '------------------------------------------------------------
        '初期設定処理
        Hym = "初期設定処理  "
        FL3DCom.TimCal(1, SD11)
        Hym = Hym & SD11
        G.Clear(Color.White)
        G.DrawString(Hym, DS, MyBrush, 1, 1)
        '-------------------------------------------------------------------
        InitialSet1()
        '-----------------------------------------------------------------
        Call FL3DCom.VolumeCalc()
        '-----------------------------------------------------------------
        If FL3DCom.KindElem = 0 Then
            'ﾃｯﾄﾗｰ体 局所座標
            Call FL3DCom.TrSet(FL3DCom.Tr)        'Tr 局所座標定数

        End If
        '---------------------------------------------------
        Dim JbandX, JBmax, Jxx, Jyy As Integer
        '-----------------------------------------------------------
        BandWidth(JbandX, JBmax)           'バンド幅の最大値
        '----------------------------------------------------------
        Jxx = JbandX + JbandX - 1
        Jyy = JBmax + JBmax - 1
        '--------------------------------------------------------
        Nx = Neff
        ' Arrays over Neff and over Npoint are sized separately, so callers must not mix the two
        ' index ranges.
        LMax = Jxx
        ReDim Tf(Nx)
        ReDim FL3DCom.Tff(Neff)
        ReDim Vold(Neff)
        ReDim Tft(FL3DCom.Npoint)
        ReDim Told(FL3DCom.Npoint)
        ReDim Toldx(FL3DCom.Npoint)
        ' Time analysis needs step copies (Tffx, Tff0, Tftx), while the quasi-steady loop needs
        ' Voldx. Each branch below touches only the arrays allocated for its own mode.
        If FL3DCom.Mstat > 0 Then
            ReDim FL3DCom.Tffx(Neff)
            ReDim Tff0(Neff)
            ReDim Tftx(FL3DCom.Npoint)
        Else
            ReDim Voldx(Neff)
        End If
        MemorySet(Jxx, Jyy)
        '------------------------------------------------------
        ReDim FL3DCom.PDVel(FL3DCom.Npoint, 9)
        If FL3DCom.Mstat = 0 Then
            ReDim FL3DCom.PDVelX(FL3DCom.Npoint, 9)
            ReDim FL3DCom.PDVelXX(FL3DCom.Npoint, 9)

        End If
        '------------------------------------------------------
        Call ElemLengthCalc()
        '------------------------------------------------------
        ' Mstat 0:準定常計算 1:time全解析 2:time 解析最終値のみ
        ResFile2(Jxx, Jyy)
        If FL3DCom.NDmatrix > 1 Then
            Label2.Text = "分割計算を実施しています。"
        End If
        '--------------------------------------------------------
        Dim Krev, Kreve, Meff As Integer
        ' With reverse analysis off there is a single round. With it on there are up to ten, and
        ' the loop leaves early once the velocity matches.
        If FL3DCom.Kreverse = 0 Then
            Krev = 1                         '正解析のみ
        Else
            Krev = 10                        '逆解析 最大回数
        End If
        ' A single pass is used only when KindFlow, KindTherm and Kconv are all 0. Every other
        ' combination runs up to NKmax passes.
        If FL3DCom.KindFlow = 0 And FL3DCom.KindTherm = 0 And FL3DCom.Kconv = 0 Then
            Kcal = 1
        Else
            Kcal = FL3DCom.NKmax           '熱転写計算の場合
        End If
        Kreve = 0                   '逆解析回数
        '********************************************************
        If FL3DCom.Mstat = 0 Then     'Time 解析をしない　ここから*********
            '**************************************************
            For I = 1 To Krev
                Call TempInitSet()
                Nt = Kcal                     '作業回数
                Ki = 0                       ' 計算回数
                Kd = 0
                For Meff = 1 To Kcal          '作業開始
                    Hym = "計算No." & Str(Meff) & "   "
                    FL3DCom.TimCal(1, SD11)
                    Hym = Hym & SD11
                    G.Clear(Color.White)
                    G.DrawString(Hym, DS, MyBrush, 1, 1)
                    '----------------------------------------------
                    If FL3DCom.Kconv > 0 And Meff = 2 Then
                        FL3DCom.KAICalc = 0
                        ' The file is copied only when it exists, so ParaInp never sees a missing
                        ' copy.
                        If System.IO.File.Exists(FparaX) = True Then   'ファイルチェック
                            FileCopy(FparaX, Fdumy)   'パラメーターファイルコピー
                            Call ParaInp(Fdumy, Kf)
                        Else
                            Kf = -1
                        End If
                        If Kf < 0 Then                        '先頭の実行
                            FL3DCom.CratioInit()
                        Else
                            Call AICalc()
                            '                  AICalc ＡＩ計算ルーチン
                            '                  CratioOpt   Cratio 最適化
                            Call CratioOpt()
                        End If
                    End If

                    '----------------------------------------------------
                    FL3DCom.PDiffVelCalc(Meff)
                    '----------------------------------------------------
                    System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
                    ' Ke and Tmax are tested right after this call. A negative Ke stops the inner
                    ' passes, and a positive Tmax after pass 1 counts as convergence.
                    Call MatrixCalc(Tmax, Ke, Meff, JbandX, JBmax, Dvelmax0)
                    System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
                    '------------------------------------------------------------
                    If Ke < 0 Then
                        Exit For
                    End If
                    ' Kd = 1 marks the final pass. Otherwise the history shifts (Voldx takes Vold
                    ' and Vold takes Tff, and Toldx and Told do the same when KindTherm > 0), so
                    ' the next pass sees the two previous iterates.
                    If Kcal = 1 Or (Meff > 1 And Tmax > 0) Then
                        Kd = 1                     '印刷
                    Else
                        '-------------------------------------------------------
                        For Ie = 1 To Neff
                            Voldx(Ie) = Vold(Ie)
                            Vold(Ie) = FL3DCom.Tff(Ie)
                        Next
                        '--------------------------------------------------
                        If FL3DCom.KindTherm > 0 Then
                            For Ie = 1 To FL3DCom.Npoint
                                Toldx(Ie) = Told(Ie)
                                Told(Ie) = Tft(Ie)        '温度保存
                            Next
                        End If
                    End If
                    If FL3DCom.Kreverse = 0 Then          '   正解析のみ
                        If Kd = 0 Then
                            Ki = Ki + 1                      '計算回数
                        Else
                            ' An early finish counts the skipped passes as done so the bar reaches
                            ' 100. For example, with Kcal = 20, Ki = 7 and convergence at Meff =
                            ' 8, I1 = 13 and Ki = 20.
                            I1 = Kcal - Meff + 1
                            Ki = Ki + I1     '計算回数 残り回数を含める
                        End If
                        ' This update happens only in forward-only runs; reverse rounds set the
                        ' bar after their inner loop instead.
                        ProgressBar1.Value = CInt(100 * Ki / Nt)     '進捗具合
                        If Meff > 1 Then             '計算時間を知らせる
                            Dim ED As DateTime = Now
                            TTf = TimeLap(FL3DCom.Timst, ED)
                            '   Meffは２以上を前提　１より小さくならない。
                            TK = Nt - Ki
                            ReqTime(Ki, TK, TTf)
                        End If
                    End If
                    ' Mfin keeps the last pass number for ResFile3, the final message and
                    ' Evaluation.
                    Mfin = Meff
                    If Kd > 0 Then
                        Exit For
                    End If
                Next
                '-----------------------------------------------------------
                If FL3DCom.Kreverse > 0 Then
                    ' When KindFlow is 0, reverse progress is 30 and 60 and then stays at 90; for
                    ' other flows it is 9 per round, reaching 90 at round 10.
                    Kreve = Kreve + 1     '逆解析回数
                    If FL3DCom.KindFlow = 0 Then
                        If Kreve < 3 Then
                            Ki = 30 * Kreve
                        Else
                            Ki = 90
                        End If
                    Else
                        Ki = 9 * Kreve               '逆解析のみ
                    End If
                    ProgressBar1.Value = Ki       '進捗具合
                    Dim ED As DateTime = Now                 '計算時間を知らせる
                    TTf = TimeLap(FL3DCom.Timst, ED)
                    TK = 100 - Ki
                    ReqTime(Ki, TK, TTf)
                    ' Mode 0 of FvolumeCalc returns VelMax, and its negative is compared with the
                    ' target VelAve. A difference below DvelMax ends the reverse rounds.
                    Call FvolumeCalc(Kf, 0, Dvelmax, VelMax)
                    VelAve1 = -VelMax
                    If Math.Abs(VelAve1 - FL3DCom.VelAve) < FL3DCom.DvelMax Then
                        Exit For
                    End If
                    ' Round 1, and every round when KindFlow is 0, scales the pressure by VelAve /
                    ' VelAve1: 2 × 1 / 0.8 gives 2.5. Later rounds interpolate linearly between
                    ' the last two pairs. With pressures 2 and 2.5, velocities 0.8 and 1.1 and a
                    ' target of 1, TK is 0.667 and the new pressure is 2.333. Round 10 makes no
                    ' update.
                    If Kreve < 10 Then
                        If FL3DCom.KindFlow = 0 Or Kreve = 1 Then
                            RatePress0 = RatePress1
                            RatePress1 = RatePress1 * FL3DCom.VelAve / VelAve1
                        Else
                            RP1 = RatePress1
                            TK = (FL3DCom.VelAve - VelAve0) / (VelAve1 - VelAve0)
                            RatePress1 = (1 - TK) * RatePress0 + TK * RatePress1
                            RatePress0 = RP1
                        End If
                        VelAve0 = VelAve1
                    End If
                End If
            Next
            System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
            '-------------------------------------------------------------
            '   計算結果をファイル出力
            Stempdy = Dvelmax0
            ' Output runs in this order: results file, then stresses, then ResFile4, then surface
            ' in/out flow in mode 1.
            Call ResFile3(Mfin, Dvelmax, Stempdy)
            System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
            '-------------------------------------------------------------
            '  面での応力も含めて計算
            Call StressCalc()
            System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
            '------------------------------------------------------------
            Call ResFile4()
            System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
            '-----------------------------------------------------------
            '  面上での溶出量
            Hym = "面の流出入量 計算中   "
            FL3DCom.TimCal(1, SD11)
            Hym = Hym & SD11
            G.Clear(Color.White)
            G.DrawString(Hym, DS, MyBrush, 1, 1)
            '-----------------------------------------------------
            '  面上での流出入量
            Call FvolumeCalc(Kf, 1, Dvelmax, VelMax)
            '  準定常計算　ここまで　**************************************
        Else
            '　Time 解析をする　　*************************************
            Dim NtBase As Single      ' 進捗計算用 進捗バー
            Dim Vave1, Vave2, Vave3, TimeC2, TimeD, DtimeX As Single
            Dim DateX1, DateX2, DateX3 As Date
            Dim Vave3B As Single
            Kt = 0
            ' Output times are spaced TimeD = TimeMax / Ntime apart. With TimeMax = 10 and Ntime =
            ' 5, outputs fall at 2, 4, 6, 8 and 10.
            NtBase = 100 / FL3DCom.Ntime     '進捗バー用の基準値
            Nt = FL3DCom.Ntime         '作業回数
            FL3DCom.TimeNew = 0                '解析時間
            Call InitDataSet()                 '　計算のための初期設定採取
            '--------------------------------------------------------
            Call ResFile3T(0, Dvelmax)       ' 見出しのみ
            ' The DateX and Vave triples hold the wall-clock and analysis times of the last three
            ' steps and are shifted once per step.
            DateX2 = Now         ' 計算時刻　Vave2 計算時点　　
            Vave2 = 0
            DateX1 = DateX2         '　計算時刻のｎｏｗ時　Vave1 計算時点　
            Vave1 = 0
            ' Kt is the index of the next output time, and Vave3B is that time.
            Kt = 1             'ループ１回計算済み
            FL3DCom.Dtime = FL3DCom.DtimeInit        '時間間隔　現在の最適値
            DtimeX = FL3DCom.Dtime        '時間間隔　現在の最適値
            TimeD = FL3DCom.TimeMax / FL3DCom.Ntime      '計算時間 中経過時刻
            '-------------------------------------------------------
            ' 初期計算No.=1
            FL3DCom.TimeNew = FL3DCom.Dtime    '計算No.1
            Vave3B = TimeD             '次の解析時刻
            ' Kinit = 0 makes the first pass record TimeStd and copy Tff into Tff0.
            Kinit = 0                        '時刻0での値を初期設定する。
            '----------------------------------------------
            Do
                Application.DoEvents()   '強制的に画面描画
                Kd = 0
                Hym = "時間" & Str(FL3DCom.TimeNew) & "   "
                FL3DCom.TimCal(1, SD11)
                Hym = Hym & SD11
                G.Clear(Color.White)
                G.DrawString(Hym, DS, MyBrush, 1, 1)
                '-------------------------------------------------------
                FL3DCom.PDiffVelCalcT()
                '----------------------------------------------------
                System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
                ' The step size is captured after each solve; DtimeY is reported at the end as the
                ' last step interval.
                Call MatrixCalcT(Ke, JbandX, JBmax)
                DtimeY = FL3DCom.Dtime    '解析時間間隔
                System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
                '----------------------------------------------
                DateX3 = DateX2          '　計算時刻のｎｏｗ時　２回前
                Vave3 = Vave2                        '解析時刻 ２回前
                DateX2 = DateX1          '　計算時刻のｎｏｗ時の一つ前
                Vave2 = Vave1                        '解析時刻 １回前
                DateX1 = Now                         '計算時刻　
                Vave1 = FL3DCom.TimeNew                 '解析時刻
                '-------------------------------------------------
                If FL3DCom.TimeNew >= Vave3B - 0.00001 Then
                    FL3DCom.TimeNew = Vave3B
                    Call ResFile3T(Kt, Dvelmax)
                    System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
                    '------------------------------------------------------------
                    '  面での応力も含めて計算
                    Call StressCalc()
                    System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
                    '------------------------------------------------------------
                    '  面上での流出入量
                    Hym = "面の流出入量 計算中   "
                    FL3DCom.TimCal(1, SD11)
                    Hym = Hym & SD11
                    G.Clear(Color.White)
                    G.DrawString(Hym, DS, MyBrush, 1, 1)
                    '-----------------------------------------------------
                    '  面上での流出入量
                    Call FvolumeCalc(Kf, 1, Dvelmax, VelMax)
                    Ki = Kt
                    ' If the analysis gap between the second- and third-last steps is at least
                    ' Dtime, it is paired with the wall time between those steps. Otherwise Dtime
                    ' is paired with the latest wall interval.
                    TK = Vave2 - Vave3       '実際の計算時間
                    If TK >= FL3DCom.Dtime Then     ' Dtime:最適計算時間
                        TTf = TimeLap(DateX3, DateX2)  '前回の時刻差異
                    Else
                        TK = FL3DCom.Dtime
                        TTf = TimeLap(DateX2, DateX1)  '前々回の時刻差異
                    End If
                    ReqTimeT(Ki, Nt, TK, TTf)
                    Fw1 = Fw1 + NtBase
                    ProgressBar1.Value = CInt(100 * Fw1 / Fw2)     '進捗具合
                    Kt = Kt + 1
                    ' The next output time is computed directly from Kt, so it does not carry
                    ' rounding from repeatedly adding TimeD.
                    Vave3B = FL3DCom.TimeMax * Kt / FL3DCom.Ntime
                End If
                '---------------------------------
                If Kt > FL3DCom.Ntime Then
                    Kreve = 1
                End If
                '-------------------------------------------------------
                If Kreve = 0 Then
                    ' The step grows only when it was not shortened for an output. If Dvelmax0 is
                    ' at most half of DvelMax it becomes 1.5 times larger, capped at 0.5·RateMAmax
                    ' and at TimeD. With RateMAmax = 2, steps of 0.4 become 0.6, then 0.9, then
                    ' 1.0.
                    If DtimeX < TimeD Then
                        If DtimeX = FL3DCom.Dtime Then
                            '定常計算　精度の向上
                            DvelCalc(Dvelmax0)
                            If Dvelmax0 <= 0.5 * FL3DCom.DvelMax Then
                                DtimeX = 1.5 * FL3DCom.Dtime
                            End If
                            If DtimeX > (0.5 * RateMAmax) Then
                                DtimeX = 0.5 * RateMAmax
                            End If
                            If DtimeX > TimeD - 0.00001 Then
                                DtimeX = TimeD
                            End If
                        End If
                    End If
                    ' A step that would reach past the next output time within 0.00001 is cut to
                    ' the exact gap. For TimeNew = 1.8, Vave3B = 2 and DtimeX = 0.6, the step is
                    ' 0.2, while DtimeX itself is kept.
                    TimeC2 = Vave3B - FL3DCom.TimeNew
                    If TimeC2 < DtimeX + 0.00001 Then
                        FL3DCom.Dtime = TimeC2
                    Else
                        FL3DCom.Dtime = DtimeX
                    End If
                    '------------------------------------------
                    If Kinit = 0 Then
                        '時刻０の値を初期値としてコピーする。
                        TimeStd = FL3DCom.TimeNew                  '時刻の基準値の保存
                        For Ie = 1 To Neff
                            Tff0(Ie) = FL3DCom.Tff(Ie)
                        Next
                    End If
                    '--------------------------------------
                    FL3DCom.TimeNew = FL3DCom.TimeNew + FL3DCom.Dtime     '次の解析時刻
                    For Ie = 1 To Neff
                        FL3DCom.Tffx(Ie) = FL3DCom.Tff(Ie)
                    Next
                    If FL3DCom.KindTherm > 0 Then
                        For Ie = 1 To FL3DCom.Npoint
                            Tftx(Ie) = Tft(Ie)
                            Toldx(Ie) = Tft(Ie)      '温度
                            Told(Ie) = Tft(Ie)      '温度
                        Next
                    End If
                    Svelold = 0
                    Stempold = 0
                    Kinit = 1
                End If
                Hym = "ﾙｰﾌﾟ終了   "
                FL3DCom.TimCal(1, SD11)
                Hym = Hym & SD11
                G.Clear(Color.White)
                G.DrawString(Hym, DS, MyBrush, 1, 1)
            Loop While Kreve <> 1
            System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
            '-------------------------------------------------------------
            Call ResFile4T()
        End If
        '********************************************************
        '進捗状況の100％表示
        '
        System.Windows.Forms.Application.DoEvents()   '強制的に画面描画
        ' The bar is set to 100 directly so rounding in either path cannot leave it short.
        ProgressBar1.Value = 100
        FL3DCom.TimCal(1, SD11)              '時間用
        Dim XMemory As Single
        ' The FreeMemoryGet result is divided by 1000, truncated by Int and labelled MB.
        XMemory = Int(FL3DCom.FreeMemoryGet() / 1000)
        Hym = "END   " & SD11 & "   " & Str(XMemory) + "MB free"
        ' SwK is closed at the end of this method, so every log line must be written before that.
        SwK.WriteLine(Hym)
        '================================================
        Dim SD11X As String
        ' Any time analysis counts as finished. A quasi-steady run counts only when MatrixCalc
        ' left Tmax > 0; otherwise the not-converged text is logged and shown, and results are
        ' still written.
        If Tmax > 0 Or FL3DCom.Mstat > 0 Then
            Label1.Text = "計算終了！"
            Label2.Text = "計算結果をファイルへ出力しました。"
            Label3.Text = Hym      'ラベル3
            Hym = "計算が終了しました。"
            ' Quasi-steady runs report the pass count, while time runs report and log the last
            ' step interval.
            If FL3DCom.Mstat = 0 Then
                Hym = Hym & FL3DCom.Cr & "繰り返し計算回数" & Str(Mfin)
            Else
                Hym = Hym & FL3DCom.Cr & "最終前の計算時間間隔" & Str(DtimeY)
                SD11X = "最終前の計算時間間隔," & Str(DtimeY)
                SwK.WriteLine(SD11X)
            End If
            Hym = Hym & FL3DCom.Cr & FL3DCom.CalcRes
        Else
            Hym = "計算が収束しませんでしたが、適否は"
            Hym = Hym & FL3DCom.Cr & "結果ファイルで流出入量の差異等で"
            Hym = Hym & FL3DCom.Cr & "判断してください!"
            SwK.WriteLine(Hym)
            Hym = Hym & FL3DCom.Cr & "計算結果をファイルへ出力しました。"
        End If
        '-------------------------------------------------------------------
        Me.BringToFront()          '最前面への移動
        MsgBox(Hym, MsgBoxStyle.OkOnly, "計算確認")
        '--------------------------------------------------------------------
        If FL3DCom.Mstat = 0 And FL3DCom.Kreverse = 0 Then
            Dim VT, VR1, VP, VN As Single
            Call Evaluation(Tmax, Mfin, VT, VR1, VP, VN, Stempdy)
            ParaOut(FparaX, VT, VR1, VP, VN)
        End If
        ' A negative Kf, from a missing parameter file or from ParaInp, is reported as an in/out
        ' flow imbalance and logged.
        If Kf < 0 Then
            Hym = "流出入量が不釣り合いです！"
            MsgBox(Hym, MsgBoxStyle.OkOnly, "計算エラー")
            SwK.WriteLine(Hym)
        End If
        ' The log is closed and the drawing surface released before the form closes itself.
        SwK.Close()
        '------------------------------------------------------------------
        G.Dispose()
        Me.Close()
        '
    End Sub
End Class
