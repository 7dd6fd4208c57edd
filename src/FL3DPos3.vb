Imports System.IO

''' <summary>
''' Contour view of Kvalue (1 pressure, 2 temperature, 3 shear rate, 4 shear stress, 5 speed) at
''' the time mesh Ktime, as FL3DPos2 sets it up (VdispMin..VdispMax in NDisp levels, Kcolorfill,
''' KcontourPoint), with the view tools of FL3DPos4. Each visible face is cut into eight triangles
''' round its centre, and each triangle is filled band by band (or drawn with level lines).
''' </summary>
Public Class FL3DPos3
    ''' <summary>
    ''' Bitmap that every drawing goes to; ScreenSet and ResizeEnd recreate it at the picture box
    ''' size, InitDrawExe puts it into PictureBox1, and PrintPage copies it onto the page.
    ''' </summary>
    Dim PicImage As Bitmap                  'ドローイング用ビットマップ
    ''' <summary>
    ''' Set by DrawExecute to the variable name plus the contour label, and printed as the second
    ''' header line by PrintPage.
    ''' </summary>
    Dim LabBuf As String                    'ラベル

    ''' <summary>
    ''' 0 makes DrawExecute measure the axes again and, unless a zoom is in progress, re-centre the
    ''' model; InitDrawExe sets it to 2 after each drawing. ResizeEnd and ParamInp act only once it
    ''' is above 0, that is after the first drawing.
    ''' </summary>
    Dim InitFlag As Integer                 '0:初期設定、2:設定済
    ''' <summary>
    ''' Set to −1 only while Button6 redraws an earlier view, so that DrawExecute does not store the
    ''' restored view as a new history entry.
    ''' </summary>
    Dim Kbackward As Integer                '戻り処理フラグ
    ''' <summary>
    ''' Set by KeyDown when Shift is held and cleared by any KeyUp; MouseUp uses it to choose
    ''' rotation over zoom.
    ''' </summary>
    Dim KeyShift As Integer                 'Shiftキーの操作フラグ
    ''' <summary>
    ''' When nonzero, DrawExecute calls OuterReset instead of clearing KSelem and running
    ''' InnerCheck2, and stores nothing in the history; DrawExecute resets it to 0 after every
    ''' drawing.
    ''' </summary>
    Dim KindRot As Integer                  '回転後の描画（履歴に残さない）
    Dim KmouseDrag As Integer               '0:なし、1:マウスDown、2:矩形表示中
    ''' <summary>
    ''' Only a value above 0 makes DrawExecute recompute the projection, the scale and the face
    ''' order; 1 also resets the eye height from HFactor, while 2 (rotation) keeps it.
    ''' </summary>
    Dim KparamChange As Integer             '0:なし、1:変更あり、2:回転あり
    ''' <summary>
    ''' Slot that the next recorded drawing goes into; callers raise it before a drawing that should
    ''' be kept, Button6 lowers it, and DrawExecute holds it at 8 by shifting the slots down.
    ''' </summary>
    Dim Nstore As Integer                   '履歴の位置

    '----- 作画の履歴（0～8） -----
    Dim KdrawStore(,) As Integer
    ''' <summary>
    ''' Each slot pairs with row Nstore of KdrawStore: element range, drag state, common-side flag
    ''' and the two view factors needed to rebuild that view.
    ''' </summary>
    Dim KE1Store(8), KE2Store(8), KMDragStore(8), KcomStore(8) As Integer
    Dim DistFStore(8), HFactStore(8) As Single

    '----- この画面の等高線の仕様（FL3DPos2の設定を開いた時に保存） -----
    Dim Zval() As Single                    '節点の変数値
    ''' <summary>
    ''' Stays 0 for steady results (Mstat = 0), and the drawing header then shows no time.
    ''' </summary>
    Dim TimeAnal As Single                  '時間
    Dim Ndiv, Kfill, Kpoint As Integer      '分割数、カラーフィル、場所・数値表示
    Dim Zlow, Zhigh As Single               '表示変数MIN、MAX

    '----- 変数値の読込み（非定常は時間メッシュKtimeの分） -----
    Private Sub CfileInpU(ByVal fxx As String)
        ' Reads the result file forward once, so for unsteady runs the header of time mesh Ktime
        ' has to come before the wanted block. The marker is then searched for from that point,
        ' its next line is skipped as a heading, and exactly Npoint rows follow, one per node in
        ' node order.
        Dim sr As New StreamReader(fxx)
        Dim dat() As String
        Dim marker As String
        Dim i As Integer

        ' Zval is indexed 1..Npoint, so Zval(0) is never filled.
        TimeAnal = 0.0#
        If Mstat > 0 Then
            Do
                dat = sr.ReadLine().Split(","c)
            Loop Until dat(0) = "＜時間メッシュ番号、時間＞" AndAlso CInt(dat(1)) = Ktime
            TimeAnal = CSng(dat(2))
        End If
        ' Pressure, temperature and speed are in the velocity block, the shear values in the
        ' shear block.
        If Kvalue < 3 Or Kvalue = 5 Then
            marker = "＊＊ 速度・圧力等の出力 ＊＊"
        Else
            marker = "＊＊ 剪断速度等の出力 ＊＊"
        End If
        Do
        Loop Until sr.ReadLine() = marker
        sr.ReadLine()
        ' Column use: the velocity block gives pressure in column 4 and temperature in column 5,
        ' the shear block gives shear rate in column 1 and shear stress in column 3.
        For i = 1 To Npoint
            dat = sr.ReadLine().Split(","c)
            Select Case Kvalue
                Case 1
                    Zval(i) = CSng(dat(4))
                Case 2
                    Zval(i) = CSng(dat(5))
                Case 3
                    Zval(i) = CSng(dat(1))
                Case 4
                    Zval(i) = CSng(dat(3))
                Case 5
                    ' Speed is the root of the sum of squares of columns 1 to 3; for example 3, 4
                    ' and 0 give 5.
                    Zval(i) = CSng(Math.Sqrt(CSng(dat(1)) ^ 2 + CSng(dat(2)) ^ 2 + CSng(dat(3)) ^ 2))
            End Select
        Next i
        sr.Close()
    End Sub

    ''' <summary>
    ''' Colour of level code 0..511 in four bands of 128: dark blue to blue, blue to cyan-green,
    ''' green to yellow, yellow to red (the scale of FL3DPos4).
    ''' </summary>
    Private Function LevelColor(ByVal i As Integer) As Color
        Dim kdiv, kb As Integer

        ' Maps level 0..Ndiv onto code 0..511. For example, with Ndiv = 10 and i = 3, kdiv = 153,
        ' the band is 1 and kb = 25, so the colour is (0, 124, 205). Level 0 gives (0, 0, 127) and
        ' level Ndiv gives (255, 1, 0).
        kdiv = CInt(511.0# * i / Ndiv)
        kb = kdiv Mod 128
        Select Case kdiv \ 128
            Case 0
                Return Color.FromArgb(0, CInt(0.75 * kdiv), 127 + kdiv)
            Case 1
                Return Color.FromArgb(0, CInt(93 + 1.25 * kb), 255 - 2 * kb)
            Case 2
                Return Color.FromArgb(2 * kb, 255, 0)
            Case Else
                Return Color.FromArgb(255, 255 - 2 * kb, 0)
        End Select
    End Function

    '----- レベルiの値（最後のレベルは表示変数MAXそのもの） -----
    Private Function LevelValue(ByVal i As Integer) As Single
        ' Returning Zhigh directly keeps the top level equal to the maximum and free of rounding
        ' in the formula. With Zlow 0, Zhigh 100 and Ndiv 10, level 3 is 30.
        If i >= Ndiv Then Return Zhigh
        Return Zlow + (Zhigh - Zlow) * i / Ndiv
    End Function

    ''' <summary>
    ''' These bounds are shared with the drawing routines, so the area must be set again after every
    ''' change of the picture box size.
    ''' </summary>
    Private Sub DrawAreaSet()
        ' 185 pixels on the right are kept for the legend.
        Xlower = 30.0#
        Xupper = PictureBox1.Width - 185
        Ylower = 40.0#
        Yupper = PictureBox1.Height - 40
    End Sub

    Private Sub DrawExecute(ByRef gr As Graphics)
        'ドローイング
        Dim i, k, ke As Integer
        Dim rlen, zmin, zmax As Single
        Dim sbuf As String
        Dim fontA As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)

        ' The text boxes are read before every drawing, so factors typed in take effect on the
        ' next redraw.
        Call ParamInp()
        If InitFlag = 0 Then
            Call AxisCheck(KE1, KE2, rlen)
            ' Rlenmax is set only while it is still 0, which keeps later zooms at the scale of the
            ' first full view.
            If Rlenmax = 0.0# Then Rlenmax = rlen
            ' During a zoom (KmouseDrag = 1) the model keeps its old centre; otherwise it is moved
            ' so that the middle of the axis ranges is at the origin.
            If KmouseDrag = 0 Then
                For k = 1 To 3
                    CenterPos(k) = 0.5 * (AxisMin(k) + AxisMax(k))
                Next k
                For i = 1 To Npoint
                    Xmodel(i) = Xdata(i) - CenterPos(1)
                    Ymodel(i) = Ydata(i) - CenterPos(2)
                    Zmodel(i) = Zdata(i) - CenterPos(3)
                Next i
                Eyeh = Rlenmax * HFactor
                Call TmatrixCalD(0.0#, 0.0#, ZRotate, TransMat)
                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            End If
            sbuf = "X座標 " & Str(AxisMin(1)) & "～" & Str(AxisMax(1))
            sbuf = sbuf & "    Y座標 " & Str(AxisMin(2)) & "～" & Str(AxisMax(2))
            Label11.Text = sbuf & "    Z座標 " & Str(AxisMin(3)) & "～" & Str(AxisMax(3))
        End If

        ' With no change flagged, the previous screen coordinates and face order are reused, so a
        ' plain redraw costs only the painting.
        If KparamChange > 0 Then
            If KparamChange = 1 Then Eyeh = Rlenmax * HFactor
            Rlenmodel = Rlenmax * DistFactor
            Call CoordiChange(Rlenmodel)
            Call PerspecCalc(KE1, KE2, 0.8 * Rlenmax, Xview, Yview, Zview, Xscreen, Yscreen)
            Call AxisCheck2(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            Call DrawScale(gr.DpiX, gr.DpiY, Xupper - Xlower, Yupper - Ylower, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            ' A normal drawing clears KSelem and finds the inner faces anew; after a rotation the
            ' existing KSelem is kept and only reset.
            If KindRot = 0 Then
                ReDim KSelem(Nelem, 6)
                Call InnerCheck2(KE1, KE2)
            Else
                Call OuterReset(KE1, KE2)
            End If
            Call EyeCheck(KE1, KE2)
            Call SurfSort(KE1, KE2)
        End If

        '作画範囲の最大値、最小値
        zmin = Zval(NNelem(KE1, 1))
        zmax = zmin
        For ke = KE1 To KE2
            If KdrawElem(ke) > 0 Then
                For k = 1 To 20
                    zmin = Math.Min(zmin, Zval(NNelem(ke, k)))
                    zmax = Math.Max(zmax, Zval(NNelem(ke, k)))
                Next k
            End If
        Next ke
        Select Case Kvalue
            Case 1
                sbuf = "圧力"
            Case 2
                sbuf = "温度"
            Case 3
                sbuf = "剪断速度"
            Case 4
                sbuf = "剪断応力"
            Case Else
                sbuf = "全速"
        End Select
        LabBuf = sbuf & "等高線図"
        Label1.Text = Title & vbCrLf & LabBuf
        sbuf = "作画範囲の" & sbuf & "＝" & Str(zmin) & "～" & Str(zmax)
        If Mstat > 0 Then sbuf = sbuf & "    時間＝" & Str(TimeAnal)
        gr.DrawString(sbuf, fontA, Brushes.Black, 10.0#, 10.0#)

        ' Order matters: legend first, then the faces, then the maximum and minimum markers on top
        ' of them.
        Call LegendDraw(gr)
        Call IsoDraw(gr)
        If Kpoint > 0 Then Call PointDraw(gr)

        ' Rotations and back-steps are not recorded. With Nstore = 9, slots 1..8 move to 0..7 and
        ' the new view goes into slot 8.
        If KindRot = 0 And Kbackward = 0 Then
            ' Nine slots, 0 to 8: the oldest is dropped when a tenth drawing comes.
            If Nstore > 8 Then
                Nstore = 8
                For i = 1 To 8
                    For k = 1 To Nelem
                        KdrawStore(i - 1, k) = KdrawStore(i, k)
                    Next k
                    KE1Store(i - 1) = KE1Store(i)
                    KE2Store(i - 1) = KE2Store(i)
                    KMDragStore(i - 1) = KMDragStore(i)
                    KcomStore(i - 1) = KcomStore(i)
                    DistFStore(i - 1) = DistFStore(i)
                    HFactStore(i - 1) = HFactStore(i)
                Next i
            End If
            ' Only the columns KE1..KE2 of the slot are written, which is also the range Button6
            ' reads back.
            For k = KE1 To KE2
                KdrawStore(Nstore, k) = KdrawElem(k)
            Next k
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KMDragStore(Nstore) = KmouseDrag
            KcomStore(Nstore) = KcomSide
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
        End If
        ' Clearing the flags lets the next activation redraw reuse the current projection.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()
    End Sub

    '----- 凡例（下から上へレベル色と値） -----
    Private Sub LegendDraw(ByVal gr As Graphics)
        Dim i As Integer
        Dim x1, y1, step1 As Single
        Dim fontA As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)

        ' More than 20 levels give 1-pixel strips, labelled every 64 levels.
        If Ndiv > 20 Then step1 = 1.0# Else step1 = 20.0#
        ' The legend starts 35 pixels into the 185-pixel margin that DrawAreaSet keeps on the
        ' right.
        x1 = Xupper + 35.0#
        For i = 0 To Ndiv
            ' Level 0 is at the bottom; with Ndiv = 10 and 20-pixel steps the legend is 200 pixels
            ' tall, and level 3 is at Ylower + 140.
            y1 = Ylower + step1 * (Ndiv - i)
            ' A strip for level i covers the band from level i−1 to level i, the same band that
            ' TriDraw fills in that colour; level 0 and the line mode get only a line.
            If i > 0 And Kfill > 0 Then
                gr.FillRectangle(New SolidBrush(LevelColor(i)), x1, y1, 40.0F, step1)
            Else
                gr.DrawLine(New Pen(LevelColor(i)), x1, y1, x1 + 40.0F, y1)
            End If
            ' Up to 20 levels each get a value; beyond that only levels 0, 64, 128 and so on are
            ' labelled.
            If Ndiv < 21 Or i Mod 64 = 0 Then
                gr.DrawString(Str(LevelValue(i)), fontA, Brushes.Black, x1 + 45.0#, y1 - 4.0#)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Faces far to near: the centre of the 8-point face has the weights −1/4 (corners) and 1/2
    ''' (mid-sides), its value clamped to the face's range. Without colour fill the face is
    ''' painted white and only the level lines are drawn. The sides follow, common edges hidden
    ''' when KcomSide = 0.
    ''' </summary>
    Private Sub IsoDraw(ByVal gr As Graphics)
        Dim n, j, k, ke, ks As Integer
        Dim w As Single
        Dim px(3), py(3), pz(3), fz(8) As Single

        ' Faces are taken in the order SurfSort leaves in KEorder and KSorder, so nearer faces are
        ' painted over farther ones.
        For n = 1 To NSdraw
            ke = KEorder(n)
            ks = KSorder(n)
            Call FaceXY(ke, ks)
            ' Point 3 becomes the face centre; the weights add up to 1 (four times −1/4 plus four
            ' times 1/2).
            px(3) = 0.0#
            py(3) = 0.0#
            pz(3) = 0.0#
            For j = 1 To 8
                fz(j) = Zval(KsurfPoint(j))
                If j Mod 2 = 1 Then w = -0.25 Else w = 0.5
                px(3) = px(3) + w * Xdraw(j)
                py(3) = py(3) + w * Ydraw(j)
                pz(3) = pz(3) + w * fz(j)
            Next j
            ' fz(0) is unused, hence the Skip(1); the clamp keeps the centre inside the range of
            ' the face's own eight values.
            pz(3) = Math.Min(Math.Max(pz(3), fz.Skip(1).Min()), fz.Skip(1).Max())
            ' In line mode the white face hides what lies behind it; only the level lines are
            ' drawn on it.
            If Kfill = 0 Then Call PaintExe(gr, 8, Color.White, 0)
            ' The eight triangles are (point j, point j+1, centre), with k wrapping from 8 back to
            ' 1.
            For j = 1 To 8
                k = j Mod 8 + 1
                px(1) = Xdraw(j)
                py(1) = Ydraw(j)
                pz(1) = fz(j)
                px(2) = Xdraw(k)
                py(2) = Ydraw(k)
                pz(2) = fz(k)
                Call TriDraw(gr, px, py, pz)
            Next j
            ' Side k of the face runs through points 2k−1, 2k and 2k+1, drawn as two segments; a
            ' common inner side is skipped unless KcomSide is above 0.
            For k = 1 To 4
                If KcomSide > 0 OrElse KinnerLine(KSideLine(ke, ks, k)) = 0 Then
                    For j = 2 * k - 1 To 2 * k
                        gr.DrawLine(Pens.Black, Xdraw(j), Ydraw(j), Xdraw(j Mod 8 + 1), Ydraw(j Mod 8 + 1))
                    Next j
                End If
            Next k
        Next n
    End Sub

    ''' <summary>
    ''' One triangle: with fill, the part between levels i−1 and i gets the colour of level i;
    ''' parts below the first or above the last level stay as they are. Without fill, each level
    ''' crossing the triangle is drawn as a line in its colour.
    ''' </summary>
    Private Sub TriDraw(ByVal gr As Graphics, ByVal px() As Single, ByVal py() As Single, ByVal pz() As Single)
        Dim i, j, m, np As Integer
        Dim zlo, zhi, lev, t As Single
        Dim qx(9), qy(9), qz(9) As Single
        Dim pts(1) As PointF

        ' zlo and zhi let each level be tested without clipping when it misses the triangle.
        zlo = Math.Min(pz(1), Math.Min(pz(2), pz(3)))
        zhi = Math.Max(pz(1), Math.Max(pz(2), pz(3)))
        For i = 0 To Ndiv
            lev = LevelValue(i)
            If Kfill > 0 Then
                ' Band i is [level i−1, level i]; its intersection with the triangle is cut from a
                ' copy, first to z ≥ the lower level (s = 1), then to z ≤ the upper one (s = −1).
                If i > 0 AndAlso zhi >= LevelValue(i - 1) AndAlso zlo <= lev Then
                    np = 3
                    For j = 1 To 3
                        qx(j) = px(j)
                        qy(j) = py(j)
                        qz(j) = pz(j)
                    Next j
                    ' Example: values 0, 10 and 20 with levels 0, 10 and 20. Band 1 keeps the
                    ' first two corners and adds the midpoint of the edge from 20 to 0, giving a
                    ' triangle. Two cuts leave at most five corners, within the nine slots.
                    Call ClipLevel(np, qx, qy, qz, LevelValue(i - 1), 1)
                    Call ClipLevel(np, qx, qy, qz, lev, -1)
                    ' Fewer than three points means the band only touches the triangle, and
                    ' nothing is filled.
                    If np >= 3 Then
                        Dim poly(np - 1) As PointF
                        For j = 1 To np
                            poly(j - 1) = New PointF(qx(j), qy(j))
                        Next j
                        gr.FillPolygon(New SolidBrush(LevelColor(i)), poly)
                    End If
                End If
            ElseIf zlo <= lev And lev <= zhi And zlo < zhi Then
                m = 0
                For j = 1 To 3
                    np = j Mod 3 + 1
                    ' np is reused here as the next corner. A level through a corner can meet two
                    ' edges at that point, so m < 2 keeps at most two points.
                    If pz(j) <> pz(np) And (pz(j) - lev) * (pz(np) - lev) <= 0 And m < 2 Then
                        ' For example, values 0 and 20 with level 5 give t = 0.25, a quarter of
                        ' the way along the edge.
                        t = (lev - pz(j)) / (pz(np) - pz(j))
                        pts(m) = New PointF(px(j) + t * (px(np) - px(j)), py(j) + t * (py(np) - py(j)))
                        m = m + 1
                    End If
                Next j
                If m = 2 Then gr.DrawLine(New Pen(LevelColor(i)), pts(0), pts(1))
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Keeps the part of the polygon (n points) where s·(z − lev) ≥ 0, with the cut points
    ''' interpolated along the edges.
    ''' </summary>
    Private Sub ClipLevel(ByRef n As Integer, ByVal px() As Single, ByVal py() As Single, ByVal pz() As Single, ByVal lev As Single, ByVal s As Integer)
        Dim i, j, m As Integer
        Dim di, dj, t As Single
        Dim rx(9), ry(9), rz(9) As Single

        ' Walks each edge i→j: a start point on the kept side (di ≥ 0) is kept, and a strictly
        ' crossing edge adds its cut point at z = lev.
        m = 0
        For i = 1 To n
            j = i Mod n + 1
            di = s * (pz(i) - lev)
            dj = s * (pz(j) - lev)
            If di >= 0 Then
                m = m + 1
                rx(m) = px(i)
                ry(m) = py(i)
                rz(m) = pz(i)
            End If
            ' Strict signs mean a corner lying exactly on the level is kept once and not added
            ' again as a cut point.
            If (di > 0 And dj < 0) Or (di < 0 And dj > 0) Then
                t = di / (di - dj)
                m = m + 1
                rx(m) = px(i) + t * (px(j) - px(i))
                ry(m) = py(i) + t * (py(j) - py(i))
                rz(m) = lev
            End If
        Next i
        ' The result goes back into the caller's arrays, and n becomes the new count, which is 0
        ' when the whole polygon is cut away.
        For i = 1 To m
            px(i) = rx(i)
            py(i) = ry(i)
            pz(i) = rz(i)
        Next i
        n = m
    End Sub

    '----- 場所・数値表示（見えている面の最大値と最小値の節点） -----
    Private Sub PointDraw(ByVal gr As Graphics)
        Dim n, j, kp, kmax, kmin As Integer
        Dim x, y As Single
        Dim fontA As New Font("ＭＳ ゴシック", 9)

        ' 0 means not found yet; on ties the first node met is kept, and nodes shared by several
        ' faces are simply compared again.
        kmax = 0
        kmin = 0
        For n = 1 To NSdraw
            Call SurfaceSet(KEorder(n), KSorder(n), KsurfPoint)
            For j = 1 To 8
                kp = KsurfPoint(j)
                If kmax = 0 OrElse Zval(kp) > Zval(kmax) Then kmax = kp
                If kmin = 0 OrElse Zval(kp) < Zval(kmin) Then kmin = kp
            Next j
        Next n
        ' kmax stays 0 only when no face is drawn.
        If kmax = 0 Then Exit Sub
        For j = 1 To 2
            If j = 1 Then kp = kmax Else kp = kmin
            x = Xscreen(kp)
            y = Yscreen(kp)
            Call XYCalc(x, y)
            gr.FillEllipse(Brushes.Black, x - 3.0F, y - 3.0F, 6.0F, 6.0F)
            ' The maximum label is placed above its point and the minimum label below, so the two
            ' do not overlap when the points are close.
            If j = 1 Then
                gr.DrawString("最大" & Str(Zval(kp)), fontA, Brushes.Black, x + 4.0#, y - 14.0#)
            Else
                gr.DrawString("最小" & Str(Zval(kp)), fontA, Brushes.Black, x + 4.0#, y + 2.0#)
            End If
        Next j
    End Sub

    '----- 面の8節点の作画座標（Xdraw, Ydraw） -----
    Private Sub FaceXY(ByVal ke As Integer, ByVal ks As Integer)
        Dim j As Integer
        Dim x, y As Single

        ' SurfaceSet fills KsurfPoint, which IsoDraw and PointDraw then read for the same face.
        Call SurfaceSet(ke, ks, KsurfPoint)
        For j = 1 To 8
            x = Xscreen(KsurfPoint(j))
            y = Yscreen(KsurfPoint(j))
            Call XYCalc(x, y)
            Xdraw(j) = x
            Ydraw(j) = y
        Next j
    End Sub

    Private Sub InitDrawExe()
        ' Every drawing starts from a white copy of PicImage; the Graphics object is disposed
        ' before the refresh shows the result.
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        ' After the first drawing the model is not re-centred again until a caller sets InitFlag
        ' back to 0.
        InitFlag = 2
        gr.Dispose()
        PictureBox1.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub ParamDisp()
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        If KcomSide = 0 Then RadioButton1.Checked = True Else RadioButton2.Checked = True
    End Sub

    Private Sub ParamInp()
        Dim d, h As Single

        d = DistFactor
        h = HFactor
        ' Val gives 0 for text that is not a number.
        DistFactor = CSng(Val(TextBox1.Text))
        HFactor = CSng(Val(TextBox2.Text))
        ' A change before the first drawing is not flagged, because Load already sets KparamChange
        ' to 1.
        If InitFlag > 0 And (d <> DistFactor Or h <> HFactor) Then KparamChange = 1
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'コピー印刷
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '全要素描画
        Dim k As Integer
        ' Shows all elements again and rebuilds the view with a 30-degree turn about Z, as a new
        ' history entry.
        KE1 = 1
        KE2 = Nelem
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next k
        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ZRotate = 30.0#
        Call InitDrawExe()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '再描画
        InitFlag = 2
        ZRotate = 0.0#
        Nstore = Nstore + 1
        KmouseDrag = 0
        Call InitDrawExe()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '標準に設定（次の作画から）
        TextBox1.Text = "3"
        TextBox2.Text = "2"
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '前の描画
        Dim k, msd As Integer
        ' Slot 0 has no earlier view.
        If Nstore <= 0 Then Exit Sub
        Kbackward = -1
        ' The drag state of the view being left decides how the earlier view is rebuilt.
        msd = KMDragStore(Nstore)
        Nstore = Nstore - 1
        KE1 = KE1Store(Nstore)
        KE2 = KE2Store(Nstore)
        KcomSide = KcomStore(Nstore)
        DistFactor = DistFStore(Nstore)
        HFactor = HFactStore(Nstore)
        Call ParamDisp()
        For k = KE1 To KE2
            KdrawElem(k) = KdrawStore(Nstore, k)
        Next k
        KmouseDrag = 0
        KindRot = 0
        ' Leaving a zoomed view rebuilds the model; any other view keeps its orientation.
        If msd > 0 Then
            InitFlag = 0
            ZRotate = 30.0#
        Else
            InitFlag = 2
            ZRotate = 0.0#
        End If
        KparamChange = 1
        Call InitDrawExe()
        Kbackward = 0
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        '標準・全画面切換
        If Kscreen = 0 Then Kscreen = 1 Else Kscreen = 0
        Call OptFileOut()
        Call ScreenSet()
        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        ZRotate = 0.0#
        Call InitDrawExe()
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        'ホーム
        ZRotate = 30.0#
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        Call InitDrawExe()
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim fcut As New E3DPlaneCut()
        ' After the cut window closes, the Activated handler runs, checks KE3DCut(1) and rebuilds
        ' the model if a cut was made.
        AddHandler fcut.FormClosed, AddressOf FL3DPos3_Activated   'Mono では閉じた後に Activated が起きない
        fcut.Show()
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Dim fms As New MouseShift()
        fms.Show()
    End Sub

    '----- 画面の大きさ（Kscreen 0:全画面、1:標準） -----
    Private Sub ScreenSet()
        ' Kscreen 0 fills the working area and leaves 152 by 160 pixels for the controls; 1 uses a
        ' fixed 903 × 651 window with a 735 × 450 picture.
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 152, Me.ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 903, 651)
            PictureBox1.Size = New Size(735, 450)
        End If
        Call DrawAreaSet()
        ' A new bitmap is needed because the old one keeps its former size.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Call ViewMouseDown(PictureBox1, e, KeyShift, KmouseDrag)
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Call ViewMouseMove(PictureBox1, e, KeyShift, KmouseDrag)
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim k As Integer
        ' Only the left button finishes a rotation or a zoom.
        If e.Button <> MouseButtons.Left Then Exit Sub
        If KeyShift > 0 Then
            '回転
            Call ViewRotate(PictureBox1, k)
            If k > 0 Then
                KindRot = 1
                InitFlag = 2
                KparamChange = 2
                Call InitDrawExe()
                ' The next rotation is measured from the point where this one ended.
                Xmouse(1) = Xmouse(2)
                Ymouse(1) = Ymouse(2)
            End If
        ElseIf KmouseDrag > 0 Then
            '部分拡大
            KindRot = 0
            ' A drag that showed a rectangle (KmouseDrag 2) asks for the zoom; after a plain click
            ' k stays 0 and the view is only redrawn.
            If KmouseDrag > 1 Then Call ViewZoom(PictureBox1, k) 'ドラッグなしのクリックでは尋ねない
            If k > 0 Then
                Nstore = Nstore + 1
                ' KmouseDrag = 1 stops DrawExecute from re-centring, while InitFlag = 0 makes it
                ' measure the chosen elements again.
                KmouseDrag = 1
                InitFlag = 0
                KparamChange = 1
            End If
            Call InitDrawExe()
            KmouseDrag = 0
        End If
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        '複写印刷
        Dim gr As Graphics = e.Graphics
        Dim fontA As New Font("ＭＳ ゴシック", 12)
        Dim fontB As New Font("ＭＳ ゴシック", 10)
        gr.DrawString(Title, fontA, Brushes.Black, 20, 20)
        gr.DrawString(LabBuf, fontB, Brushes.Black, 20, 40)
        gr.DrawString("    視点とモデルの距離倍率＝" & Str(DistFactor), fontB, Brushes.Black, 20, 60)
        gr.DrawString("    視点の高さ倍率＝" & Str(HFactor), fontB, Brushes.Black, 20, 80)
        ' The image is scaled to a fixed 735 × 450 area below the three header lines.
        gr.DrawImage(PictureBox1.Image, 20, 100, 735, 450)
    End Sub

    ''' <summary>
    ''' Redraws on every activation; after a plane cut (KE3DCut(1) set) the model is rebuilt and
    ''' the flag cleared.
    ''' </summary>
    Private Sub FL3DPos3_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each activation adds a history entry; a plain one redraws without any turn.
        If KE3DCut(1) = 0 Then
            InitFlag = 2
            ZRotate = 0.0#
        Else
            InitFlag = 0
            ZRotate = 30.0#
            KparamChange = 1
            KE3DCut(1) = 0
        End If
        Nstore = Nstore + 1
        Call InitDrawExe()
    End Sub

    Private Sub FL3DPos3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then KeyShift = 1
    End Sub

    Private Sub FL3DPos3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Any key release clears the flag, not only Shift.
        KeyShift = 0
    End Sub

    Private Sub FL3DPos3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Xmouse and Ymouse hold the start (1) and end (2) points of a drag.
        ReDim Xmouse(2), Ymouse(2)
        ReDim Zval(Npoint)
        ' The settings of FL3DPos2 are kept, so that it can open further views with others.
        Ndiv = NDisp
        Zlow = VdispMin
        Zhigh = VdispMax
        Kfill = Kcolorfill
        Kpoint = KcontourPoint
        ' Zval must be filled before the first drawing, because DrawExecute reads it.
        Call CfileInpU(Fy)

        Label1.Text = Title
        ' The defaults 3 and 2 match Button5 and apply only when no factors are set yet.
        If DistFactor = 0.0# Then
            DistFactor = 3.0#
            HFactor = 2.0#
        End If
        Call ParamDisp()
        ' Nine history slots by Nelem element flags.
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0#
        Call ScreenSet()
        Call InitDrawExe()
    End Sub

    Private Sub FL3DPos3_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Resizes before the first drawing are ignored; the window is kept at least 903 × 651.
        If InitFlag > 0 Then
            If Me.Width < 903 Then Me.Width = 903
            If Me.Height < 651 Then Me.Height = 651
            PictureBox1.Size = New Size(Me.ClientSize.Width - 152, Me.ClientSize.Height - 160)
            Call DrawAreaSet()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            InitFlag = 2
            KparamChange = 1
            KindRot = 1
            Call InitDrawExe()
        End If
    End Sub

    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        '共通辺の表示
        KcomSide = 0
        Call OptFileOut()
    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        KcomSide = 1
        Call OptFileOut()
    End Sub
End Class
