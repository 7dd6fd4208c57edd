Imports System.IO

Partial Module FL3DCom

    '***** 結果ファイルが探す行の前で終わったとき *****
    ' Closes the reader and says so. A view that has nothing to show passes itself, and it closes
    ' once the event that read the file has ended.
    Public Sub ResultFileError(ByVal sr As StreamReader, Optional ByVal frm As Form = Nothing)
        sr.Close()
        MsgBox("結果データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
        If frm IsNot Nothing Then frm.BeginInvoke(New MethodInvoker(AddressOf frm.Close))
    End Sub

    '***** 計算結果ファイルのヘッダ（計算条件）の読込み *****
    ' The header is the part ResFile1U writes: line 1 (inverse analysis or not), the title, the
    ' input file and the label,value lines of the run conditions, up to the first ruled line or
    ' result marker. Only the conditions are set; Title, Fm and the result arrays stay as they are,
    ' and values that a file of this kind does not hold keep their earlier values.
    Public Sub CfileIn1U(ByVal fyy As String)
        Dim str1, lab As String
        Dim strings() As String

        Dim fp As New StreamReader(fyy)

        str1 = fp.ReadLine
        If InStr(str1, "逆解析") > 0 Then
            Kreverse = 1
        Else
            Kreverse = 0
        End If
        str1 = fp.ReadLine                       'タイトル
        str1 = fp.ReadLine                       '入力データファイル

        Do
            str1 = fp.ReadLine
            If str1 Is Nothing Then Exit Do
            If str1.StartsWith("---") Or str1.StartsWith("＊＊") Then Exit Do
            strings = str1.Split(","c)
            lab = Trim(strings(0))
            Select Case lab
                Case "解析種類（0:定常、1:非定常）"
                    Mstat = CInt(Val(strings(1)))
                Case "計算打切り時間"
                    TimeMax = CSng(Val(strings(1)))
                    Ntime = CInt(Val(strings(3)))
                Case "計算時間間隔の初期値"
                    DtimeInit = CSng(Val(strings(1)))
                Case "計算1回の速度変化許容値", "平均流速の誤差許容値"
                    DvelMax = CSng(Val(strings(1)))
                Case "ニュートン流"
                    KindFlow = 0
                Case "非ニュートン流"
                    KindFlow = 1
                Case "等温流"
                    KindTherm = 0
                Case "非等温流"
                    KindTherm = 1
                Case "一定の温度", "初期温度"
                    Tempi = CSng(Val(strings(1)))
                Case "壁面の自動設定有"
                    KindWall = 0
                Case "壁面の自動設定なし"
                    KindWall = 1
                Case "壁面の一括設定温度"
                    TempWall = CSng(Val(strings(1)))
                Case "対流項なし"
                    Kconv = 0
                Case "対流項有り"
                    Kconv = 1
                Case "入口平均流速の絶対値"
                    VelAve = CSng(Val(strings(1)))
                Case "最大繰り返し計算回数"
                    NKmax = CInt(Val(strings(1)))
                Case "収束基準誤差率"
                    EpsCalc = CSng(Val(strings(1)))
            End Select
        Loop

        fp.Close()
    End Sub

    '***** 端数処理の桁の設定 *****
    ' r is the smallest step worth keeping (one millionth of the largest magnitude of a group).
    ' Its decade 10^e sets the rounding: e < 0 keeps -e decimals (kind 1), e >= 0 rounds to a
    ' multiple of 10^e (kind 2). Example: r = 2.5E-06 gives kind 1 with 6 decimals; r = 350 gives
    ' kind 2 with nx = 2 (hundreds).
    Public Sub RoundPrep(ByRef kind As Integer, ByRef nx As Integer, ByVal r As Single)
        Dim e As Integer

        e = CInt(Math.Floor(Math.Log10(CDbl(r))))
        If e < 0 Then
            kind = 1
            nx = -e
        Else
            kind = 2
            nx = e
        End If
    End Sub

    '***** 数値１個の端数処理 *****
    ' kind 0 leaves v as it is. Halves are rounded away from zero.
    Public Sub RoundTreat(ByVal kind As Integer, ByVal nx As Integer, ByRef v As Single)
        Dim p As Double

        Select Case kind
            Case 1
                p = 10.0# ^ nx
                v = CSng(Math.Round(v * p, MidpointRounding.AwayFromZero) / p)
            Case 2
                p = 10.0# ^ nx
                v = CSng(Math.Round(v / p, MidpointRounding.AwayFromZero) * p)
        End Select
    End Sub

    '***** 作画範囲の最大速度 *****
    ' The largest speed over the nodes of the drawn elements k1..k2. Tfp holds the three
    ' velocity components of node i in Tfp(3i-2..3i).
    Public Sub VecMaxCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByRef vmax As Single)
        Dim ke, j, ip, numpoint As Integer
        Dim v As Single

        If KindElem = 0 Then numpoint = 20
        vmax = 0.0#
        For ke = k1 To k2
            If KdrawElem(ke) > 0 Then
                For j = 1 To numpoint
                    ip = 3 * NNelem(ke, j)
                    v = CSng(Math.Sqrt(Tfp(ip - 2) ^ 2 + Tfp(ip - 1) ^ 2 + Tfp(ip) ^ 2))
                    If v > vmax Then vmax = v
                Next j
            End If
        Next ke
    End Sub

    '----- 後処理ビュー（FL3DPos3, FL3DPos6）のマウス操作 -----

    '***** ドラッグ開始 *****
    ' A press inside the picture starts a rotation (Shift) or a zoom rectangle (kdrag = 1).
    Public Sub ViewMouseDown(ByVal pic As PictureBox, ByVal e As MouseEventArgs, ByVal keyshift As Integer, ByRef kdrag As Integer)
        If e.Button <> MouseButtons.Left Then Exit Sub
        If e.X > 0 And e.Y > 0 AndAlso e.X < pic.Width And e.Y < pic.Height Then
            Xmouse(1) = e.X
            Ymouse(1) = e.Y
            Xmouse(2) = e.X
            Ymouse(2) = e.Y
            If keyshift = 0 Then kdrag = 1
        End If
    End Sub

    '***** ドラッグ中 *****
    ' Shift drags only follow the end point. Zoom drags redraw the reversible frame, which is
    ' erased by drawing the previous one again (kdrag 2 = a frame is on screen).
    Public Sub ViewMouseMove(ByVal pic As PictureBox, ByVal e As MouseEventArgs, ByVal keyshift As Integer, ByRef kdrag As Integer)
        If e.Button <> MouseButtons.Left Then Exit Sub
        If e.X <= 0 Or e.Y <= 0 Or e.X >= pic.Width Or e.Y >= pic.Height Then Exit Sub
        If keyshift = 0 And kdrag = 0 Then Exit Sub
        If kdrag > 1 Then Call FocusFrame(pic)
        Xmouse(2) = e.X
        Ymouse(2) = e.Y
        If keyshift = 0 Then
            Call FocusFrame(pic)
            kdrag = 2
        End If
    End Sub

    '***** ドラッグ矩形（反転枠）の表示 *****
    Public Sub FocusFrame(ByVal pic As PictureBox)
        Dim p1, p2 As Point
        p1 = pic.PointToScreen(New Point(CInt(Math.Min(Xmouse(1), Xmouse(2))), CInt(Math.Min(Ymouse(1), Ymouse(2)))))
        p2 = pic.PointToScreen(New Point(CInt(Math.Max(Xmouse(1), Xmouse(2))), CInt(Math.Max(Ymouse(1), Ymouse(2)))))
        ControlPaint.DrawReversibleFrame(New Rectangle(p1.X, p1.Y, p2.X - p1.X, p2.Y - p1.Y), Color.DarkGray, FrameStyle.Dashed)
    End Sub

    '***** Shift＋ドラッグによる回転 *****
    ' As in the other views: a drag of more than 50 px along the top or bottom fifth turns the
    ' model about Z, along the left or right fifth about X, 3 degrees per 50 px; elsewhere
    ' RotateCalc gives the turn about the line of sight for the quadrant of the drag. TransMat
    ' keeps the turn, so a caller can apply it to further arrays. krot = 1 when the model turned.
    Public Sub ViewRotate(ByVal pic As PictureBox, ByRef krot As Integer)
        Dim dx, dy, c As Single
        Dim jp As Integer
        Dim rotexy(4, 4) As Single

        krot = 0
        dx = Xmouse(2) - Xmouse(1)
        dy = Ymouse(2) - Ymouse(1)
        If Math.Abs(dx) <= 50 And Math.Abs(dy) <= 50 Then Exit Sub
        If (Ymouse(1) < 0.2 * pic.Height And Ymouse(2) < 0.2 * pic.Height) Or (Ymouse(1) > 0.8 * pic.Height And Ymouse(2) > 0.8 * pic.Height) Then
            Call TmatrixCalD(0.0#, 0.0#, 3.0# * dx / 50.0#, TransMat)
        ElseIf (Xmouse(1) < 0.2 * pic.Width And Xmouse(2) < 0.2 * pic.Width) Or (Xmouse(1) > 0.8 * pic.Width And Xmouse(2) > 0.8 * pic.Width) Then
            Call TmatrixCalD(3.0# * dy / 50.0#, 0.0#, 0.0#, TransMat)
        Else
            If Ymouse(1) + Ymouse(2) < pic.Height Then
                If Xmouse(1) + Xmouse(2) < pic.Width Then jp = 2 Else jp = 1
            Else
                If Xmouse(1) + Xmouse(2) < pic.Width Then jp = 3 Else jp = 4
            End If
            Call RotateCalc(jp, c)
            If jp <= 0 Then Exit Sub
            EyeAngle = CSng(Math.Atan(Eyeh / Rlenmodel) * 180.0# / Math.PI)
            Call TmatrixCalE(90.0# - EyeAngle, 0.0#, 0.0#, TransMat)
            Call TmatrixCalD(0.0#, 0.0#, c, rotexy)
            Call TmatMulti(TransMat, rotexy)
            Call TmatrixCalE(EyeAngle - 90.0#, 0.0#, 0.0#, TransMat)
            Call TmatMulti(rotexy, TransMat)
        End If
        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
        krot = 1
    End Sub

    '***** ドラッグ矩形による部分拡大 *****
    ' Asks, then keeps the elements whose projection lies in the rectangle. When none is found
    ' the earlier selection comes back. kzoom = 1 when the selection changed.
    Public Sub ViewZoom(ByVal pic As PictureBox, ByRef kzoom As Integer)
        Dim i, k1, k2 As Integer
        Dim gr As Graphics = pic.CreateGraphics()

        kzoom = 0
        Call DrawFocusRect(gr)
        gr.Dispose()
        If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") <> MsgBoxResult.Yes Then Exit Sub

        Call MouseCalc()
        k1 = KE1
        k2 = KE2
        Dim kdsave(Nelem) As Integer
        For i = k1 To k2
            kdsave(i) = KdrawElem(i)
        Next i
        Call ElemSearch(KE1, KE2)
        If KE1 < 1 Then
            MsgBox("拡大する要素がありません！", , "操作エラー")
            KE1 = k1
            KE2 = k2
            For i = k1 To k2
                KdrawElem(i) = kdsave(i)
            Next i
        Else
            kzoom = 1
        End If
    End Sub

End Module
