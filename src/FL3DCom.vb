Imports System.IO

''' <summary>
''' Shared module: the model, the run conditions, the view state and the work arrays that every
''' form reads, and the routines they share.
''' </summary>
Public Module FL3DCom

    '----- ファイル環境・オプション -----
    Public Cr, DirOpen, Fm, Fy, Fadd, Title, CalcRes As String
    Public Fpara(2) As String
    ''' <summary>
    ''' Recent files occupy slots 1 to 6, newest first; slot 0 is never read or written by
    ''' UseFileAIn or UseFileAOut.
    ''' </summary>
    Public UFileA(6) As String
    ''' <summary>
    ''' KdataChange is set to 1 by the entry forms whenever an entered value differs from the stored
    ''' one, and DataStoreCheck asks the user only while it is nonzero.
    ''' </summary>
    Public KnewUFileA, KfileOK, InOut, KdataChange As Integer
    Public Koption(3) As Integer
    Public Kscreen, KcomSide As Integer
    Public Timst As Date

    '----- 解析データ -----
    Public Ndim, Nelem, Npoint, KindElem, IncVisc, Kvisc, KBodyForce, InitDataV, InitDataT, KpressP As Integer
    ''' <summary>
    ''' Each boundary count has a b twin; the bulk face setting sets NboundS, NBtempS and Nflux each
    ''' to the same total as its twin.
    ''' </summary>
    Public NboundP, NboundPb, NboundS, NboundSb, NBtempP, NBtempPb, NBtempS, NBtempSb, Nflux, Nfluxb As Integer
    ''' <summary>
    ''' NNelem(i, j) holds node j (1 to 20) of element i; the face tables hold the element number in
    ''' column 1 and the face number 1 to 6 in column 2, the ranges DataCheck enforces.
    ''' </summary>
    Public NNelem(,), JfixP(,), JfixS(,), KsurfRest(,), KsurfTrest(,), KsurfFlux(,) As Integer
    Public NrestP(), NTrestP() As Integer
    Public Xdata(), Ydata(), Zdata(), TempFixP(), TempFixS(), Pnorm(), TempInit() As Single
    Public VfixP(,), VfixS(,), Vinit(,), BoundSVal(,) As Single
    Public Rou, Rmyu, Rlamda, Ctherm, PressStd As Single
    Public Avisc(5), Accel(3) As Single

    '----- 計算条件 -----
    Public Mstat, Kreverse, KindFlow, KindTherm, KindWall, Kconv, NKmax, Ntime, Ngaus, NDmatrix, Nall As Integer
    Public TimeMax, DtimeInit, DvelMax, Tempi, TempWall, VelAve, EpsCalc, Dtime, TimeNew, Cratio As Single
    Public KAICalc, NparaSet As Integer
    Public ParaSet(,) As Single

    '----- 計算用作業領域 -----
    Public Kcomp(), KRcomp(), Lcomp(), NPrefer(), Nw() As Integer
    Public Shape(20), Ds(20), Dt(20), Du(20), Dss(20), Dtt(20), Duu(20), Dst(20), Dtu(20), Dus(20) As Double
    Public Dx(20), Dy(20), Dz(20) As Double
    Public XE(20), YE(20), ZE(20), UE(20), VE(20), WE(20), TE(20), UEb(20), VEb(20), WEb(20) As Double
    Public XG(27), YG(27), ZG(27), UG(27), VG(27), WG(27), TG(27) As Double
    Public Tr(20, 27) As Double
    Public PosGaus(3), WeightG(3) As Double
    Public RJmat(3, 3), RinvJ(3, 3), RinvJT(3, 3) As Double
    Public Tff(), Tffx() As Double
    Public PDVel(,), PDVelX(,), PDVelXX(,) As Double

    '----- 後処理 -----
    Public KindPost, Kvalue, Ktime, NDisp, Kcolorfill, KcontourPoint, KVecStep As Integer
    Public VdispMin, VdispMax, VecMaxb As Single
    Public Tfp() As Single

    '----- 作画 -----
    Public KE1, KE2, NSdraw, KnumSize, KnumSb As Integer
    Public KrearTreat As Integer = 1
    Public KE3DCut(3), KsurfPoint(8) As Integer
    Public KdrawElem(), KEorder(), KSorder(), KinnerLine(), KAppPoint() As Integer
    Public KSelem(,), KAppSide(,) As Integer
    Public KSideLine(,,) As Integer
    Public Xmodel(), Ymodel(), Zmodel(), Xview(), Yview(), Zview(), Xscreen(), Yscreen(), Xmouse(), Ymouse() As Single
    Public AxisMin(3), AxisMax(3), CenterPos(3), Xdraw(8), Ydraw(8) As Single
    Public TransMat(4, 4) As Single
    Public Rlenmax, Rlenmodel, DistFactor, HFactor, Eyeh, EyeAngle, ZRotate As Single
    Public XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xlower, Xupper, Ylower, Yupper As Single

    '----- マウスによる境界条件設定 -----
    Public KmouseDset, KmouseElem, KmouseSurf, KmouseDchange, KDrawDatMod, KStage As Integer

    '***** オプション入力（バックアップ、要素入力画面、節点入力画面、作画画面、共通辺） *****
    Public Sub OptFileIn()
        Dim j As Integer
        Dim csb() As String
        Dim ftemp As String = DirOpen & "\FL3DOpt.tmp"
        ' A missing file leaves the values set before the call.
        If File.Exists(ftemp) = False Then Exit Sub
        Dim StrmR As New StreamReader(ftemp)
        ' Field 0 of each line is the label OptFileOut writes, so values start at field 1; the
        ' labels use the full-width comma 、, so splitting on the ASCII comma keeps the field
        ' positions fixed, and CInt accepts the leading space Str puts before a positive number.
        csb = StrmR.ReadLine().Split(","c)
        For j = 1 To 3
            Koption(j) = CInt(csb(j))
        Next j
        Kscreen = CInt(StrmR.ReadLine().Split(","c)(1))
        KcomSide = CInt(StrmR.ReadLine().Split(","c)(1))
        StrmR.Close()
    End Sub

    '***** オプション出力 *****
    Public Sub OptFileOut()
        Dim StrmW As New StreamWriter(DirOpen & "\FL3DOpt.tmp")
        ' Keep these three lines in this order and layout, because OptFileIn reads them back by
        ' line position and field index.
        StrmW.WriteLine("オプション（バックアップ、要素入力画面、節点入力画面）," & Str(Koption(1)) & "," & Str(Koption(2)) & "," & Str(Koption(3)))
        StrmW.WriteLine("作画画面（0:全画面、1:標準サイズ）," & Str(Kscreen))
        StrmW.WriteLine("共通辺（0:非表示、1:表示）," & Str(KcomSide))
        StrmW.Close()
    End Sub

    '***** 最近使用したファイル入力（新しい順、空欄は""） *****
    Public Sub UseFileAIn()
        Dim i As Integer
        Dim ftemp As String = DirOpen & "\FL3DUseFile.tmp"
        Dim lines() As String = New String() {}
        ' A missing file leaves lines empty and all six slots become empty strings; a shorter file
        ' fills the remaining slots with empty strings, and lines past the sixth are ignored.
        If File.Exists(ftemp) Then lines = File.ReadAllLines(ftemp)
        For i = 1 To 6
            If i <= lines.Length Then UFileA(i) = lines(i - 1) Else UFileA(i) = ""
        Next i
    End Sub

    '***** 最近使用したファイル出力 *****
    Public Sub UseFileAOut()
        Dim i As Integer
        Dim StrmW As New StreamWriter(DirOpen & "\FL3DUseFile.tmp")
        For i = 1 To 6
            ' Exactly six lines are written, one per slot, so UseFileAIn maps line k back to slot
            ' k.
            StrmW.WriteLine(UFileA(i))
        Next i
        StrmW.Close()
    End Sub

    '***** 前回のファイル名入力（データ、計算結果、追加構造） *****
    Public Sub TmpFileIn()
        Dim ftemp As String = DirOpen & "\FL3DTemp.tmp"
        If File.Exists(ftemp) = False Then Exit Sub
        Dim lines() As String = File.ReadAllLines(ftemp)
        ' Each name is replaced only if its line exists, so a short file keeps the earlier values
        ' of the later names.
        If lines.Length > 0 Then Fm = lines(0)
        If lines.Length > 1 Then Fy = lines(1)
        If lines.Length > 2 Then Fadd = lines(2)
    End Sub

    '***** 今回のファイル名出力 *****
    Public Sub TmpFileOut()
        Dim StrmW As New StreamWriter(DirOpen & "\FL3DTemp.tmp")
        StrmW.WriteLine(Fm)
        StrmW.WriteLine(Fy)
        StrmW.WriteLine(Fadd)
        StrmW.Close()
    End Sub

    '***** 拡張子を除くファイル名作成 *****
    Public Sub FileName(ByVal f As String, ByRef body As String)
        ' InStrRev returns 0 when the character is absent, so a dot counts as the extension only
        ' if it follows the last backslash or slash: "data\model.dat" gives "data\model", while
        ' "C:\v1.2\model" and "model" come back unchanged.
        Dim i As Integer = InStrRev(f, ".")
        If i > InStrRev(f, "\") And i > InStrRev(f, "/") Then
            body = Left(f, i - 1)
        Else
            body = f
        End If
    End Sub

    '***** AI調整用パラメーター・セットの出力（FL3DCal4.ParaInpの形式） *****
    Public Sub ParaOutS(ByVal ftemp As String)
        Dim i, j As Integer
        Dim txs As String
        Dim StrmW As New StreamWriter(ftemp)
        StrmW.WriteLine("パラメーター評価セット")
        ' Each row written below holds the set number and ParaSet(i, 1) to ParaSet(i, 6), the
        ' seven columns the header names, and the count on this line equals the number of those
        ' rows.
        StrmW.WriteLine("組数,  " & Str(NparaSet))
        StrmW.WriteLine("＜組番号、追加係数、要素数、Re、収束回数評価、流出入評価、速度変化評価＞")
        For i = 1 To NparaSet
            txs = Str(i)
            For j = 1 To 6
                txs = txs & ",  " & Str(ParaSet(i, j))
            Next j
            StrmW.WriteLine(txs)
        Next i
        StrmW.WriteLine("AICalcの結果,  " & Str(KAICalc))
        StrmW.Close()
    End Sub

    '***** データ保存確認（Kstore = 7 で中止） *****
    Public Sub DataStoreCheck(ByRef Kstore As Integer)
        ' Kstore is cleared first so an unchanged model returns 0; otherwise it receives the
        ' MsgBox result, 6 for Yes (continue) or 7 for No.
        Kstore = 0
        If KdataChange = 0 Then Exit Sub
        Kstore = MsgBox("入力データが変更されていますが、ファイルへ保存されていません。" & Cr & "保存しないで続けますか？", MsgBoxStyle.YesNo, "データ保存確認")
    End Sub

    '***** データチェック（mode 1：結果を常に表示、mode 0：誤りがあるときのみ確認し Kstore = 7 で中止） *****
    Public Sub DataCheck(ByVal mode As Integer, ByRef Kstore As Integer)
        Dim i, j, k, n As Integer
        Dim msg As String = ""
        ' used(n) marks every node referenced by some element; it is indexed 0 to Npoint and only
        ' in-range node numbers are marked.
        Dim used(Npoint) As Integer

        For i = 1 To Nelem
            For j = 1 To 20
                n = NNelem(i, j)
                If n < 1 Or n > Npoint Then
                    msg = msg & "要素" & Str(i) & " の節点番号" & Str(n) & " が範囲外です。" & vbCrLf
                Else
                    used(n) = 1
                    ' Each node is compared with the earlier nodes of the same element, so a node
                    ' listed twice gives one message and one listed three times gives three,
                    ' because the second and third copies each match all earlier copies.
                    For k = 1 To j - 1
                        If NNelem(i, k) = n Then msg = msg & "要素" & Str(i) & " で節点" & Str(n) & " が重複しています。" & vbCrLf
                    Next k
                End If
            Next j
        Next i
        For n = 1 To Npoint
            If used(n) = 0 Then msg = msg & "節点" & Str(n) & " はどの要素にも使われていません。" & vbCrLf
        Next n
        For i = 1 To NboundP
            If NrestP(i) < 1 Or NrestP(i) > Npoint Then msg = msg & "固定点" & Str(i) & " の節点番号が範囲外です。" & vbCrLf
        Next i
        For i = 1 To NBtempP
            If NTrestP(i) < 1 Or NTrestP(i) > Npoint Then msg = msg & "温度固定点" & Str(i) & " の節点番号が範囲外です。" & vbCrLf
        Next i
        For i = 1 To NboundS
            If KsurfRest(i, 1) < 1 Or KsurfRest(i, 1) > Nelem Or KsurfRest(i, 2) < 1 Or KsurfRest(i, 2) > 6 Then msg = msg & "固定面" & Str(i) & " の要素・面番号が範囲外です。" & vbCrLf
        Next i
        For i = 1 To NBtempS
            If KsurfTrest(i, 1) < 1 Or KsurfTrest(i, 1) > Nelem Or KsurfTrest(i, 2) < 1 Or KsurfTrest(i, 2) > 6 Then msg = msg & "温度固定面" & Str(i) & " の要素・面番号が範囲外です。" & vbCrLf
        Next i
        For i = 1 To Nflux
            If KsurfFlux(i, 1) < 1 Or KsurfFlux(i, 1) > Nelem Or KsurfFlux(i, 2) < 1 Or KsurfFlux(i, 2) > 6 Then msg = msg & "熱流束面" & Str(i) & " の要素・面番号が範囲外です。" & vbCrLf
        Next i
        ' Density and viscosity are checked only for viscous flow, and the viscosity coefficient
        ' only when Kvisc is 0, the case with no viscosity formula.
        If IncVisc = 1 Then
            If Rou <= 0 Then msg = msg & "密度が正の値ではありません。" & vbCrLf
            If Kvisc = 0 And Rmyu <= 0 Then msg = msg & "粘性係数が正の値ではありません。" & vbCrLf
        End If

        ' In mode 1 Kstore stays 0 even when errors were listed; only mode 0 with errors can
        ' return 7 (No) to stop the caller.
        Kstore = 0
        If msg = "" Then
            If mode = 1 Then MsgBox("データに誤りはありません。", MsgBoxStyle.OkOnly, "データチェック")
        ElseIf mode = 1 Then
            MsgBox(msg, MsgBoxStyle.OkOnly, "データチェック")
        Else
            Kstore = MsgBox(msg & "このまま続けますか？", MsgBoxStyle.YesNo, "データチェック")
        End If
    End Sub

    Public Enum ShpFnc
        eShapeFnc = 1
    End Enum

    Public Enum IJacobSw
        Ijacob1Do = 1
    End Enum

End Module
