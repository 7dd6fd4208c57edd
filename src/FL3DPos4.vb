Imports System.IO

Public Class FL3DPos4
    Dim PicImage As Bitmap                                 'ドローイング用ビットマップ
    Dim Fx As String                                       '画像保存ファイル
    Dim LabBuf As String                                   'ラベル

    ''' <summary>
    ''' 0 makes DrawExecute re-derive axis ranges and the range label and, unless a zoom is being
    ''' drawn, re-centre and re-orient the model. InitDrawExe sets it to 2 after drawing. ResizeEnd
    ''' only acts once it is above 0, and TextInputAll only compares parameters then.
    ''' </summary>
    Dim InitFlag As Integer
    ''' <summary>
    ''' Set to -1 only while Button6 redraws a restored view, so DrawExecute does not write that
    ''' redraw back into the history.
    ''' </summary>
    Dim Kbackward As Integer
    ''' <summary>
    ''' 1 while Shift is held (set in KeyDown, cleared by any KeyUp); the mouse handlers then rotate
    ''' the model instead of selecting a zoom box.
    ''' </summary>
    Dim KeyShift As Integer
    ''' <summary>
    ''' Nonzero makes DrawExecute call OuterReset instead of rebuilding KSelem through InnerCheck2,
    ''' and skip the history save; DrawExecute puts it back to 0 after every draw.
    ''' </summary>
    Dim KindRot As Integer
    ''' <summary>
    ''' 0 idle, 1 after a plain left press or during the zoomed redraw, 2 while a reversible frame
    ''' is on screen and must be erased before the next one. Nonzero also makes DrawExecute keep the
    ''' model centring and skip the range header.
    ''' </summary>
    Dim KmouseDrag As Integer
    ''' <summary>
    ''' 0 reuses the last projection; 1 recomputes it and resets eye height from HFactor; 2, set
    ''' after a mouse rotation, recomputes it but keeps the current eye height.
    ''' </summary>
    Dim KparamChange As Integer
    ''' <summary>
    ''' History slots 0 to 8, indexed by Nstore, one per drawn view: side-line option, element
    ''' range, whether the view came from a zoom drag, and the two view factors.
    ''' </summary>
    Dim KcomStore(8) As Integer
    ''' <summary>
    ''' Allocated in Load as (8, Nelem); row Nstore keeps the KdrawElem flags of the view saved in
    ''' that slot.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    Dim KE1Store(8) As Integer
    Dim KE2Store(8) As Integer
    Dim KMDragStore(8) As Integer
    ''' <summary>
    ''' Slot index of the latest saved view. Callers increment it before drawing; DrawExecute folds
    ''' it back to 8 by dropping slot 0 once it passes 8, and Button6 steps it down.
    ''' </summary>
    Dim Nstore As Integer
    ''' <summary>
    ''' TimeAnal is the time read with the current step and shown in the header; TimeWait is the
    ''' minimum number of seconds per slide, taken from TextBox5.
    ''' </summary>
    Dim TimeAnal As Single, TimeWait As Single
    ''' <summary>
    ''' Last mouse position seen inside the picture box; moves that report the same position are
    ''' ignored.
    ''' </summary>
    Dim Xmb As Single, Ymb As Single
    Dim Xmd As Single, Ymd As Single                       'ボタンを押した点（拡大矩形の起点）
    ''' <summary>
    ''' Sorted zoom frame in picture-box coordinates, rewritten on every drag move.
    ''' </summary>
    Dim XYfocus As Rectangle
    '--- 3角形要素作画関連の配列定義 ---
    Dim Knum(3) As Integer
    ''' <summary>
    ''' Ksnum(1..3) holds the edge numbers of the crossings found for the current level, edge n
    ''' running from node n to node n+1 and edge 3 back to node 1; Xside/Yside hold the matching
    ''' pixel points.
    ''' </summary>
    Dim Ksnum(3) As Integer
    ''' <summary>
    ''' Crossings of the previous level, kept so that the band between two levels can be filled;
    ''' Xsideb/Ysideb hold their pixel points.
    ''' </summary>
    Dim Ksnumb(2) As Integer
    ''' <summary>
    ''' Kstd(i) is the colour index, 0 to 511, for level i and is passed to ColorSet; Kstd and Zstd
    ''' are sized NDisp in Load and filled by IsoDraw.
    ''' </summary>
    Dim Kstd() As Integer
    ''' <summary>
    ''' First time step: 0 for value kinds read from the velocity/pressure block, 1 for those read
    ''' from the shear block.
    ''' </summary>
    Dim KtimeBase As Integer
    ''' <summary>
    ''' Zstd(0..ndiv) holds ascending level values from VdispMin to VdispMax; every level search
    ''' below relies on this order.
    ''' </summary>
    Dim Zstd() As Single

    Dim DistFStore(8) As Single
    Dim HFactStore(8) As Single
    ''' <summary>
    ''' Xbuf/Ybuf are the pixel vertices of the current sub-triangle; Xdumy/Ydumy are its projected
    ''' vertices before XYCalc. Index 0 is not used.
    ''' </summary>
    Dim Xbuf(3) As Single, Xdumy(3) As Single, Xside(3) As Single, Xsideb(2) As Single
    Dim Ybuf(3) As Single, Ydumy(3) As Single, Yside(3) As Single, Ysideb(2) As Single
    ''' <summary>
    ''' Data values at the three vertices of the current sub-triangle.
    ''' </summary>
    Dim Zdumy(3) As Single

    ''' <summary>
    ''' Opens the result file afresh and reads time step kset into Tfp by scanning from the start,
    ''' then closes it. Used for single steps, while slide runs share one open reader.
    ''' </summary>
    Private Sub CfileInp2(ByVal kset As Integer, ByVal fxx As String)
        Dim sr As New StreamReader(fxx)

        Call CfileInp2SU(kset, sr)

        sr.Close()

    End Sub

    ''' <summary>
    ''' Reads time step kset from a reader that is already open and moves it forward, so calls with
    ''' rising kset on one reader read successive steps without rescanning. The search has no
    ''' end-of-file stop, so the requested step must appear later in the stream. The value stored
    ''' per node in Tfp depends on Kvalue.
    ''' </summary>
    Private Sub CfileInp2SU(ByVal kset As Integer, ByVal sr As StreamReader)                 'データ入力

        Dim sbuf As String
        Dim dummy() As String                                  'データ文字列分解バッファ
        Dim i, k As Integer
        Dim xx, yy, ww As Single
        Dim uu, vv As Single

        ' Skips ahead to the step header whose second field equals kset; its third field becomes
        ' TimeAnal. Headers of earlier steps are passed over.
        Do
            sbuf = sr.ReadLine()
            dummy = sbuf.Split(","c)

            If dummy(0) = "＜時間メッシュ番号、時間＞" Then
                k = CInt(dummy(1))
                TimeAnal = CSng(dummy(2))
                If k = kset Then Exit Do
            End If

        Loop

        ' Kinds below 3 and kind 5 sit in the velocity/pressure block, kinds 3 and 4 in the shear
        ' block; this split matches the KtimeBase choice in Load.
        If Kvalue < 3 Or Kvalue = 5 Then
            Do
                sbuf = sr.ReadLine()
            Loop Until sbuf = "＊＊ 速度・圧力等の出力 ＊＊"
        Else
            Do
                sbuf = sr.ReadLine
            Loop Until sbuf = "＊＊ 剪断速度等の出力 ＊＊"
        End If

        ' Discards the single line between the block header and the node rows.
        sbuf = sr.ReadLine()

        ' Node rows must come in node order 1..Npoint; field 0 is ignored and fields 1 to 3 are
        ' read as xx, yy, ww.
        For i = 1 To Npoint
            sbuf = sr.ReadLine()
            dummy = sbuf.Split(","c)
            xx = CSng(dummy(1))
            yy = CSng(dummy(2))
            ww = CSng(dummy(3))
            Select Case Kvalue
                ' Kinds below 3 read field 4 into uu and, only when KindTherm > 0, field 5 into
                ' vv. Kind 1 stores uu; any other kind below 3 stores vv, which stays 0 when
                ' KindTherm is 0.
                Case Is < 3
                    uu = CSng(dummy(4))
                    If KindTherm > 0 Then vv = CSng(dummy(5))
                    If Kvalue = 1 Then
                        Tfp(i) = uu
                    Else
                        Tfp(i) = vv
                    End If

                Case 5
                    uu = CSng(dummy(4))
                    If KindTherm > 0 Then vv = CSng(dummy(5))
                    ' Kind 5 stores the length of (xx, yy, ww); for example, 3, 4, 0 gives 5.
                    Tfp(i) = Math.Sqrt(xx * xx + yy * yy + ww * ww)

                ' Kind 3 takes field 1; kind 4 and any other kind take field 3.
                Case 3
                    Tfp(i) = xx
                Case Else
                    Tfp(i) = ww
            End Select

        Next i

    End Sub

    ''' <summary>
    ''' Maps kdiv in 0..511 onto a blue, cyan, green, yellow, red ramp, with one 128-wide quarter
    ''' per Case. Example: kdiv 300 is in quarter 2, kb = 44, giving RGB (88, 255, 0). A kdiv of 512
    ''' or more matches no Case and leaves colorx as it was passed in.
    ''' </summary>
    Private Sub ColorSet(ByVal kdiv As Integer, ByRef colorx As Color)              'カラー計算

        Dim a As Double, kb As Integer

        ' Ends of each quarter: 0 gives (0,0,127) and 127 about (0,95,254); 128 gives (0,93,255)
        ' and 255 about (0,252,1); 256 gives (0,255,0) and 383 gives (254,255,0); 384 gives
        ' (255,255,0) and 511 gives (255,1,0).
        Select Case CInt(Int(kdiv / &H80))
            Case 3
                kb = kdiv - &H180
                colorx = Color.FromArgb(&HFF, &HFF - 2 * kb, 0)
            Case 2
                kb = kdiv - &H100
                colorx = Color.FromArgb(2 * kb, &HFF, 0)
            Case 1
                kb = kdiv - &H80
                a = &H5D + 1.25 * kb
                colorx = Color.FromArgb(0, a, &HFF - 2 * kb)
            Case 0
                a = 0.75 * kdiv
                colorx = Color.FromArgb(0, a, &H7F + kdiv)
        End Select

    End Sub

    ''' <summary>
    ''' Used when a level produced three crossings, which happens when it passes through a vertex
    ''' and so reports the same point on both edges meeting there. Moves the first pair of
    ''' coinciding points to entries 1 and 2 and the remaining crossing, on the opposite edge, to
    ''' entry 3, keeping Ksnum, Xside and Yside aligned. Example: if points 1 and 3 coincide, the
    ''' new order is old 1, old 3, old 2.
    ''' </summary>
    Private Sub CP3Prep()                                                           'ゼロ幅の要素の並び替え

        Dim i, ic, kb, kc As Integer
        Dim khh(3) As Integer
        Dim ksnumh(3) As Integer
        Dim xsidex(3) As Single
        Dim ysidex(3) As Single

        kc = 0
        For i = 1 To 2
            For kb = i + 1 To 3
                If Xside(i) = Xside(kb) And Yside(i) = Yside(kb) Then
                    khh(1) = i
                    khh(2) = kb
                    kc = 1
                    Exit For
                End If
            Next kb
            If kc > 0 Then Exit For
        Next i
        ' The index not in the coinciding pair becomes khh(3).
        For i = 1 To 3
            If i <> khh(1) And i <> khh(2) Then
                khh(3) = i
                Exit For
            End If
        Next i

        ' Copies the entries first so that the permutation reads unchanged values.
        For i = 1 To 3
            ksnumh(i) = Ksnum(i)
            xsidex(i) = Xside(i)
            ysidex(i) = Yside(i)
        Next i

        For i = 1 To 3
            ic = khh(i)
            Ksnum(i) = ksnumh(ic)
            Xside(i) = xsidex(ic)
            Yside(i) = ysidex(ic)
        Next i

    End Sub

    ''' <summary>
    ''' Handles, after CP3Prep, a level that passes through a vertex and across the opposite edge.
    ''' kc is that vertex and kk the first other vertex below the level; the low side is the
    ''' triangle kc, opposite-edge crossing, kk. Afterwards only two crossings remain, the
    ''' opposite-edge one and the one on kc's other edge, sorted by edge number, so the caller can
    ''' set j1 = 2 and handle the next level as after an ordinary two-point line.
    ''' </summary>
    Private Sub CP3Treat(ByRef gr As Graphics, ByVal idiv As Integer, ByVal colorx As Color, ByVal kind As Integer)                    'ゼロ幅（一点）描画

        Dim ca As Integer, kc, kk As Integer, i, ks1, ks2, kb As Integer
        Dim pen1 As New Pen(colorx)

        ks1 = Ksnum(1)                                     'ゼロ幅とその上の節点番号
        ks2 = Ksnum(2)
        ' CrossNode on the two coinciding edges gives their shared vertex, which is the vertex the
        ' level passes through.
        Call CrossNode(ks1, ks2, kc)
        For i = 1 To 3
            If i <> kc Then
                If Zdumy(i) < Zstd(idiv) Then
                    kk = i
                    Exit For
                End If
            End If
        Next i

        '--- 下面の処理 ---
        If kind > 0 And Kcolorfill > 0 Then
            ' With kind > 0 and filling on, the low-side triangle goes to PaintExe in the current
            ' level colour; otherwise only the line from the vertex to the opposite crossing is
            ' drawn.
            Xdraw(1) = Xbuf(kc)
            Xdraw(2) = Xside(3)
            Xdraw(3) = Xbuf(kk)
            Ydraw(1) = Ybuf(kc)
            Ydraw(2) = Yside(3)
            Ydraw(3) = Ybuf(kk)
            Call PaintExe(gr, 3, colorx, 0)
        Else
            gr.DrawLine(pen1, Xbuf(kc), Ybuf(kc), Xside(3), Yside(3))
        End If

        ' kb is the edge joining kc and kk, on the low side, and its entry is dropped. If Ksnum(1)
        ' is that edge, entries 2 and 3 shift down; otherwise entry 3 replaces entry 2.
        Call SideNumber(kc, kk, kb)

        If Ksnum(1) = kb Then
            ca = 1
        Else
            ca = 2
        End If

        Select Case ca
            Case 1
                For i = 1 To 2
                    Ksnum(i) = Ksnum(i + 1)
                    Xside(i) = Xside(i + 1)
                    Yside(i) = Yside(i + 1)
                Next i
            Case 2
                Ksnum(2) = Ksnum(3)
                Xside(2) = Xside(3)
                Yside(2) = Yside(3)
        End Select
        ' Keeps Ksnum(1) < Ksnum(2), the same ascending order the edge scan in ElemDraw produces,
        ' which the equality test before QuadRangle depends on.
        If Ksnum(1) > Ksnum(2) Then Call SideChange(1, 2)

    End Sub

    ''' <summary>
    ''' Returns in kc the vertex shared by edges ks1 and ks2, found as the vertex opposite the
    ''' remaining edge. Example: edges 1 and 2 leave edge 3 (nodes 3 and 1), so kc = 2. If ks1
    ''' equals ks2, the first edge not listed is used.
    ''' </summary>
    Private Sub CrossNode(ByVal ks1 As Integer, ByVal ks2 As Integer, ByRef kc As Integer)  '辺と交わる節点の計算

        Dim i, kc2 As Integer

        For i = 1 To 3
            If i <> ks1 And i <> ks2 Then
                kc2 = i
                Exit For
            End If
        Next i

        Select Case kc2
            Case 1
                kc = 3
            Case 2
                kc = 1
            Case 3
                kc = 2

        End Select

    End Sub

    ''' <summary>
    ''' Finds the level indices kstart..kend that a triangle with values zmin..zmax touches,
    ''' assuming Zstd is ascending. kstart is the level at or below zmin (0 when zmin is under every
    ''' level); kend is the highest level not above zmax (ndiv when zmax reaches the top). kstart =
    ''' -1 means the triangle lies wholly outside the levels and is skipped. Example: Zstd
    ''' 0,10,20,30,40 with zmin 12 and zmax 27 gives kstart 1 and kend 2.
    ''' </summary>
    Private Sub DivSet(ByRef kstart As Integer, ByRef kend As Integer, ByVal ndiv As Integer, ByVal zmax As Single, ByVal zmin As Single)            'レベル設定

        Dim i, ic As Integer

        If zmax < Zstd(0) Then
            kstart = -1
            Exit Sub
        Else
            If zmin > Zstd(ndiv) Then
                kstart = -1
                Exit Sub
            End If
        End If

        If zmin < Zstd(0) Then
            kstart = 0
        Else
            ic = 0
            For i = 1 To ndiv
                If zmin < Zstd(i) Then
                    kstart = i - 1
                    ic = 1
                    Exit For
                End If
            Next i
            If ic = 0 Then kstart = ndiv
        End If

        If zmax >= Zstd(ndiv) Then
            kend = ndiv
        Else
            For i = ndiv - 1 To 0 Step -1
                If zmax >= Zstd(i) Then
                    kend = i
                    Exit For
                End If
            Next i
        End If


    End Sub

    ''' <summary>
    ''' Sets the plot box in picture-box pixels; the 185-pixel right margin holds the legend that
    ''' IsoDraw draws from Xupper + 35. Must run again after any resize, before DrawExecute reads
    ''' these bounds.
    ''' </summary>
    Private Sub DrawAreaSet()                                                               '作画エリアのセット
        Xlower = 30.0#
        Xupper = PictureBox1.Width - 185
        Ylower = 40.0#
        Yupper = PictureBox1.Height - 40
    End Sub

    ''' <summary>
    ''' Full redraw onto gr. It reads parameters first, then re-centres and re-orients the model
    ''' when InitFlag is 0. It writes the header text and recomputes projection, axes and face order
    ''' when KparamChange &gt; 0. It then draws the contours and saves the view in the history.
    ''' KparamChange and KindRot are cleared at the end, so each flag set by a caller applies to one
    ''' draw only.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)                                           'ドローイング
        Dim sbuf As String
        Dim i, kb, kc As Integer             'i:節点番号用    kb,kc:履歴の移動用
        Dim Dpix As Single, Dpiy As Single                           'X,Y方向解像度
        Dim BoxXX As Single, BoxYY As Single   'X,Y方向ボックスの幅
        Dim rlenx As Single
        Dim FontA As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        Dim brushA As Brush = New SolidBrush(Color.Black)
        Dim zmax As Single, zmin As Single

        sbuf = ""

        Dpix = gr.DpiX                                                                       'X方向解像度
        Dpiy = gr.DpiY                                                                       'Y方向解像度

        BoxXX = Xupper - Xlower
        BoxYY = Yupper - Ylower

        ' Must come before the KparamChange test below, because TextInputAll may raise it.
        Call ParamInp()                                                                     'データ入力

        If InitFlag = 0 Then
            Call AxisCheck(KE1, KE2, rlenx)
            ' Rlenmax is taken from the first AxisCheck only and is reused by later draws.
            If Rlenmax = 0.0# Then Rlenmax = rlenx

            ' A zoom redraw (KmouseDrag nonzero) keeps the present centring and orientation.
            ' Otherwise model coordinates are shifted so the bounding-box centre becomes the
            ' origin, and the model is turned by ZRotate about Z.
            If KmouseDrag = 0 Then                     '再描画等の際は初期値設定を行わない
                For i = 1 To 3
                    CenterPos(i) = 0.5 * (AxisMin(i) + AxisMax(i))    '座標の中央値
                Next i

                For i = 1 To Npoint
                    Xmodel(i) = Xdata(i) - CenterPos(1)    'X方向の補正された座標
                    Ymodel(i) = Ydata(i) - CenterPos(2)    'Y方向の補正された座標
                    Zmodel(i) = Zdata(i) - CenterPos(3)    'Z方向の補正された座標
                Next i

                Eyeh = Rlenmax * HFactor               '視点の高さレベル
                Call TmatrixCalD(0.0#, 0.0#, ZRotate, TransMat)         'モデル初期方向
                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)      'モデルの変換
            End If
            sbuf = "X座標 " & Str(AxisMin(1)) & "～" & Str(AxisMax(1))
            sbuf = sbuf & "    Y座標 " & Str(AxisMin(2)) & "～" & Str(AxisMax(2))
            Label11.Text = sbuf & "    Z座標 " & Str(AxisMin(3)) & "～" & Str(AxisMax(3))

        End If

        ' The header range is over the nodes of the drawn elements (RangeCalc); the legend itself
        ' spans VdispMin..VdispMax.
        If KmouseDrag = 0 Then
            Call RangeCalc(KE1, KE2, zmax, zmin)
            Select Case Kvalue                                'データ区分
                Case 1
                    sbuf = "圧力"
                Case 2
                    sbuf = "温度"
                Case 3
                    sbuf = "剪断速度"
                Case 4
                    sbuf = "剪断応力"
                Case 5
                    sbuf = "全速"
            End Select

            LabBuf = sbuf & "等高線図"
            Label1.Text = Title & vbCrLf & LabBuf

            sbuf = "作画範囲の" & sbuf & "＝" & Str(zmin) & "～" & Str(zmax)
            sbuf = sbuf & "    時間＝" & Str(TimeAnal)

            gr.DrawString(sbuf, FontA, brushA, 10.0#, 10.0#)

        End If

        If KparamChange > 0 Then

            ' A mouse rotation sets KparamChange to 2, which keeps the eye height produced by that
            ' rotation instead of resetting it from HFactor.
            If KparamChange = 1 Then Eyeh = Rlenmax * HFactor               '視点の高さレベル
            Rlenmodel = Rlenmax * DistFactor               'モデル上の視点の距離
            Call CoordiChange(Rlenmodel)          '変換後の座標計算
            ' zmin is reused here only to pass the value 0.8 × Rlenmax to PerspecCalc.
            zmin = 0.8 * Rlenmax
            Call PerspecCalc(KE1, KE2, zmin, Xview, Yview, Zview, Xscreen, Yscreen)         '透視座標の計算
            Call AxisCheck2(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)                      '座標軸の最大最小
            Call DrawScale(Dpix, Dpiy, BoxXX, BoxYY, XaxisMin, XaxisMax, YaxisMin, YaxisMax)       '座標軸の作画

            ' With KindRot = 0, KSelem is reallocated (ReDim clears it) before InnerCheck2 refills
            ' it; rotations, resizes and the home button take the OuterReset path instead.
            If KindRot = 0 Then
                ReDim KSelem(Nelem, 6)
                Call InnerCheck2(KE1, KE2)
            Else
                Call OuterReset(KE1, KE2)
            End If
            Call EyeCheck(KE1, KE2)                                            '要素の表裏
            Call SurfSort(KE1, KE2)                                             '表面データの整理
        End If

        Call IsoDraw(gr, KE1, KE2, NDisp, VdispMin, VdispMax)   '等高線法による作画　　　配列：Isurf

        ' The history save is skipped for rotations and for Button6's own redraw. When Nstore has
        ' reached 9, slots 1..8 shift to 0..7, dropping the oldest, and the new view goes in slot
        ' 8. Only elements KE1..KE2 are written to the slot's KdrawStore row.
        If KindRot = 0 And Kbackward = 0 Then
            If Nstore > 8 Then
                Nstore = 8
                For i = 1 To Nstore
                    kb = i - 1
                    For kc = 1 To Nelem
                        KdrawStore(kb, kc) = KdrawStore(i, kc)
                    Next kc
                    KcomStore(kb) = KcomStore(i)
                    KE1Store(kb) = KE1Store(i)
                    KE2Store(kb) = KE2Store(i)
                    KMDragStore(kb) = KMDragStore(i)
                    DistFStore(kb) = DistFStore(i)
                    HFactStore(kb) = HFactStore(i)
                Next i
            End If
            For kc = KE1 To KE2
                KdrawStore(Nstore, kc) = KdrawElem(kc)
            Next kc
            KcomStore(Nstore) = KcomSide
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KMDragStore(Nstore) = KmouseDrag
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor

        End If
        KparamChange = 0
        KindRot = 0

        Application.DoEvents()              '処理中の他操作許可 

    End Sub

    ''' <summary>
    ''' Slide-show draw. It reuses the projection, face order and history from the last DrawExecute
    ''' and redraws only the header and contours for the current Tfp values. KSelem is cleared by
    ''' the ReDim here.
    ''' </summary>
    Private Sub DrawExecute2(ByRef gr As Graphics)                                           'ドローイング
        Dim sbuf As String
        Dim FontA As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        Dim brushA As Brush = New SolidBrush(Color.Black)
        Dim zmax As Single, zmin As Single

        sbuf = ""

        ReDim KSelem(Nelem, 6)

        Call RangeCalc(KE1, KE2, zmax, zmin)                            'データの最大値、最小値

        Select Case Kvalue                                'データ区分
            Case 1
                sbuf = "圧力"
            Case 2
                sbuf = "温度"
            Case 3
                sbuf = "剪断速度"
            Case 4
                sbuf = "剪断応力"
            Case 5
                sbuf = "全速"
        End Select
        LabBuf = sbuf & "等高線図"
        Label1.Text = Title & vbCrLf & LabBuf

        sbuf = "作画範囲の" & sbuf & "＝" & Str(zmin) & "～" & Str(zmax)
        sbuf = sbuf & "    時間＝" & Str(TimeAnal)

        gr.DrawString(sbuf, FontA, brushA, 10.0#, 10.0#)

        Call IsoDraw(gr, KE1, KE2, NDisp, VdispMin, VdispMax)   '等高線法による作画　　　配列：Isurf

        Application.DoEvents()              '処理中の他操作許可 

    End Sub

    ''' <summary>
    ''' Draws the dashed reversible frame for Xmouse/Ymouse in screen coordinates. Drawing the same
    ''' rectangle a second time erases it, which is how MouseMove removes the previous frame.
    ''' Corners are ordered first so that width and height are never negative.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim rect1 As Rectangle
        Dim focusP1 As Point, focusP2 As Point

        If Xmouse(1) <= Xmouse(2) Then
            focusP1.X = CInt(Xmouse(1))
            focusP2.X = CInt(Xmouse(2))
        Else
            focusP1.X = CInt(Xmouse(2))
            focusP2.X = CInt(Xmouse(1))
        End If

        If Ymouse(1) <= Ymouse(2) Then
            focusP1.Y = CInt(Ymouse(1))
            focusP2.Y = CInt(Ymouse(2))
        Else
            focusP1.Y = CInt(Ymouse(2))
            focusP2.Y = CInt(Ymouse(1))
        End If


        focusP1 = PictureBox1.PointToScreen(focusP1)
        focusP2 = PictureBox1.PointToScreen(focusP2)

        'Point → Rectangle
        rect1.X = focusP1.X
        rect1.Y = focusP1.Y
        rect1.Width = focusP2.X - focusP1.X
        rect1.Height = focusP2.Y - focusP1.Y

        'フォーカス枠の作成
        ControlPaint.DrawReversibleFrame(rect1, Color.DarkGray, FrameStyle.Dashed)

    End Sub

    ''' <summary>
    ''' Draws one sub-triangle (pixel vertices in Xbuf/Ybuf, values in Zdumy) for levels
    ''' kstart..kend. With Kcolorfill on, each region below level ka gets ka's colour and the region
    ''' above the last level gets the next colour; with it off, only level lines are drawn. For each
    ''' level it collects edge crossings and picks a shape helper from this level's crossing count
    ''' j1 and the previous level's count ic2. zmax and zmin are the triangle's extremes from
    ''' LimitValue.
    ''' </summary>
    Private Sub ElemDraw(ByRef gr As Graphics, ByVal kstart As Integer, ByVal kend As Integer, ByVal ndiv As Integer, ByVal zmax As Single, ByVal zmin As Single)            '等高線種別による３角形作画

        Dim i, j As Integer
        Dim j1 As Integer     '1,2,3個の数
        Dim ic, ic2, ic3 As Integer           '作業用
        Dim t1, fr1, fr2 As Single        'fr1:節点1重み係数　　fr2:節点3重み係数
        Dim ka As Integer           'レベルコード番号
        Dim colorA As Color                'レベルごとの色指定用
        Dim kb As Integer
        Dim kd As Integer                  '面分割処理の区分
        Dim jcross As Integer        '他の交点の辺上節点
        Dim kcross As Integer        '退避した交点の節点
        Dim ks1 As Integer, ks2 As Integer
        Dim kup As Integer, kdown As Integer             '最大値未満の節点、最小値より上の節点
        Dim kdown2 As Integer

        '--- レベル最小値チェック
        If zmin < Zstd(0) Then
            ' kdown = 1 when the triangle dips below the lowest level, and that part is left
            ' unfilled. kup = 1 when the triangle rises above the top level, and then LastTreat
            ' does not fill above the last level.
            kdown = 1
        Else
            kdown = 0
        End If

        '--- レベル最大値チェック
        If zmax > Zstd(ndiv) Then
            kup = 1
        Else
            kup = 0
        End If

        '--- 全部が同一レベル内にあるか
        ic = 1
        ' Flat-triangle check: ic stays 1 only if all three values are equal.
        For i = 1 To 2
            For j = i + 1 To 3
                If Zdumy(i) <> Zdumy(j) Then
                    ic = 0
                    Exit For
                End If
            Next
            If ic = 0 Then Exit For
        Next
        '--- 1レベル要素処理
        If ic > 0 Then
            ' A flat triangle lying exactly on level kstart is drawn in that level's colour even
            ' without filling, as an outline. Otherwise, with filling on, it takes the colour of
            ' the band above kstart; for example, values all 15 with levels 0,10,20 give kstart 1
            ' and colour Kstd(2). Without filling and off a level, nothing is drawn.
            If Zdumy(1) = Zstd(kstart) Then
                kdown2 = 1
            Else
                kdown2 = 0
            End If
            If Kcolorfill = 0 Or kdown2 > 0 Then
                ic2 = kstart              '元の始点ナンバー
            Else
                If kstart < ndiv Then
                    ic2 = kstart + 1

                Else          '上限値=最大値
                    ic2 = ndiv
                End If
            End If

            If Kcolorfill > 0 Or kdown2 > 0 Then
                Call ColorSet(Kstd(ic2), colorA)            '作図色
                Call TriAngleE(gr, colorA)
            End If

            Exit Sub
        End If

        ' ic3 stays 0 until a level has produced crossings; from then on, ic2 holds the previous
        ' level's crossing count.
        ic3 = 0
        For ka = kstart To kend                   'レベルコード番号
            Call ColorSet(Kstd(ka), colorA)            '作図色
            Dim pen1 As New Pen(colorA)
            j1 = 0                                  '辺の数

            ' Edge i runs from node i to node j = i + 1, and edge 3 closes back to node 1. Edges
            ' with equal end values are skipped, so a level lying along an edge gives no crossing
            ' there.
            For i = 1 To 3                              '各辺ごとの計算
                If i < 3 Then
                    j = i + 1
                Else
                    j = 1
                End If
                If Zdumy(i) <> Zdumy(j) Then               '2節点での値が異なる場合のレベル処理
                    fr1 = Zstd(ka) - Zdumy(i)
                    fr2 = Zstd(ka) - Zdumy(j)
                    ' A product of 0 or less means the level lies between the two end values, ends
                    ' included. fr1 = |level − z_i| / |z_i − z_j| is snapped to 0 or 1 within
                    ' 1e-4, so a crossing at a vertex gets exactly that vertex's point, which the
                    ' equality tests elsewhere depend on. Example: z_i 10, z_j 30 and level 15
                    ' give fr1 = 0.25, a quarter of the way from node i.
                    If fr1 * fr2 <= 0.0# Then               'i,j節点間に該当レベルのデータが存在
                        j1 = j1 + 1                          'レベル線の直線の端部
                        Ksnum(j1) = i                     '線の両端部の節点番号（1つの下位三角形内)
                        t1 = Math.Abs(Zdumy(i) - Zdumy(j))
                        fr1 = Math.Abs(fr1 / t1)
                        If fr1 < 0.0001 Then
                            fr1 = 0.0#
                        Else
                            If Math.Abs(fr1 - 1.0#) < 0.0001 Then fr1 = 1.0#
                        End If
                        fr2 = 1.0# - fr1
                        Xside(j1) = fr2 * Xbuf(i) + fr1 * Xbuf(j)    '交点の座標値
                        Yside(j1) = fr2 * Ybuf(i) + fr1 * Ybuf(j)
                    End If
                End If

            Next i

            '-----------------------------------------------------
            '                       1つの小三角形内の処理
            '-----------------------------------------------------

            If j1 > 0 Then
                ' Two equal points mean the level only touches a vertex, so they count as one
                ' crossing. Three crossings mean the level passes through a vertex and crosses the
                ' far edge; CP3Prep rearranges them.
                Select Case j1                                  '交わる線の数第1次チェック
                    Case 2
                        If Xside(1) = Xside(2) And Yside(1) = Yside(2) Then j1 = 1
                    Case 3
                        Call CP3Prep()                       '3点で交差する場合の配列の整理
                End Select

                '--- 処理領域外（レベル下限）の処理

                If ic3 = 0 Then                      '処理領域の下限で交差する線が存在しない場合
                    ' First line in this triangle, so the region below it is bounded by the
                    ' triangle's own edges only.
                    Select Case j1                                  '交わる線の数による分岐
                        Case 1
                            ' One crossing gives a one-point line. With filling on, ZvalueCheck
                            ' reports whether the other vertices lie below the touched vertex; if
                            ' so, the whole triangle gets this level's colour.
                            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(1), Yside(1))
                            If Kcolorfill > 0 Then          '内面着色がある場合の標準作画色での塗りつぶし
                                Call ZvalueCheck(kdown2)  '交点付近の関数上昇中の時の1を返す
                                If kdown2 > 0 Then Call TriAngleE(gr, colorA)
                            End If
                        Case 2
                            ' Two crossings: with kdown set, the lower part is below the lowest
                            ' level and stays unfilled. Otherwise jcross is the vertex cut off by
                            ' the line. If it is above the level, the low side is the
                            ' quadrilateral with the other two vertices (QuadRangle2); otherwise
                            ' it is the cut-off triangle itself (TriAngle).
                            If kdown > 0 Then                    'レベル下限以下にある場合
                                gr.DrawLine(pen1, Xside(1), Yside(1), Xside(2), Yside(2))
                            Else
                                ks1 = Ksnum(1)                        '始点
                                ks2 = Ksnum(2)                        '終点
                                Call CrossNode(ks1, ks2, jcross)          '辺上以外のnode番号
                                If Zdumy(jcross) > Zstd(ka) Then
                                    Call QuadRangle2(gr, ks1, ks2, jcross, colorA)    'レベル下限値以下で切れる場合
                                Else
                                    Call TriAngle(gr, jcross, colorA)      'レベル下限値以下で切れない場合
                                End If
                            End If

                        Case 3                                    '3点で交差する場合
                            ' kd = 0 draws only the line; kd = 1 also fills the low-side triangle.
                            ' j1 becomes 2 because CP3Treat leaves two crossings.
                            If kdown > 0 Then
                                kd = 0                            '面分割正側処理
                            Else
                                kd = 1                            '面分割負側処理
                            End If
                            Call CP3Treat(gr, ka, colorA, kd)
                            j1 = 2
                    End Select

                    '--- 処理領域内で交わる場合
                Else
                    ' On later levels, the band between the previous crossings (Xsideb) and the
                    ' current ones gets the current colour. ic2 = 1 means the previous level only
                    ' touched a vertex.
                    Select Case ic2
                        Case 1
                            Select Case j1
                                Case 1
                                    ' Both this level and the previous one only touch vertices, so
                                    ' the whole triangle lies in this band.
                                    gr.DrawLine(pen1, Xside(1), Yside(1), Xside(1), Yside(1))
                                    If Kcolorfill > 0 Then Call TriAngleE(gr, colorA)
                                Case 2

                                    ' kcross is the vertex the previous level touched. If the
                                    ' current line cuts off that same vertex, the band is the
                                    ' triangle TriAngle draws; otherwise it is the quadrilateral
                                    ' on the far side.
                                    For i = 1 To 3
                                        If Xsideb(1) = Xbuf(i) And Ysideb(1) = Ybuf(i) Then
                                            kcross = i
                                            Exit For
                                        End If
                                    Next i
                                    ks1 = Ksnum(1)                        '始点
                                    ks2 = Ksnum(2)                        '終点
                                    Call CrossNode(ks1, ks2, jcross)          '辺上以外のnode番号
                                    If kcross = jcross Then                           '３角形の切り取りの場合
                                        Call TriAngle(gr, jcross, colorA)
                                    Else                                            '４角形の切り取りの場合
                                        Call QuadRangle2(gr, ks1, ks2, jcross, colorA)   'レベル下限値以上との交差辺
                                    End If

                                Case 3                                    '3点で交差する場合
                                    Call CP3Treat(gr, ka, colorA, Kcolorfill)
                                    j1 = 2
                            End Select

                        ' ic2 = 2: the previous level crossed two edges. For j1 = 1, jcross is the
                        ' vertex the current level touches and kcross the vertex cut off by the
                        ' previous line. If they match, the band is the previous line plus that
                        ' vertex (TriAngle2); otherwise it is the previous line plus the two other
                        ' vertices (QuadRangle3).
                        Case 2
                            Select Case j1
                                Case 1
                                    For i = 1 To 3
                                        If Xside(1) = Xbuf(i) And Yside(1) = Ybuf(i) Then
                                            jcross = i
                                            Exit For
                                        End If
                                    Next i
                                    ks1 = Ksnumb(1)                        '始点
                                    ks2 = Ksnumb(2)                        '終点
                                    Call CrossNode(ks1, ks2, kcross)          '辺上以外のnode番号
                                    If jcross = kcross Then
                                        Call TriAngle2(gr, jcross, colorA)
                                    Else
                                        Call QuadRangle3(gr, ks1, ks2, kcross, colorA)    'レベル下限値未満の半分に関わる面積,レベル上限値を超える部分も含む
                                    End If
                                Case 2
                                    ' Both lines on the same pair of edges give a four-sided
                                    ' strip. Otherwise they share one edge and the strip wraps
                                    ' around a vertex, giving a pentagon.
                                    If Ksnum(1) = Ksnumb(1) And Ksnum(2) = Ksnumb(2) Then
                                        Call QuadRangle(gr, colorA)
                                    Else
                                        Call Pentagon(gr, colorA)
                                    End If
                                Case 3
                                    ' QuadRangle4 also reduces the three crossings to two for the
                                    ' next level, hence j1 = 2.
                                    Call QuadRangle4(gr, colorA)                 '4角形作画
                                    j1 = 2
                            End Select
                    End Select

                End If

                ' After the last level, with filling on and the triangle not rising above the top
                ' level, the region above gets the next level's colour, or the top level's colour
                ' when already at ndiv.
                If ka = kend And Kcolorfill > 0 Then      'レベル上限値か最後のかは内面着色がある場合

                    If j1 > 0 And kup = 0 Then                       'レベル上限と交わる場合

                        If ka < ndiv Then
                            kb = ka + 1
                        Else
                            kb = ndiv
                        End If
                        Call ColorSet(Kstd(kb), colorA)
                        Call LastTreat(gr, j1, ka, colorA)

                    End If

                Else                        'レベル上限値以外の作画（内面着色時)
                    ' Otherwise this level's crossings become the previous ones for the next
                    ' level. With filling off this also runs on the last level, where the saved
                    ' values are not used.
                    ic3 = 1
                    For j = 1 To j1
                        Ksnumb(j) = Ksnum(j)
                        Xsideb(j) = Xside(j)
                        Ysideb(j) = Yside(j)
                    Next j
                    ic2 = j1
                End If

            Else                            '--- ゼロ幅要素の作画

                ' No crossings at this level means the triangle lies strictly above it. If it is
                ' the only level, the triangle sits inside one band and is filled whole with the
                ' colour above. Example: levels 0,10,20 and values 12,14,18 give kstart = kend = 1
                ' and colour Kstd(2).
                If kstart = kend And Kcolorfill > 0 Then

                    If kstart < ndiv Then
                        kb = kstart + 1
                    Else
                        kb = ndiv
                    End If
                    Call ColorSet(Kstd(kb), colorA)
                    Xdraw(1) = Xbuf(1)
                    Xdraw(2) = Xbuf(2)
                    Xdraw(3) = Xbuf(3)
                    Ydraw(1) = Ybuf(1)
                    Ydraw(2) = Ybuf(2)
                    Ydraw(3) = Ybuf(3)
                    Call PaintExe(gr, 3, colorA, 0)
                End If
            End If

            pen1.Dispose()
        Next ka


    End Sub

    ''' <summary>
    ''' Binds PicImage to the picture box and redraws into it through DrawExecute. Callers set the
    ''' flags first and create a new PicImage where the size changed. InitFlag = 2 afterwards marks
    ''' the model as set up.
    ''' </summary>
    Private Sub InitDrawExe()                                               '初期のドローイング
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)               'エディット表示された座標等のクリア
        Call DrawExecute(gr)
        InitFlag = 2                                          'ドローイングの終了確認
        gr.Dispose()

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Fills Zstd and Kstd for levels z1..z2 in ndiv steps, draws the legend right of the plot,
    ''' then draws every face in KEorder/KSorder order. For each face, the value at its centre goes
    ''' into node slot 0 of Xscreen, Yscreen and Tfp, the face is drawn as triangles fanning from
    ''' that centre, and its edge lines are drawn last. numl and nl are set only for KindElem 0, so
    ''' other kinds draw no faces.
    ''' </summary>
    Private Sub IsoDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, ByVal ndiv As Integer, ByVal z1 As Single, ByVal z2 As Single)     'ドローイング

        Dim sbuf As String
        Dim kb, ksurf As Integer, i, isurf As Integer     'kb:作業用 ksurf:表面番号　i:汎用
        Dim numl As Integer          '要素の辺の数
        Dim nl As Integer            '要素の表示辺の数
        Dim ip, jp, jb, kp As Integer
        Dim ks, kl As Integer         'ks:始点座標番号 kl:側線表示用
        Dim kh, kdraw As Integer
        Dim kds, dke As Integer                 '含まれる等高線レベルの開始，終了
        Dim xk1, yk1, xk2, yk2 As Single      'X,Y方向座標
        Dim constA As Single, constB As Single            '定数（汎用）
        Dim Xh As Single, Yh As Single, Th As Single           'X,Y,データ値の作業用変数（汎用）
        Dim xx As Single, yy As Single
        Dim weight As Single      'weight:汎用
        Dim tdiv As Single                                         '等高線分割数
        Dim z3 As Single                          'z3:等高線のレベル値
        Dim ylev As Single                        '前のレベルの作画Y値
        Dim kmh As Single, kml As Single          '要素内の最大値，最小値
        Dim step1 As Single, xx1 As Single, yy1 As Single
        Dim colorA As Color              '作画色指定用
        Dim FontA As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)


        '--- レバールの色分類数（背景、白色は除く） ---

        If KindElem = 0 Then
            numl = 8                                        '要素の面数
            nl = 4                                    '要素の辺数
        End If

        tdiv = (z2 - z1) / ndiv                     'レベル値差分

        xk1 = Xupper + 35.0#                                  'レベル色作画X始点
        xk2 = xk1 + 40.0#                                     'レベル色作画X終点
        constA = xk2 + 5.0#                               'レベル表示X値
        yk1 = Ylower
        yk2 = 20.0#

        '--- 座標値の書き込み用STEP値計算 ---

        If ndiv > 20 Then
            ' Legend rows are 20 pixels apart for up to 20 levels and 1 pixel apart beyond that.
            ' Rows start at the bottom, yy1 = Ylower + step × ndiv, and move up.
            step1 = 1.0#
        Else
            step1 = yk2
        End If
        constB = 4.0#
        yy1 = yk1 + step1 * ndiv
        For i = 0 To ndiv
            ' The last level is set to z2 exactly rather than computed. Colour indices spread the
            ' levels over 0..511; for example, ndiv 10 gives Kstd(5) = CInt(255.5) = 256, pure
            ' green.
            If i < ndiv Then
                z3 = z1 + (z2 - z1) * i / ndiv              'レベルの分割
            Else
                z3 = z2
            End If
            Zstd(i) = z3
            Kstd(i) = CInt(511.0# * i / ndiv)
            Call ColorSet(Kstd(i), colorA)
            Dim pen1 As New Pen(colorA)
            If i = 0 Then
                gr.DrawLine(pen1, xk1, yy1, xk2, yy1)
            Else
                yy1 = yy1 - step1                             'レベル色作画Y値

                ' Each legend band, from the previous row (ylev) to this one, is filled in this
                ' level's colour, matching ElemDraw, which paints the region below level i in
                ' colour i.
                If Kcolorfill > 0 Then
                    Xdraw(1) = xk1
                    Xdraw(2) = xk2
                    Xdraw(3) = xk2
                    Xdraw(4) = xk1
                    Ydraw(1) = yy1
                    Ydraw(2) = yy1
                    Ydraw(3) = ylev
                    Ydraw(4) = ylev
                    PaintExe(gr, 4, colorA, 0)
                Else
                    gr.DrawLine(pen1, xk1, yy1, xk2, yy1)
                End If
            End If
            ' Labels are written for every level when there are at most 20 levels, otherwise only
            ' at indices 0, 64, 128, 192 and 256. ylev briefly holds the label's y and is set back
            ' to the row's y at the end of the pass.
            If ndiv < 21 Or (i = 0 Or i = 64 Or i = 128 Or i = 192 Or i = 256) Then
                sbuf = Str(z3)
                ylev = yy1 - constB
                gr.DrawString(sbuf, FontA, Brushes.Black, constA, ylev)    'レベル表示作画
            End If
            ylev = yy1
        Next i


        '-----------------------------------------------------
        '                      各面の処理
        '-----------------------------------------------------

        For ksurf = 1 To NSdraw
            ' ks is the element and isurf the face within it; SurfaceSet puts the face's eight
            ' node numbers into KsurfPoint(1..8).
            ks = KEorder(ksurf)
            isurf = KSorder(ksurf)
            '表示面の節点座標の取得:要素タイプ別
            If KindElem = 0 Then                                   'KindElem 0:8面体
                Call SurfaceSet(ks, isurf, KsurfPoint)
            End If

            '-----------------------------------------------------
            '                     三角面の作画
            '-----------------------------------------------------
            Xh = 0.0#
            Yh = 0.0#
            Th = 0.0#

            ' The centre value weights odd positions by −0.25 and even positions by 0.5 (the
            ' weights sum to 1), as at the centre of an eight-node quadratic face. The same pass
            ' finds the face's min and max and, without filling, stores the pixel outline in
            ' Xdraw/Ydraw.
            For kh = 1 To numl                           '三角要素中心の座標計算（１要素8面）
                '--- 側面4面の計算
                kb = kh Mod 2
                If kb > 0 Then
                    If KindElem = 0 Then weight = -0.25                     'KindElem = 0 8面体
                Else
                    If KindElem = 0 Then weight = 0.5                      '
                End If
                kp = KsurfPoint(kh)
                xx = Xscreen(kp)
                yy = Yscreen(kp)
                Xh = Xh + weight * xx
                Yh = Yh + weight * yy
                Th = Th + weight * Tfp(kp)                      '中心点の値
                If Kcolorfill = 0 Then                             '内面塗りつぶしがない場合
                    Call XYCalc(xx, yy)                '座標値の計算（Dpi,倍率）
                    Xdraw(kh) = xx                   '作画用座標値
                    Ydraw(kh) = yy
                End If
                If kh = 1 Then
                    kml = Tfp(kp)
                    kmh = kml
                Else
                    If Tfp(kp) < kml Then
                        kml = Tfp(kp)
                    Else
                        If Tfp(kp) > kmh Then
                            kmh = Tfp(kp)
                        End If
                    End If
                End If
            Next kh
            ' The centre goes into slot 0 so the fan triangles can refer to it like a node. Its
            ' value is clamped to the face's range: corners 10 and mid-sides 20 give −10 + 40 =
            ' 30, which is clamped to 20.
            Xscreen(0) = Xh
            Yscreen(0) = Yh
            If Th < kml Then
                Th = kml
            Else
                If Th > kmh Then Th = kmh
            End If
            Tfp(0) = Th

            ' Without filling, the face outline is first painted white so that lines from faces
            ' drawn earlier behind it are hidden.
            If Kcolorfill = 0 Then
                Call PaintExe(gr, numl, Color.White, 0)
            End If

            '------------------------------------------------------
            '        三角要素の作画（等高線ごと小レベル設定法）
            '------------------------------------------------------

            For ip = 1 To numl                         '頂部に含まれる要素
                ' Triangle ip uses points ip and ip + 1 (wrapping from 8 to 1) plus the centre.
                ' Only triangles that reach some level range (kds ≥ 0) are converted to pixels and
                ' drawn.
                Knum(1) = KsurfPoint(ip)
                If ip < numl Then
                    Knum(2) = KsurfPoint(ip + 1)
                Else
                    Knum(2) = KsurfPoint(1)
                End If
                Knum(3) = KsurfPoint(0)
                Call TriAngleSet()                           '３角要素作成
                Call LimitValue(kmh, kml)                    '最大値,最小値
                Call DivSet(kds, dke, ndiv, kmh, kml)            '含まれる等高線レベル計算
                If kds >= 0 Then
                    For jp = 1 To 3
                        xx = Xdumy(jp)
                        yy = Ydumy(jp)
                        Call XYCalc(xx, yy)                '座標値の計算（Dpi,倍率）
                        Xbuf(jp) = xx
                        Ybuf(jp) = yy
                    Next jp
                    Call ElemDraw(gr, kds, dke, ndiv, kmh, kml)    '３角要素の作画処理    Ybuf:XY軸座標値　　tfp:要素の最大値，最小値
                End If

            Next ip

            '-----------------------------------------------------
            '          要素内の部分境界線作画(要素辺表示ある場合)
            '-----------------------------------------------------

            For kh = 1 To nl
                ' Each of the nl side lines runs through three outline points, 2kh − 1, 2kh and
                ' 2kh + 1, wrapping to 1; for example, kh = 4 uses points 7, 8 and 1. A line is
                ' skipped when KcomSide is 0 and KinnerLine marks it.
                kl = KSideLine(ks, isurf, kh)      '作画する線分
                kdraw = 1                                    '作画有無チェック
                If KcomSide = 0 AndAlso KinnerLine(kl) <> 0 Then kdraw = 0    '表示辺と重複＆非表示選択の場合
                If kdraw > 0 Then
                    kb = 2 * kh - 1
                    kp = KsurfPoint(kb)
                    xx = Xscreen(kp)
                    yy = Yscreen(kp)
                    Call XYCalc(xx, yy)                                    '座標値の計算
                    For jb = 1 To 2
                        kb = kb + 1
                        If kb > numl Then kb = 1
                        kp = KsurfPoint(kb)
                        xx1 = Xscreen(kp)
                        yy1 = Yscreen(kp)
                        Call XYCalc(xx1, yy1)                               '座標値の計算
                        gr.DrawLine(Pens.Black, xx, yy, xx1, yy1)
                        If jb = 1 Then
                            xx = xx1
                            yy = yy1
                        End If
                    Next jb
                End If

            Next kh

        Next ksurf


    End Sub

    ''' <summary>
    ''' Paints the region above level idiv in colorx after the last level. It counts the vertices
    ''' above the level (k1 first, k2 second). With one crossing (a touched vertex), the touch point
    ''' and the two vertices above it form a triangle. With two crossings, one vertex above gives a
    ''' triangle and two give a quadrilateral.
    ''' </summary>
    Private Sub LastTreat(ByRef gr As Graphics, ByVal ic As Integer, ByVal idiv As Integer, ByVal colorx As Color)

        Dim i, k1, k2, k3, kk, kf, kh As Integer

        kk = 0
        For i = 1 To 3
            If Zdumy(i) > Zstd(idiv) Then
                kk = kk + 1
                If kk = 1 Then            'レベル上限値より高い方の節点
                    k1 = i
                Else
                    k2 = i
                End If
            End If
        Next i

        If ic = 1 Then
            If kk > 0 Then
                Xdraw(1) = Xside(1)
                Xdraw(2) = Xbuf(k1)
                Xdraw(3) = Xbuf(k2)
                Ydraw(1) = Yside(1)
                Ydraw(2) = Ybuf(k1)
                Ydraw(3) = Ybuf(k2)
                Call PaintExe(gr, 3, colorx, 0)
            End If
        Else
            Select Case kk
                Case 1
                    Xdraw(1) = Xside(1)
                    Xdraw(2) = Xside(2)
                    Xdraw(3) = Xbuf(k1)
                    Ydraw(1) = Yside(1)
                    Ydraw(2) = Yside(2)
                    Ydraw(3) = Ybuf(k1)
                    Call PaintExe(gr, 3, colorx, 0)
                Case 2
                    ' k1 must be an end of edge Ksnum(1), where Xside(1) lies, so that the outline
                    ' Xside(1), Xside(2), k2, k1 closes without crossing itself. NodeCheck tests
                    ' this, and the two vertices are swapped if it fails.
                    k3 = Ksnum(1)
                    Call NodeCheck(k3, k1, kf)
                    If kf = 0 Then                '頂部節点がk1でない場合
                        kh = k1
                        k1 = k2
                        k2 = kh
                    End If
                    Xdraw(1) = Xside(1)
                    Xdraw(2) = Xside(2)
                    Xdraw(3) = Xbuf(k2)
                    Xdraw(4) = Xbuf(k1)
                    Ydraw(1) = Yside(1)
                    Ydraw(2) = Yside(2)
                    Ydraw(3) = Ybuf(k2)
                    Ydraw(4) = Ybuf(k1)
                    Call PaintExe(gr, 4, colorx, 0)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Min and max of Zdumy(1..3). A value can update only one of the two, which is enough because
    ''' both start at the first value.
    ''' </summary>
    Private Sub LimitValue(ByRef zmax As Single, ByRef zmin As Single)               '最大・最小データ値の取得         

        Dim i As Integer

        For i = 1 To 3
            If i = 1 Then
                zmin = Zdumy(1)
                zmax = Zdumy(1)
            Else
                If Zdumy(i) < zmin Then
                    zmin = Zdumy(i)
                Else
                    If Zdumy(i) > zmax Then zmax = Zdumy(i)          '要素内の最大最小値に対する基準データ最大・最少値のチェック

                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' kh = 1 when node kb is an end of edge ksb (edge n joins nodes n and n + 1; edge 3 joins 3
    ''' and 1). For example, edge 3 with node 1 gives 1, and edge 1 with node 3 gives 0. Other ksb
    ''' values give 0.
    ''' </summary>
    Private Sub NodeCheck(ByVal ksb As Integer, ByVal kb As Integer, ByRef kh As Integer)

        kh = 0

        Select Case ksb
            Case 1
                If kb = 1 Or kb = 2 Then kh = 1
            Case 2
                If kb = 2 Or kb = 3 Then kh = 1
            Case 3
                If kb = 3 Or kb = 1 Then kh = 1
        End Select

    End Sub

    ''' <summary>
    ''' Returns the end of edge ksb that is not node kc. If kc is not an end of that edge, the
    ''' result is the edge's first node; for example, edge 1 with kc 3 gives 1. A ksb outside 1..3
    ''' leaves kx unchanged.
    ''' </summary>
    Private Sub OtherNode(ByVal ksb As Integer, ByVal kc As Integer, ByRef kx As Integer)

        Select Case ksb
            Case 1
                If kc = 1 Then
                    kx = 2
                Else
                    kx = 1
                End If
            Case 2
                If kc = 2 Then
                    kx = 3
                Else
                    kx = 2
                End If
            Case 3
                If kc = 3 Then
                    kx = 1
                Else
                    kx = 3
                End If

        End Select

    End Sub

    Private Sub ParamDisp()                                                               'パラメータ再表示

        Call TextDispAll()
    End Sub

    Private Sub ParamInp()                                                                    '初期パラメータの入力

        Call TextInputAll()

    End Sub

    ''' <summary>
    ''' Band between two level lines that share one edge. kc/kc2 locate the shared edge in the
    ''' current and previous crossings, and ks/ks2 the other edges. The vertex at the other end of
    ''' the current non-shared edge from its common vertex with the shared edge closes the outline:
    ''' current shared point, current other point, that vertex, previous other point, previous
    ''' shared point. Without filling, only the current line is drawn.
    ''' </summary>
    Private Sub Pentagon(ByRef gr As Graphics, ByVal colorx As Color)                                    '5角形内面着色

        Dim i, j, kc, ks, kc2, ks2 As Integer               'Ksnumb 交点節点ナンバー
        Dim ks3, ks4 As Integer

        Dim kcross As Integer        '交点と反対側の２点の節点
        Dim others As Integer


        '--- 重複している１辺の節点の取出し ---

        For i = 1 To 2
            For j = 1 To 2
                If Ksnum(i) = Ksnumb(j) Then
                    kc = i
                    If kc = 1 Then
                        ks = 2
                    Else
                        ks = 1
                    End If
                    kc2 = j
                    If kc2 = 1 Then
                        ks2 = 2
                    Else
                        ks2 = 1
                    End If
                End If
            Next j
        Next i



        ks3 = Ksnum(kc)                        '始点
        ks4 = Ksnum(ks)                        '終点
        Call CrossNode(ks3, ks4, kcross)          '辺上以外のnode番号
        Call OtherNode(ks4, kcross, others)
        If Kcolorfill > 0 Then
            Xdraw(1) = Xside(kc)
            Xdraw(2) = Xside(ks)
            Xdraw(3) = Xbuf(others)
            Xdraw(4) = Xsideb(ks2)
            Xdraw(5) = Xsideb(kc2)
            Ydraw(1) = Yside(kc)
            Ydraw(2) = Yside(ks)
            Ydraw(3) = Ybuf(others)
            Ydraw(4) = Ysideb(ks2)
            Ydraw(5) = Ysideb(kc2)
            Call PaintExe(gr, 5, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(kc), Yside(kc), Xside(ks), Yside(ks))

        End If


    End Sub


    ''' <summary>
    ''' Both lines cross the same two edges, so the band is the quadrilateral current 1, current 2,
    ''' previous 2, previous 1. Without filling, only the current line is drawn.
    ''' </summary>
    Private Sub QuadRangle(ByRef gr As Graphics, ByVal colorx As Color)                              '4角形内面着色（四辺形）

        If Kcolorfill > 0 Then
            Xdraw(1) = Xside(1)
            Xdraw(2) = Xside(2)
            Xdraw(3) = Xsideb(2)
            Xdraw(4) = Xsideb(1)
            Ydraw(1) = Yside(1)
            Ydraw(2) = Yside(2)
            Ydraw(3) = Ysideb(2)
            Ydraw(4) = Ysideb(1)
            Call PaintExe(gr, 4, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(2), Yside(2))
        End If

    End Sub

    ''' <summary>
    ''' The line across edges ks1 and ks2 cuts off vertex kc. OtherNode gives each edge's other end,
    ''' and the quadrilateral of the two crossings and those two vertices is the side away from kc;
    ''' kc3 comes before kc2 to keep the outline in order.
    ''' </summary>
    Private Sub QuadRangle2(ByRef gr As Graphics, ByVal ks1 As Integer, ByVal ks2 As Integer, ByVal kc As Integer, ByVal colorx As Color)              '4角形内面着色（三辺形）
        Dim kc2 As Integer, kc3 As Integer         'kc:新しい面の中の節点　　kc2,kc3:元の2点節点

        If Kcolorfill > 0 Then
            Call OtherNode(ks1, kc, kc2)
            Call OtherNode(ks2, kc, kc3)

            Xdraw(1) = Xside(1)
            Xdraw(2) = Xside(2)
            Xdraw(3) = Xbuf(kc3)
            Xdraw(4) = Xbuf(kc2)
            Ydraw(1) = Yside(1)
            Ydraw(2) = Yside(2)
            Ydraw(3) = Ybuf(kc3)
            Ydraw(4) = Ybuf(kc2)
            Call PaintExe(gr, 4, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(2), Yside(2))

        End If

    End Sub

    ''' <summary>
    ''' Quadrilateral between the previous line (Xsideb) and the two vertices at the far ends of
    ''' edges ks1 and ks2 from kc, used when the current level only touches a vertex. Without
    ''' filling, only a one-point line at the current touch point is drawn.
    ''' </summary>
    Private Sub QuadRangle3(ByRef gr As Graphics, ByVal ks1 As Integer, ByVal ks2 As Integer, ByVal kc As Integer, ByVal colorx As Color)              '4角形内面着色（他の辺と切断交点を結ぶ線で生じる角形）
        Dim kc2 As Integer, kc3 As Integer         'kc:新しい面の中の節点　　kc2,kc3:元の2点節点

        If Kcolorfill > 0 Then
            Call OtherNode(ks1, kc, kc2)
            Call OtherNode(ks2, kc, kc3)

            Xdraw(1) = Xbuf(kc2)
            Xdraw(2) = Xbuf(kc3)
            Xdraw(3) = Xsideb(2)
            Xdraw(4) = Xsideb(1)
            Ydraw(1) = Ybuf(kc2)
            Ydraw(2) = Ybuf(kc3)
            Ydraw(3) = Ysideb(2)
            Ydraw(4) = Ysideb(1)
            Call PaintExe(gr, 4, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(1), Yside(1))

        End If

    End Sub

    ''' <summary>
    ''' Band between a previous two-point line and a current line through a vertex (three crossings
    ''' after CP3Prep, with entry 3 on the far edge). When Ksnumb(1) is entry 3's edge, previous
    ''' point 1 follows Xside(3) in the outline; otherwise previous point 2 does. Afterwards entry 1
    ''' is dropped when kb2 equals Ksnum(1), otherwise entry 2, leaving two crossings sorted by edge
    ''' number for the next level.
    ''' </summary>
    Private Sub QuadRangle4(ByRef gr As Graphics, ByVal colorx As Color)                             '4角形作画
        Dim i, j As Integer
        Dim kb1 As Integer, kb2 As Integer

        If Ksnumb(1) = Ksnum(3) Then
            kb1 = 1
            kb2 = 2
        Else
            kb1 = 2
            kb2 = 1
        End If

        If Kcolorfill > 0 Then
            Xdraw(1) = Xside(1)
            Xdraw(2) = Xside(3)
            Xdraw(3) = Xsideb(kb1)
            Xdraw(4) = Xsideb(kb2)
            Ydraw(1) = Yside(1)
            Ydraw(2) = Yside(3)
            Ydraw(3) = Ysideb(kb1)
            Ydraw(4) = Ysideb(kb2)

            Call PaintExe(gr, 4, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(3), Yside(3))
        End If

        If kb2 = Ksnum(1) Then          '交点の節点が始点の場合の節点再配列

            i = 1

        Else

            i = 2

        End If

        For j = i To 2
            Ksnum(j) = Ksnum(j + 1)
            Xside(j) = Xside(j + 1)
            Yside(j) = Yside(j + 1)
        Next j

        If Ksnum(1) > Ksnum(2) Then Call SideChange(1, 2)

    End Sub

    ''' <summary>
    ''' Min and max of Tfp over all nodes (20 per element for KindElem 0) of elements k1..k2 whose
    ''' KdrawElem flag is set. If no flag is set, zmax and zmin keep the values the caller passed
    ''' in.
    ''' </summary>
    Private Sub RangeCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByRef zmax As Single, ByRef zmin As Single)       '表示範囲の最大値最小値

        Dim i, j, jr, ic, kl As Integer

        '外側、内側データの処理

        If KindElem = 0 Then
            kl = 20
        End If

        ic = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For j = 1 To kl
                    jr = NNelem(i, j)
                    If ic = 0 Then
                        ic = 1
                        zmax = Tfp(jr)
                        zmin = zmax
                    Else
                        If Tfp(jr) < zmin Then
                            zmin = Tfp(jr)
                        Else
                            If Tfp(jr) > zmax Then zmax = Tfp(jr)
                        End If
                    End If
                Next j
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Redraws the current view into PicImage and copies it to the screen at once through
    ''' CreateGraphics. Used on a non-Shift left release that does not lead to a zoom, so any dashed
    ''' frame disappears.
    ''' </summary>
    Private Sub ReDrawExe()                                          '再描画処理

        Dim wid As Integer, hight As Integer

        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)                                              'エディット表示された座標等のクリア
        Call DrawExecute(gr)                                               'イメージファイルへの描画
        gr.Dispose()

        Dim gr1 As Graphics = PictureBox1.CreateGraphics()
        'PictureBox1 にイメージ描画
        wid = PicImage.Width
        hight = PicImage.Height

        gr1.Clear(Color.White)
        gr1.DrawImage(PicImage, 0, 0, wid, hight)

        gr1.Dispose()

        Application.DoEvents()              '処理中の他操作許可 
    End Sub

    ''' <summary>
    ''' Builds the file name for frame nimg: 0 gives base.jpg, and 1 to 9999 get a four-digit
    ''' suffix, so 42 gives base_0042.jpg. From 10000 on it sets kh = −1, shows a message, hides
    ''' Label4 and leaves fxb unchanged.
    ''' </summary>
    Private Sub SfileName(ByVal fb As String, ByRef fxb As String, ByRef kh As Integer, ByVal nimg As Integer)       '保存画像のファイル名

        Dim kmoji As String       'kh:重複エラー　0:ok  -1:エラー

        kh = 0
        If nimg = 0 Then
            fxb = fb & ".jpg"
            Exit Sub
        End If

        If nimg < 10 Then
            kmoji = "_000" & LTrim(Str(nimg))
        ElseIf nimg < 100 Then
            kmoji = "_00" & LTrim(Str(nimg))
        ElseIf nimg < 1000 Then
            kmoji = "_0" & LTrim(Str(nimg))
        ElseIf nimg < 10000 Then
            kmoji = "_" & LTrim(Str(nimg))
        Else
            kh = -1
            kmoji = "画像枚数オーバーのため、出力終了！"
            MsgBox(kmoji, , "画像数エラー")
            Label4.Visible = False
            Exit Sub
        End If

        fxb = fb & kmoji & ".jpg"

    End Sub

    ''' <summary>
    ''' Swaps crossings k1 and k2 in Ksnum, Xside and Yside together so the three arrays stay
    ''' aligned.
    ''' </summary>
    Private Sub SideChange(ByVal k1 As Integer, ByVal k2 As Integer)                           '２辺の入れ替え

        Dim khs As Integer, xhs As Single, yhs As Single

        khs = Ksnum(k1)
        xhs = Xside(k1)
        yhs = Yside(k1)

        Ksnum(k1) = Ksnum(k2)
        Xside(k1) = Xside(k2)
        Yside(k1) = Yside(k2)

        Ksnum(k2) = khs
        Xside(k2) = xhs
        Yside(k2) = yhs

    End Sub

    ''' <summary>
    ''' Returns the edge joining nodes kc and kk: the lower node number, except that nodes 1 and 3
    ''' are joined by edge 3. Example: nodes 3 and 2 give edge 2.
    ''' </summary>
    Private Sub SideNumber(ByVal kc As Integer, ByVal kk As Integer, ByRef kside As Integer)     '辺の節点番号

        Dim ksm As Integer, kmax As Integer

        If kc < kk Then          '中央値でない節点部分（下位3角形で切り取られる側の節点－＞切り取っていない側の節点）
            ksm = kc
            kmax = kk
        Else
            ksm = kk
            kmax = kc
        End If

        If ksm = 1 And kmax = 3 Then
            kside = 3
        Else
            kside = ksm
        End If
    End Sub

    ''' <summary>
    ''' Shows both view factors in their text boxes.
    ''' </summary>
    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(DistFactor))              '視点の距離倍率表示
        TextBox2.Text = LTrim(Str(HFactor))              '視点の高さレベル
    End Sub

    ''' <summary>
    ''' Reads DistFactor and HFactor from the text boxes with Val, so non-numeric text gives 0.
    ''' After the first draw (InitFlag &gt; 0), a change in either value sets KparamChange = 1, so
    ''' DrawExecute recomputes the projection.
    ''' </summary>
    Private Sub TextInputAll()
        Dim i As Integer, h As Single, hval(2) As Single

        If InitFlag > 0 Then
            hval(1) = DistFactor                '視点の距離倍率表示
            hval(2) = HFactor                   '視点の高さレベル
        End If

        DistFactor = Val(TextBox1.Text)                    '視点の距離倍率表示
        HFactor = Val(TextBox2.Text)                       '視点の高さレベル

        If InitFlag > 0 Then
            For i = 1 To 2
                Select Case i
                    Case 1
                        h = DistFactor
                    Case 2
                        h = HFactor
                End Select
                If h <> hval(i) Then
                    KparamChange = 1
                    Exit For
                End If
            Next i
        End If

    End Sub
    ''' <summary>
    ''' Seconds from date1 to date2 based on time of day, adding 86400 whenever the dates differ,
    ''' whatever the gap in days. Example: 23:59:59.500 to 00:00:00.500 the next day gives 86400.5 −
    ''' 86399.5 = 1 second.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As DateTime,
                   ByVal date2 As DateTime) As Single
        'date1からdate2までの時間を秒単位で返す
        Dim ts As Single       '日付が異なる場合に加える1日分の秒数
        If date1.Date <> date2.Date Then
            ts = 24 * 60 * 60
        End If

        Dim td1 As Single = 60 * 60 * date1.Hour _
                + 60 * date1.Minute _
                + date1.Second
        td1 = td1 + 0.001 * date1.Millisecond
        Dim td2 As Single = ts + 60 * 60 * date2.Hour _
                + 60 * date2.Minute _
                + date2.Second
        td2 = td2 + 0.001 * date2.Millisecond

        Return td2 - td1
    End Function

    ''' <summary>
    ''' Triangle formed by the two current crossings and vertex kc; without filling, only the
    ''' current line is drawn.
    ''' </summary>
    Private Sub TriAngle(ByRef gr As Graphics, ByVal kc As Integer, ByVal colorx As Color)               '３角形内面着色（大きい方）

        If Kcolorfill > 0 Then
            Xdraw(1) = Xside(1)
            Xdraw(2) = Xside(2)
            Xdraw(3) = Xbuf(kc)
            Ydraw(1) = Yside(1)
            Ydraw(2) = Yside(2)
            Ydraw(3) = Ybuf(kc)
            Call PaintExe(gr, 3, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xside(1), Yside(1), Xside(2), Yside(2))
        End If

    End Sub

    ''' <summary>
    ''' Triangle formed by the previous crossings and vertex kc; without filling, only a one-point
    ''' line at that vertex is drawn.
    ''' </summary>
    Private Sub TriAngle2(ByRef gr As Graphics, ByVal kc As Integer, ByVal colorx As Color)              '3角形内面着色（小さい方）

        If Kcolorfill > 0 Then
            Xdraw(1) = Xsideb(1)
            Xdraw(2) = Xsideb(2)
            Xdraw(3) = Xbuf(kc)
            Ydraw(1) = Ysideb(1)
            Ydraw(2) = Ysideb(2)
            Ydraw(3) = Ybuf(kc)
            Call PaintExe(gr, 3, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xbuf(kc), Ybuf(kc), Xbuf(kc), Ybuf(kc))
        End If

    End Sub

    ''' <summary>
    ''' Paints the whole sub-triangle in colorx, or draws its three edges when filling is off.
    ''' </summary>
    Private Sub TriAngleE(ByRef gr As Graphics, ByVal colorx As Color)             '3角形内面着色（レベル線上の場合）     
        If Kcolorfill > 0 Then
            Xdraw(1) = Xbuf(1)
            Xdraw(2) = Xbuf(2)
            Xdraw(3) = Xbuf(3)
            Ydraw(1) = Ybuf(1)
            Ydraw(2) = Ybuf(2)
            Ydraw(3) = Ybuf(3)
            Call PaintExe(gr, 3, colorx, 0)
        Else
            Dim pen1 As New Pen(colorx)
            gr.DrawLine(pen1, Xbuf(1), Ybuf(1), Xbuf(2), Ybuf(2))
            gr.DrawLine(pen1, Xbuf(2), Ybuf(2), Xbuf(3), Ybuf(3))
            gr.DrawLine(pen1, Xbuf(3), Ybuf(3), Xbuf(1), Ybuf(1))
        End If
    End Sub

    ''' <summary>
    ''' Loads the projected coordinates and value of the nodes in Knum(1..3) into Xdumy, Ydumy and
    ''' Zdumy. Knum(3) can be 0, the slot where IsoDraw stores the face centre.
    ''' </summary>
    Private Sub TriAngleSet()                              '３角要素の各節点値計算     

        Dim i, ip As Integer

        For i = 1 To 3
            ip = Knum(i)
            Xdumy(i) = Xscreen(ip)
            Ydumy(i) = Yscreen(ip)
            Zdumy(i) = Tfp(ip)
        Next
    End Sub

    ''' <summary>
    ''' Used when a level only touches one vertex. It finds that vertex ic by matching Xside(1)
    ''' against the pixel vertices, then sets icc = 1 when the first other vertex among nodes 1 and
    ''' 2 is below it, and 0 otherwise. With no other crossing, both other vertices lie on one side
    ''' of the level, so one comparison decides.
    ''' </summary>
    Private Sub ZvalueCheck(ByRef icc As Integer)               '交点以外の節点値の大小判定     

        Dim i, ic As Integer

        ic = 0
        For i = 1 To 3
            If Xbuf(i) = Xside(1) And Ybuf(i) = Yside(1) Then       'Xside(1)と交点座標が一致する点は対象外
                ic = i
                Exit For
            End If
        Next i
        For i = 1 To 2
            If i <> ic Then
                If Zdumy(i) < Zdumy(ic) Then
                    icc = 1
                Else
                    icc = 0
                End If
                Exit For
            End If
        Next i

    End Sub


    ''' <summary>
    ''' Prints through PrintDocument1, whose PrintPage handler lays out the page.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click              'コピー印刷
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click              '元の画面
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows all elements again with a full set-up (InitFlag 0, ZRotate 30) in a new history slot.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click              '全要素描画
        KE1 = 1
        KE2 = Nelem
        Dim i As Integer
        For i = 1 To Nelem                   '全要素表示
            KdrawElem(i) = 1
        Next i
        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ZRotate = 30.0#
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' Redraws the model as it stands (InitFlag 2, no further Z rotation) in a new history slot;
    ''' changes typed into the text boxes are picked up by TextInputAll.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click              '再描画

        InitFlag = 2
        ZRotate = 0.0#
        Nstore = Nstore + 1
        KmouseDrag = 0
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' Restores the default factors 3 and 2 and flags a projection update only if they changed; the
    ''' new view appears on the next draw.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click              '初期パラメータ設定
        Dim hh As Single
        hh = DistFactor                             '視点までの距離
        DistFactor = 3.0#
        If hh <> DistFactor Then KparamChange = 1
        hh = HFactor
        HFactor = 2.0#                              '視点と高さの比
        If hh <> HFactor Then KparamChange = 1
        Call TextDispAll()
    End Sub

    ''' <summary>
    ''' Steps back one view. k records whether the view being left came from a zoom (its KMDragStore
    ''' entry); if so, the model is set up again from scratch (InitFlag 0, ZRotate 30), otherwise it
    ''' is redrawn as is. Kbackward keeps this redraw out of the history, and only elements KE1..KE2
    ''' of the earlier slot are restored.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click              'ひとつ前の作画
        Dim i, k As Integer
        If Nstore > 0 Then          '履歴がある場合（作画直後は履歴に含まれる）
            Kbackward = -1
            k = KMDragStore(Nstore)
            Nstore = Nstore - 1
            KcomSide = KcomStore(Nstore)
            KE1 = KE1Store(Nstore)
            KE2 = KE2Store(Nstore)
            DistFactor = DistFStore(Nstore)
            HFactor = HFactStore(Nstore)
            Call ParamDisp()                         'パラメータ再表示
            For i = KE1 To KE2
                KdrawElem(i) = KdrawStore(Nstore, i)
            Next i

            KmouseDrag = 0
            KindRot = 0
            If k > 0 Then
                InitFlag = 0
                ZRotate = 30.0#
            Else
                InitFlag = 2
                ZRotate = 0.0#
            End If

            KparamChange = 1
            Call InitDrawExe()
            Kbackward = 0
        End If
    End Sub

    ''' <summary>
    ''' Toggles between a window filling the working area and a fixed 888×651 window, and saves the
    ''' choice with OptFileOut. It then resets the plot area and bitmap and redraws without a
    ''' history save (KindRot 1).
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click              '全面表示標準リサイズ
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()
        If Kscreen = 0 Then
            Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea                    '標準表示の動作
            PictureBox1.Size = New Size(Me.ClientSize.Width - 152, Me.ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 888, 651)
            PictureBox1.Size = New Size(720, 450)
        End If


        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        ZRotate = 0.0#
        Call DrawAreaSet()                         '作画範囲の再設定      
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' Slide show over steps KtimeBase..Ntime from one open reader, so each step is read in
    ''' sequence without rescanning. For each frame, a busy loop waits until TimeWait seconds have
    ''' passed since its read began, then DrawExecute2 draws on a new bitmap. Ktime is set to Ntime
    ''' at the end, so the step buttons continue from the last step.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click              'スライド画面開始

        TimeWait = Val(TextBox5.Text)
        Button1.Enabled = False                   '測定時間短縮のために印刷ボタンOFF
        Button1.Visible = False
        Dim i As Integer, d1 As DateTime
        Dim sr As New StreamReader(Fy)
        For i = KtimeBase To Ntime
            If TimeWait > 0.0# Then
                d1 = Now
            End If
            Call CfileInp2SU(i, sr)             '次の時間分のデータ読込み
            If TimeWait > 0.0# Then
                Do
                    Dim d2 As DateTime = Now
                    If TimeLap(d1, d2) > TimeWait Then Exit Do
                Loop
            End If
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            gr.Clear(Color.White)

            Call DrawExecute2(gr)
            gr.Dispose()       'スライドショー用に変更

        Next i
        sr.Close()

        Button1.Enabled = True                   '印刷ボタンON
        Button1.Visible = True
        MsgBox("スライドショーが終了しました！", , "動作終了")
        Ktime = Ntime

    End Sub

    ''' <summary>
    ''' Moves to the previous step, read by rescanning the file from its start; nothing happens at
    ''' KtimeBase.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click              '前のスライドへ
        Dim kread As Integer
        If Ktime > KtimeBase Then
            kread = 1

            Ktime = Ktime - 1
            Call CfileInp2(Ktime, Fy)             '前の時間分のデータ読込み

        End If

        If kread > 0 Then
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            gr.Clear(Color.White)
            Call DrawExecute2(gr)
            gr.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Moves to the next step, read by rescanning the file from its start; nothing happens at
    ''' Ntime.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click              '次のスライドへ
        Dim kread As Integer
        If Ktime < Ntime Then
            kread = 1

            Ktime = Ktime + 1
            Call CfileInp2(Ktime, Fy)             '次の時間分のデータ読込み

        End If

        If kread > 0 Then
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            gr.Clear(Color.White)
            Call DrawExecute2(gr)
            gr.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Proposes the base name of Fm plus .jpg. KfileOK is set only by the FileOk event, so a
    ''' cancelled dialog leaves Fx at the proposal and shows a warning.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click              '画像保存ファイル設定
        Dim fmb As String = ""

        Call FileName(Fm, fmb)                      '拡張子を除くファイル名作成 
        Fx = fmb & ".jpg"                             '画像保存ファイル名の初期設定

        KfileOK = 0

        SaveFileDialog1.Filter = "Jpegファイル(*.jpg)|*.jpg"    '初期フィルタリング
        SaveFileDialog1.FilterIndex = 2

        SaveFileDialog1.FileName = Fx                  '初期画像保存ファイル名
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            Fx = SaveFileDialog1.FileName
        Else
            MsgBox("保存ファイル設定が未実施です！", , "ファイル設定エラー")
        End If

    End Sub

    ''' <summary>
    ''' Renders steps KtimeBase to Ntime into an off-screen bitmap and saves each one as JPEG under
    ''' a name from SfileName. The first file has no suffix, and the rest run from _0001 onward.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click              'ファイル保存開始
        Dim nimg, kt, kh As Integer
        Dim Fz As String = "", Fw As String = ""

        Dim bimage As New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim gr As Graphics = Graphics.FromImage(bimage)

        ' Fx is empty until Button11 has run at least once.
        If Fx = "" Then
            MsgBox("保存ファイルが設定されていませｎ！", , "保存ファイルエラー")
            gr.Dispose()
            bimage.Dispose()
            Exit Sub
        End If

        Call FileName(Fx, Fz)                             '拡張子を除く画像ファイル名 
        Fx = Fz & ".jpg"
        nimg = 0

        TimeWait = Val(TextBox5.Text)
        Button1.Enabled = False                   '測定時間短縮のために印刷ボタンOFF
        Button1.Visible = False
        Label10.Visible = True

        Me.Refresh()

        gr.DrawImage(bimage, 0, 0, bimage.Width, bimage.Height)       'スライドショー用に変更

        Dim sr As New StreamReader(Fy)

        ' kt and nimg advance together, so step kt is saved with suffix number kt − KtimeBase.
        For kt = KtimeBase To Ntime

            Call CfileInp2SU(kt, sr)             '次の時間分のデータ読込み
            gr.Clear(Color.White)
            Call DrawExecute2(gr)       'スライドショー用に変更
            Application.DoEvents()

            Call SfileName(Fz, Fw, kh, nimg)      '連番付き画像ファイル名 
            If kh < 0 Then Exit For                 '画像ファイル数オーバーの場合のループからの脱出

            Fx = Fw
            bimage.Save(Fx, System.Drawing.Imaging.ImageFormat.Jpeg)       'スライドショー用に変更
            nimg = nimg + 1
        Next kt
        sr.Close()

        ' Fx goes back to the base name so that a later run numbers its files from the same base.
        Fx = Fz & ".jpg"

        Label10.Visible = False
        Button1.Enabled = True                       '印刷ボタンON
        Button1.Visible = True
        MsgBox("スライドのファイル保存が終了しました！", , "動作終了")
        gr.Dispose()
        bimage.Dispose()
    End Sub

    ''' <summary>
    ''' Home view: a full set-up with the initial Z rotation. KindRot 1 makes DrawExecute use
    ''' OuterReset and skip the history save.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click              '初期ホーム

        ZRotate = 30.0#
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' Opens the plane-cut form. When it closes, FL3DPos4_Activated redraws, doing a full set-up if
    ''' KE3DCut(1) was set.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click              '面切断

        Dim mycloseE As New E3DPlaneCut()
        AddHandler mycloseE.FormClosed, AddressOf FL3DPos4_Activated   'Mono では閉じた後に Activated が起きない
        mycloseE.Show()


    End Sub

    ''' <summary>
    ''' With Shift held, records the start of a rotation drag in both Xmouse entries. Otherwise it
    ''' also records the zoom anchor Xmd/Ymd and sets KmouseDrag to 1. Presses on the box's first
    ''' row or column are ignored, since coordinates must be strictly inside.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown 'マウスボタン下で座標認識

        If e.Button = Windows.Forms.MouseButtons.Left Then                    'マウス左ボタン
            If KeyShift > 0 Then                          'シフトキー組み合わせの場合　（図の回転）
                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmb
                        Ymouse(1) = Ymb
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                End If
            Else                                                  '座標指示による拡大の場合

                If e.X > 0 And e.Y > 0 Then
                    If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmb
                        Ymouse(1) = Ymb
                        Xmd = Xmb
                        Ymd = Ymb
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb

                        KmouseDrag = 1
                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' With Shift held, only the end point is tracked. Without it, the previous frame is erased by
    ''' drawing it again (when KmouseDrag is 2), the new corners are taken from the anchor and the
    ''' pointer, and the new frame is drawn.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove         'マウスドラッグでの座標認識
        If e.Button = Windows.Forms.MouseButtons.Left Then                    'マウス左ボタン
            If KeyShift > 0 Then                         'シフトキー組み合わせの場合　（図の変換）
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            Xmb = e.X
                            Ymb = e.Y
                            Xmouse(2) = Xmb
                            Ymouse(2) = Ymb
                        End If
                    End If
                End If
            Else                                                  '座標指示による拡大の場合
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 Then
                        If e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                            If KmouseDrag > 1 Then                   '点滅箱の解除
                                Call DrawFocusRect2()
                                KmouseDrag = 1
                            End If
                            Xmb = e.X
                            Ymb = e.Y
                            Xmouse(1) = Xmd
                            Ymouse(1) = Ymd
                            Xmouse(2) = Xmb
                            Ymouse(2) = Ymb
                            Dim hh As Integer
                            ' The corners are kept sorted so that Xmouse(1) and Ymouse(1) are the
                            ' top left; both are set again from the press point at every move.
                            If Xmouse(1) > Xmouse(2) Then
                                hh = Xmouse(1)
                                Xmouse(1) = Xmouse(2)
                                Xmouse(2) = hh
                            End If
                            If Ymouse(1) > Ymouse(2) Then
                                hh = Ymouse(1)
                                Ymouse(1) = Ymouse(2)
                                Ymouse(2) = hh
                            End If

                            XYfocus.X = CInt(Xmouse(1))
                            XYfocus.Y = CInt(Ymouse(1))
                            XYfocus.Width = CInt(Xmouse(2) - Xmouse(1))
                            XYfocus.Height = CInt(Ymouse(2) - Ymouse(1))
                            Call DrawFocusRect2()
                            KmouseDrag = 2
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' With Shift held, a drag of more than 50 pixels in x or y rotates the model. Both points in
    ''' the top or bottom fifth rotate it about Z by 3° per 50 pixels of x drag, so 100 pixels gives
    ''' 6°. Both points in the left or right fifth rotate it about X by the y drag. Anywhere else,
    ''' RotateCalc gets the quadrant of the drag midpoint, and the Z rotation is applied in the
    ''' eye's frame. Without Shift, the release ends a zoom drag.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp                                'マウスボタン解除（座標読込み）
        Dim kf2 As Integer
        Dim mval As Integer, dm0 As Integer, dd As Integer
        Dim i As Integer, jp As Integer, c As Single, ss As Single
        Dim rotexy(4, 4) As Single
        Dim gr1 As Graphics = PictureBox1.CreateGraphics()
        Dim p As Single, q As Single, r As Single, s As Single   '図の回転用判断数値

        If e.Button = Windows.Forms.MouseButtons.Left Then                    'マウス左ボタン
            If KeyShift > 0 Then                          'シフトキー組み合わせの場合　（図の回転）
                KindRot = 1
                InitFlag = 2
                dd = CInt(Xmouse(2) - Xmouse(1))
                dm0 = CInt(Ymouse(2) - Ymouse(1))
                If Math.Abs(dd) > 50 Or Math.Abs(dm0) > 50 Then     'ドラッグ幅がある一定値以下の場合は回転なし

                    p = 0.2 * PictureBox1.Width
                    q = 0.8 * PictureBox1.Width
                    r = 0.2 * PictureBox1.Height
                    s = 0.8 * PictureBox1.Height
                    ' And binds tighter than Or, so each side of the Or requires both points to be
                    ' in the same band.
                    If Ymouse(1) < r And Ymouse(2) < r Or Ymouse(1) > s And Ymouse(2) > s Then
                        c = 3.0# * dd / 50.0#
                        Call TmatrixCalD(0.0#, 0.0#, c, TransMat)                                  'Z軸回りの回転
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)      'モデルの変換

                    ElseIf Xmouse(1) < p And Xmouse(2) < p Or Xmouse(1) > q And Xmouse(2) > q Then
                        Call TmatrixCalD(3.0# * dm0 / 50.0#, 0.0#, 0.0#, TransMat)                 'X軸回りの回転
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)      'モデルの変換

                    Else
                        ' jp is 1 for upper right, 2 for upper left, 3 for lower left and 4 for
                        ' lower right, judged from the midpoint of the two drag points.
                        ss = Xmouse(1) + Xmouse(2)

                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then
                            If ss < PictureBox1.Width Then
                                jp = 2                                                   '2象限
                            Else
                                jp = 1                                                   '1象限
                            End If
                        Else
                            If ss < PictureBox1.Width Then
                                jp = 3
                            Else
                                jp = 4
                            End If
                        End If

                        Call RotateCalc(jp, c)
                        If jp > 0 Then      'サイズの異なる処理
                            ' The model is tilted by 90° − EyeAngle about X, rotated by c about Z
                            ' and tilted back, with the three matrices combined through TmatMulti
                            ' before ModelTrans applies them. EyeAngle is the eye's elevation,
                            ' atan(Eyeh / Rlenmodel), in degrees.
                            EyeAngle = Math.Atan(Eyeh / Rlenmodel) * 180.0# / 3.14159265F
                            Call TmatrixCalE(90.0# - EyeAngle, 0.0#, 0.0#, TransMat)  'X軸周りの０位置への回転
                            Call TmatrixCalD(0.0#, 0.0#, c, rotexy)                                  'Z軸回りの回転
                            Call TmatMulti(TransMat, rotexy)                       'TMAT*TMAT2  
                            Call TmatrixCalE(EyeAngle - 90.0#, 0.0#, 0.0#, TransMat)  'X軸周りの０位置への回転
                            Call TmatMulti(rotexy, TransMat)                       'TMAT*TMAT2  
                            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)      'モデルの変換
                        End If
                    End If
                    ' KparamChange 2 recomputes the projection without resetting the eye height;
                    ' the end point is then copied to the start point.
                    KparamChange = 2
                    Call InitDrawExe()
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                mval = 0
                KindRot = 0
                Call DrawFocusRect(gr1)

                ' The corners are saved before DrawFocusRect and put back into Xmouse before
                ' MouseCalc uses them.
                p = Xmouse(1)
                r = Ymouse(1)
                q = Xmouse(2)
                s = Ymouse(2)

                If e.Button = Windows.Forms.MouseButtons.Left And KmouseDrag > 1 Then  '左ドラッグのとき
                    kf2 = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                    If kf2 = MsgBoxResult.Yes Then
                        Xmouse(1) = p
                        Ymouse(1) = r
                        Xmouse(2) = q
                        Ymouse(2) = s


                        Call MouseCalc()           'ドラッグ座標をモデル座標に近い数値に変換

                        '
                        '--- 図の作画範囲の設定 ---
                        '

                        Dim k1 As Integer, k2 As Integer

                        k1 = KE1
                        k2 = KE2

                        ' The element flags for KE1..KE2 are backed up so they can be restored
                        ' when ElemSearch finds no element in the box (KE1 < 1).
                        Dim Kdrawelemsub(Nelem) As Integer

                        For i = k1 To k2
                            Kdrawelemsub(i) = KdrawElem(i)           '作画要素選択のバックアップ
                        Next i
                        Call ElemSearch(KE1, KE2)          '既存作画要素の検索
                        If KE1 < 1 Then
                            MsgBox("拡大する要素がありません！", , "操作エラー")
                            KE1 = k1                      '作画要素のもとに戻す
                            KE2 = k2
                            For i = k1 To k2
                                KdrawElem(i) = Kdrawelemsub(i)
                            Next i
                        Else
                            mval = 1
                            KmouseDrag = 1            '点滅フォーカス線の停止設定
                            InitFlag = 0
                            KparamChange = 1
                        End If
                    End If
                End If
                ' Without a zoom, the current view is redrawn to remove the frame. With one, a new
                ' history slot, a new bitmap and a full draw follow, with KmouseDrag 1 so
                ' DrawExecute keeps the present centring.
                If mval = 0 Then
                    Call ReDrawExe()
                Else
                    Nstore = Nstore + 1
                    KmouseDrag = 1            '点滅フォーカス線の停止設定
                    InitFlag = 0
                    KparamChange = 1
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    Call InitDrawExe()
                End If
                KmouseDrag = 0
            End If

        End If
        gr1.Dispose()

    End Sub

    ''' <summary>
    ''' Prints the title, the label and both view factors as text, then the picture-box image scaled
    ''' to 735×450 at (20, 100).
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage       '複写印刷
        'プリントドキュメントを印刷するごとに起こるイベント
        Dim gr As Graphics = e.Graphics

        'フォントオブジェクトの作成
        Dim FontA As New Font("ＭＳ ゴシック", 12)
        Dim FontB As New Font("ＭＳ ゴシック", 10)

        Dim brushA As Brush = New SolidBrush(Color.Black)
        gr.DrawString(Title, FontA, brushA, 20.0#, 20.0#)
        gr.DrawString(LabBuf, FontB, brushA, 20.0#, 40.0#)     'ラベル

        Dim sbuf As String

        sbuf = "    視点とモデルの距離倍率＝"                 'パラメータ
        sbuf = sbuf & Str(DistFactor)
        gr.DrawString(sbuf, FontB, brushA, 20.0#, 60.0#)     'ラベル

        sbuf = "    視点の高さ倍率＝"
        sbuf = sbuf & Str(HFactor)
        gr.DrawString(sbuf, FontB, brushA, 20.0#, 80.0#)     'ラベル

        gr.DrawImage(PictureBox1.Image, 20, 100, 735, 450)

    End Sub

    ''' <summary>
    ''' Redraws every time the form becomes active, in a new history slot. A set KE3DCut(1) means
    ''' the plane-cut form changed the model, so the view is set up again from scratch and the flag
    ''' is cleared.
    ''' </summary>
    Private Sub FL3DPos4_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If KE3DCut(1) = 0 Then                        '初期のドローイング（スマートな方法）
            InitFlag = 2                                  '標準10°回転なしの場合
            ZRotate = 0.0#             '図の軸回りの回転角度
        Else
            InitFlag = 0                                  'パラメータの変化による場合
            ZRotate = 30.0#
            KparamChange = 1
            KE3DCut(1) = 0
        End If
        Nstore = Nstore + 1
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' KeyShift follows the Shift key: KeyDown sets it, and any key release clears it.
    ''' </summary>
    Private Sub FL3DPos4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            'Shiftキーが押されていると判定する
            KeyShift = 1
        End If

    End Sub

    Private Sub FL3DPos4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        KeyShift = 0

    End Sub

    ''' <summary>
    ''' Allocates the mouse and level arrays, sizes the window from Kscreen and reads the first time
    ''' step. It sets default view factors if none are set, allocates the history table and draws
    ''' the first view with a full set-up.
    ''' </summary>
    Private Sub FL3DPos4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ReDim Xmouse(2), Ymouse(2)
        ReDim Zstd(NDisp), Kstd(NDisp)
        If Kscreen = 0 Then
            Me.DesktopBounds = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea                    '標準表示の動作
            PictureBox1.Size = New Size(Me.ClientSize.Width - 152, Me.ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 903, 651)
            PictureBox1.Size = New Size(735, 450)
        End If

        Label1.Text = Title
        TimeWait = 1.0#
        TextBox5.Text = Str(TimeWait)
        If Kvalue < 3 Or Kvalue = 5 Then
            KtimeBase = 0
        Else
            KtimeBase = 1
        End If
        Ktime = KtimeBase


        Call CfileInp2(Ktime, Fy)


        If DistFactor = 0.0# Then                   '初期パラメータの設定
            DistFactor = 3.0#                              '視点までの距離
            HFactor = 2.0#                              '視点と高さの比
        End If
        Call ParamDisp()                         'パラメータ再表示

        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        If KcomSide = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0#
        Call DrawAreaSet()                         '作画範囲の再設定      
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()

    End Sub

    ''' <summary>
    ''' Acts only after the first draw. It enforces a 903×651 minimum, fits the picture box to the
    ''' client area, and redraws on a new bitmap with a recomputed projection and no history save
    ''' (KindRot 1).
    ''' </summary>
    Private Sub FL3DPos4_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Dim gr As Graphics

        If InitFlag > 0 Then     '最初の起動完了後のみ
            If Me.Width < 903 Then Me.Width = 903
            If Me.Height < 651 Then Me.Height = 651

            PictureBox1.Size = New Size(Me.ClientSize.Width - 152, Me.ClientSize.Height - 160)
            InitFlag = 2
            KparamChange = 1
            KindRot = 1
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            gr = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()                         '作画範囲の再設定      
            gr.Clear(Color.White)               'エディット表示された座標等のクリア
            Call DrawExecute(gr)

            gr.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' KcomSide 0 hides the face lines that KinnerLine marks, and 1 shows them all; OptFileOut
    ''' saves the choice, which takes effect on the next draw.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click     '表示線の設定
        KcomSide = 0
        Call OptFileOut()

    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        KcomSide = 1
        Call OptFileOut()

    End Sub

    ''' <summary>
    ''' Records a confirmed save dialog for Button11.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

    ''' <summary>
    ''' Opens the MouseShift form without waiting for it to close.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Dim mycloseX As New MouseShift()
        mycloseX.Show()
    End Sub
End Class
