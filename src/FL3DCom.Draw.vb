'----- 3次元作画・マウス操作・境界データの重複整理 -----
' 座標系: モデル座標(Xmodel,Ymodel,Zmodel) → 視点座標(Xview=X, Yview=Z(上), Zview=Y+Rlenmodel(奥行))
'         → 投影面座標(Xscreen,Yscreen) → 画素座標(XYCalc, Xlower～Xupper, Ylower～Yupper)
' 視点は視点座標の (0, Eyeh, 0) にあり、モデルの中心 (0, 0, Rlenmodel) を見る。
' KSelem(要素,面): 正 = 作画要素どうしの共通面（InnerCheck2）、0 = 外部面、-2 = 視線から見て裏の外部面（EyeCheck）
Imports System.Math

Partial Module FL3DCom

    '----- DrawScale で決めた投影面座標→画素座標の変換値 -----
    Private DrwMag, DrwDpiX, DrwDpiY, DrwXmin, DrwYmin, DrwXoff, DrwYoff As Single
    '----- 要素辺の数（KSideLine の辺番号の最大値） -----
    Private NedgeAll As Integer
    '----- 裏向きの外部面の印 -----
    Private Const KSbackFace As Integer = -2

    '------------------------------------------------------------------
    ' 作画用配列の準備（メッシュごとに呼ぶ）
    '------------------------------------------------------------------
    Public Sub Elem3DPrep()
        Dim ke, ks, k, kp, nm As Integer
        Dim EdgeOfNode() As Integer

        ' The coordinate arrays are sized Npoint so that node numbers index them directly from 1.
        ' Every element starts as drawn, the element range KE1..KE2 covers the whole mesh, and
        ' KSelem is zeroed, which marks every face as exterior. KEorder/KSorder get room for 6
        ' faces per element, the most SurfSort can list.
        ReDim Xmodel(Npoint), Ymodel(Npoint), Zmodel(Npoint)
        ReDim Xview(Npoint), Yview(Npoint), Zview(Npoint)
        ReDim Xscreen(Npoint), Yscreen(Npoint)
        ReDim KdrawElem(Nelem)
        For ke = 1 To Nelem
            KdrawElem(ke) = 1
        Next ke
        KE1 = 1
        KE2 = Nelem
        ReDim KSelem(Nelem, 6)
        ReDim KEorder(6 * Nelem), KSorder(6 * Nelem)
        NSdraw = 0
        KsurfPoint(0) = 0
        ' 新しいメッシュでは視点距離の基準長さを改めて求める
        Rlenmax = 0.0#
        '
        '   要素辺の数のチェック（辺の番号は中間節点ごとに一つ）
        '
        ReDim EdgeOfNode(Npoint)
        ' Each midside node (even positions 2, 4, 6, 8 of KsurfPoint) stands for one element edge,
        ' so every face meeting at that edge gets the same edge number. EdgeOfNode maps a node to
        ' its edge number, with 0 meaning not yet numbered. For example, two 20-node bricks
        ' sharing a face have 12 + 12 − 4 = 20 edges.
        ReDim KSideLine(Nelem, 6, 4)
        NedgeAll = 0
        For ke = 1 To Nelem
            For ks = 1 To 6
                Call SurfaceSet(ke, ks, KsurfPoint)
                For k = 1 To 4
                    nm = KsurfPoint(2 * k)
                    kp = EdgeOfNode(nm)
                    If kp = 0 Then
                        NedgeAll = NedgeAll + 1
                        kp = NedgeAll
                        EdgeOfNode(nm) = kp
                    End If
                    KSideLine(ke, ks, k) = kp
                Next k
            Next ks
        Next ke
        ' KinnerLine is indexed by the edge numbers from KSideLine, so it must be reallocated
        ' after NedgeAll is known.
        ReDim KinnerLine(NedgeAll)

    End Sub

    '------------------------------------------------------------------
    ' 作画要素 k1～k2 (KdrawElem>0) の節点の印
    '------------------------------------------------------------------
    Private Function DrawnNodeMark(ByVal k1 As Integer, ByVal k2 As Integer) As Boolean()
        ' Returns a flag per node (index 0 unused), true when the node belongs to at least one
        ' drawn element in k1..k2. The range is clamped to 1..Nelem. Each element is read as 20
        ' nodes from NNelem.
        Dim ke, j As Integer
        Dim mark(Npoint) As Boolean
        If k1 < 1 Then k1 = 1
        If k2 > Nelem Then k2 = Nelem
        For ke = k1 To k2
            If KdrawElem(ke) > 0 Then
                For j = 1 To 20
                    mark(NNelem(ke, j)) = True
                Next j
            End If
        Next ke
        Return mark
    End Function

    '------------------------------------------------------------------
    ' 作画要素の座標範囲 AxisMin/AxisMax と最大幅 rlen（データ座標）
    '------------------------------------------------------------------
    Public Sub AxisCheck(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlen As Single)
        Dim pmax(3), pmin(3) As Single
        Dim k As Integer
        ' The ranges come from the data coordinates. If no node is marked, the local pmax/pmin
        ' keep their default zeros, so AxisMin/AxisMax become 0.
        Call AxisRange(k1, k2, Xdata, Ydata, Zdata, pmax, pmin, rlen)
        For k = 1 To 3
            AxisMin(k) = pmin(k)
            AxisMax(k) = pmax(k)
        Next k
    End Sub

    '------------------------------------------------------------------
    ' 作画要素のモデル座標の範囲と最大幅 rlen
    '------------------------------------------------------------------
    Public Sub AxisCheckM(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlen As Single, ByVal pmax() As Single, ByVal pmin() As Single)
        ' Same range search on the model coordinates. If no element is drawn, the caller's
        ' pmax/pmin stay as they were and rlen is 0.
        Call AxisRange(k1, k2, Xmodel, Ymodel, Zmodel, pmax, pmin, rlen)
    End Sub

    ''' <summary>
    ''' Takes min and max per axis over the marked nodes only; the first marked node (kf = 0) seeds
    ''' both bounds. rlen is the largest of the three extents, e.g. x 0..4, y 0..2, z 1..2 gives
    ''' rlen = 4.
    ''' </summary>
    Private Sub AxisRange(ByVal k1 As Integer, ByVal k2 As Integer, ByVal ax() As Single, ByVal ay() As Single, ByVal az() As Single, _
                          ByVal pmax() As Single, ByVal pmin() As Single, ByRef rlen As Single)
        Dim mark() As Boolean = DrawnNodeMark(k1, k2)
        Dim i, k, kf As Integer
        Dim v As Single
        kf = 0
        For i = 1 To Npoint
            If mark(i) Then
                For k = 1 To 3
                    Select Case k
                        Case 1 : v = ax(i)
                        Case 2 : v = ay(i)
                        Case Else : v = az(i)
                    End Select
                    If kf = 0 Then
                        pmax(k) = v : pmin(k) = v
                    Else
                        If v > pmax(k) Then pmax(k) = v
                        If v < pmin(k) Then pmin(k) = v
                    End If
                Next k
                kf = 1
            End If
        Next i
        rlen = 0.0#
        ' With no drawn node, rlen stays 0 and the bounds are not touched.
        If kf = 0 Then Exit Sub
        For k = 1 To 3
            If pmax(k) - pmin(k) > rlen Then rlen = pmax(k) - pmin(k)
        Next k
    End Sub

    '------------------------------------------------------------------
    ' 投影面座標の範囲（作画要素の節点）
    '------------------------------------------------------------------
    Public Sub AxisCheck2(ByVal k1 As Integer, ByVal k2 As Integer, ByRef xmin As Single, ByRef xmax As Single, _
                          ByRef ymin As Single, ByRef ymax As Single)
        ' If no drawn node is marked, xmin..ymax are left unchanged, because the ByRef arguments
        ' are only written once kf is set.
        Dim mark() As Boolean = DrawnNodeMark(k1, k2)
        Dim i, kf As Integer
        kf = 0
        For i = 1 To Npoint
            If mark(i) Then
                If kf = 0 Then
                    xmin = Xscreen(i) : xmax = xmin
                    ymin = Yscreen(i) : ymax = ymin
                    kf = 1
                Else
                    If Xscreen(i) < xmin Then xmin = Xscreen(i)
                    If Xscreen(i) > xmax Then xmax = Xscreen(i)
                    If Yscreen(i) < ymin Then ymin = Yscreen(i)
                    If Yscreen(i) > ymax Then ymax = Yscreen(i)
                End If
            End If
        Next i
    End Sub

    '------------------------------------------------------------------
    ' モデル座標 → 視点座標
    '------------------------------------------------------------------
    Public Sub CoordiChange(ByVal rlenmodel As Single)
        Dim i As Integer
        For i = 1 To Npoint
            ' Model Z becomes the view's up axis (Yview), and model Y becomes depth, shifted by
            ' rlenmodel. This places the model centre at (0, 0, rlenmodel), the point the eye
            ' looks at.
            Xview(i) = Xmodel(i)
            Yview(i) = Zmodel(i)
            Zview(i) = Ymodel(i) + rlenmodel
        Next i
    End Sub

    '------------------------------------------------------------------
    ' 回転行列（角度は度）D: X軸→Y軸→Z軸の順に回す  M = Rz・Ry・Rx
    '------------------------------------------------------------------
    Public Sub TmatrixCalD(ByVal ax As Single, ByVal ay As Single, ByVal az As Single, ByVal tm(,) As Single)
        ' TmatMulti stores A·B back into its second argument. Applying ry and then rz to rx leaves
        ' Rz·Ry·Rx in rx, so a point is turned about X first.
        Dim rx(4, 4), ry(4, 4), rz(4, 4) As Single
        Call AxisRot(1, ax, rx)
        Call AxisRot(2, ay, ry)
        Call AxisRot(3, az, rz)
        Call TmatMulti(ry, rx)
        Call TmatMulti(rz, rx)
        Call TmatCopy(rx, tm)
    End Sub

    '------------------------------------------------------------------
    ' 回転行列（角度は度）E: Z軸→Y軸→X軸の順に回す  M = Rx・Ry・Rz
    '------------------------------------------------------------------
    Public Sub TmatrixCalE(ByVal ax As Single, ByVal ay As Single, ByVal az As Single, ByVal tm(,) As Single)
        ' Here the product accumulates in rz, giving Rx·Ry·Rz, so a point is turned about Z first.
        Dim rx(4, 4), ry(4, 4), rz(4, 4) As Single
        Call AxisRot(1, ax, rx)
        Call AxisRot(2, ay, ry)
        Call AxisRot(3, az, rz)
        Call TmatMulti(ry, rz)
        Call TmatMulti(rx, rz)
        Call TmatCopy(rz, tm)
    End Sub

    ' 軸 kax (1:X, 2:Y, 3:Z) 回りの右手系の回転（度）
    Private Sub AxisRot(ByVal kax As Integer, ByVal deg As Single, ByVal r(,) As Single)
        ' Builds a 4×4 identity, then fills the 2×2 block of the chosen axis with the right-handed
        ' rotation. For example, 90° about Z (kax = 3) maps (1, 0, 0) to (0, 1, 0). Any other kax
        ' leaves the identity.
        Dim i, j As Integer
        Dim c, s As Single
        c = CSng(Cos(deg * PI / 180.0#))
        s = CSng(Sin(deg * PI / 180.0#))
        For i = 1 To 4
            For j = 1 To 4
                r(i, j) = 0.0#
            Next j
            r(i, i) = 1.0#
        Next i
        Select Case kax
            Case 1
                r(2, 2) = c : r(2, 3) = -s : r(3, 2) = s : r(3, 3) = c
            Case 2
                r(1, 1) = c : r(1, 3) = s : r(3, 1) = -s : r(3, 3) = c
            Case 3
                r(1, 1) = c : r(1, 2) = -s : r(2, 1) = s : r(2, 2) = c
        End Select
    End Sub

    Private Sub TmatCopy(ByVal a(,) As Single, ByVal b(,) As Single)
        Dim i, j As Integer
        For i = 1 To 4
            For j = 1 To 4
                b(i, j) = a(i, j)
            Next j
        Next i
    End Sub

    '------------------------------------------------------------------
    ' 行列の積 B = A・B（4×4）
    '------------------------------------------------------------------
    Public Sub TmatMulti(ByVal a(,) As Single, ByVal b(,) As Single)
        ' The product is built in the temporary w and copied into b only at the end, so b can be
        ' read during the whole sum even though it receives the result.
        Dim i, j, k As Integer
        Dim w(4, 4) As Single
        Dim sum As Single
        For i = 1 To 4
            For j = 1 To 4
                sum = 0.0#
                For k = 1 To 4
                    sum = sum + a(i, k) * b(k, j)
                Next k
                w(i, j) = sum
            Next j
        Next i
        Call TmatCopy(w, b)
    End Sub

    '------------------------------------------------------------------
    ' 点 1～n に TransMat を掛ける（3×3 回転 + 第4列の移動）
    '------------------------------------------------------------------
    Public Sub ModelTrans(ByVal n As Integer, ByVal x() As Single, ByVal y() As Single, ByVal z() As Single)
        Dim i As Integer
        Dim x0, y0, z0 As Single
        For i = 1 To n
            ' The old coordinates are saved first, because x(i) and y(i) are overwritten before
            ' the later rows use them. Row 4 of TransMat is never read, so only an affine map is
            ' applied.
            x0 = x(i) : y0 = y(i) : z0 = z(i)
            x(i) = TransMat(1, 1) * x0 + TransMat(1, 2) * y0 + TransMat(1, 3) * z0 + TransMat(1, 4)
            y(i) = TransMat(2, 1) * x0 + TransMat(2, 2) * y0 + TransMat(2, 3) * z0 + TransMat(2, 4)
            z(i) = TransMat(3, 1) * x0 + TransMat(3, 2) * y0 + TransMat(3, 3) * z0 + TransMat(3, 4)
        Next i
    End Sub

    '------------------------------------------------------------------
    ' カメラ座標変換と透視変換（作画要素の節点）
    '   d: 視点から投影面までの距離
    '------------------------------------------------------------------
    Public Sub PerspecCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByVal d As Single, ByVal xv() As Single, ByVal yv() As Single, _
                           ByVal zv() As Single, ByVal xs() As Single, ByVal ys() As Single)
        ' The eye is at (0, Eyeh, 0) in view coordinates. depth and up are the point's components,
        ' relative to the eye, along the unit view and up directions; x is used unchanged as the
        ' right axis. Example: with Eyeh = 0 and Rlenmodel = 10, fy = 0 and fz = 1; the point (1,
        ' 0, 10) with d = 5 projects to xs = 0.5, ys = 0.
        Dim mark() As Boolean = DrawnNodeMark(k1, k2)
        Dim i As Integer
        Dim rl, fy, fz, dy, depth, up As Double
        ' 視線方向 (0, -Eyeh, Rlenmodel)/rl、上方向 (0, Rlenmodel, Eyeh)/rl、右方向 (1, 0, 0)
        rl = Sqrt(Eyeh * Eyeh + Rlenmodel * Rlenmodel)
        ' A zero eye height together with a zero model length would divide by zero; rl = 1 avoids
        ' that.
        If rl <= 0.0# Then rl = 1.0#
        fy = -Eyeh / rl
        fz = Rlenmodel / rl
        For i = 1 To Npoint
            If mark(i) Then
                dy = yv(i) - Eyeh
                depth = dy * fy + zv(i) * fz
                up = dy * fz - zv(i) * fy
                ' 視点の後ろの点は視点の直前に置く
                If depth < 0.01# * d Then depth = 0.01# * d
                xs(i) = CSng(d * xv(i) / depth)
                ys(i) = CSng(d * up / depth)
            End If
        Next i
    End Sub

    '------------------------------------------------------------------
    ' 投影面座標の範囲 xmin～xmax, ymin～ymax を画素の枠 boxw×boxh に収める倍率
    '------------------------------------------------------------------
    Public Sub DrawScale(ByVal dpix As Single, ByVal dpiy As Single, ByVal boxw As Single, ByVal boxh As Single, _
                         ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single)
        ' DrwMag is the scale from projection units to pixels, divided by dpi, and the smaller of
        ' the two axis scales keeps the whole figure inside the box. Example: dx = 2, dy = 1, a
        ' 400×400 box at 96 dpi gives mx = 2.083 and my = 4.167, so DrwMag = 2.083; the width
        ' fills all 400 pixels and DrwYoff = 100.
        Dim dx, dy, mx, my As Single
        If dpix <= 0.0# Then dpix = 96.0#
        If dpiy <= 0.0# Then dpiy = 96.0#
        dx = xmax - xmin
        dy = ymax - ymin
        mx = 0.0# : my = 0.0#
        If dx > 0.0# Then mx = boxw / (dx * dpix)
        If dy > 0.0# Then my = boxh / (dy * dpiy)
        ' A zero extent on one axis (for instance a figure reduced to a vertical line) leaves that
        ' axis scale at 0, so only the other one is used. With both extents zero the scale falls
        ' back to 1.
        If mx > 0.0# And my > 0.0# Then
            DrwMag = Min(mx, my)
        ElseIf mx > 0.0# Then
            DrwMag = mx
        ElseIf my > 0.0# Then
            DrwMag = my
        Else
            DrwMag = 1.0#
        End If
        DrwDpiX = dpix
        DrwDpiY = dpiy
        DrwXmin = xmin
        DrwYmin = ymin
        ' 図を枠の中央に置く
        DrwXoff = 0.5 * (boxw - dx * DrwMag * dpix)
        DrwYoff = 0.5 * (boxh - dy * DrwMag * dpiy)
    End Sub

    '------------------------------------------------------------------
    ' 投影面座標 → 画素座標（Y は下向き）
    '------------------------------------------------------------------
    Public Sub XYCalc(ByRef x As Single, ByRef y As Single)
        ' Pixel Y grows downward, so the projection Y is measured down from Yupper. MouseCalc
        ' applies the exact inverse of these two lines.
        x = Xlower + DrwXoff + (x - DrwXmin) * DrwMag * DrwDpiX
        y = Yupper - DrwYoff - (y - DrwYmin) * DrwMag * DrwDpiY
    End Sub

    '------------------------------------------------------------------
    ' ドラッグ矩形 Xmouse/Ymouse(1..2)（画素）→ 投影面座標、(1) が小さい方
    '------------------------------------------------------------------
    Public Sub MouseCalc()
        Dim k As Integer
        Dim w As Single
        ' DrwMag is 0 until DrawScale has run; in that case the mouse values are left as pixels
        ' and not divided.
        If DrwMag <= 0.0# Then Exit Sub
        For k = 1 To 2
            Xmouse(k) = (Xmouse(k) - Xlower - DrwXoff) / (DrwMag * DrwDpiX) + DrwXmin
            Ymouse(k) = (Yupper - DrwYoff - Ymouse(k)) / (DrwMag * DrwDpiY) + DrwYmin
        Next k
        ' Because of the Y flip and the drag direction, either corner can come out smaller.
        ' ElemSearch and ElemSearch3 rely on index 1 holding the lower bound on both axes.
        If Xmouse(1) > Xmouse(2) Then
            w = Xmouse(1) : Xmouse(1) = Xmouse(2) : Xmouse(2) = w
        End If
        If Ymouse(1) > Ymouse(2) Then
            w = Ymouse(1) : Ymouse(1) = Ymouse(2) : Ymouse(2) = w
        End If
    End Sub

    '------------------------------------------------------------------
    ' 多角形 (Xdraw, Ydraw)(1..n) の塗りつぶし  kind 0: 塗るだけ、1: 黒の輪郭も描く
    '------------------------------------------------------------------
    Public Sub PaintExe(ByVal gr As Graphics, ByVal n As Integer, ByVal col As Color, ByVal kind As Integer)
        Dim i As Integer
        ' Xdraw/Ydraw are 1-based while PointF arrays are 0-based, hence the shift by one. The
        ' brush is disposed at once; the black pen is shared and is not disposed.
        Dim pts(n - 1) As PointF
        For i = 1 To n
            pts(i - 1) = New PointF(Xdraw(i), Ydraw(i))
        Next i
        Dim br As New SolidBrush(col)
        gr.FillPolygon(br, pts)
        br.Dispose()
        If kind = 1 Then gr.DrawPolygon(Pens.Black, pts)
    End Sub

    '------------------------------------------------------------------
    ' 面 (ke, ks) の視点座標での中心と外向き法線
    '------------------------------------------------------------------
    Private Sub FaceGeom(ByVal ke As Integer, ByVal ks As Integer, ByVal fc() As Double, ByVal fn() As Double)
        Dim ec(3), a(3), b(3), s As Double
        Dim j, k As Integer
        ' SurfaceSet overwrites the shared KsurfPoint, so any caller must refill it after calling
        ' this routine. The face centre averages the 8 face nodes, and the element centre averages
        ' all 20 nodes.
        Call SurfaceSet(ke, ks, KsurfPoint)
        For k = 1 To 3
            fc(k) = 0.0# : ec(k) = 0.0#
        Next k
        For j = 1 To 8
            k = KsurfPoint(j)
            fc(1) = fc(1) + Xview(k) / 8.0#
            fc(2) = fc(2) + Yview(k) / 8.0#
            fc(3) = fc(3) + Zview(k) / 8.0#
        Next j
        For j = 1 To 20
            k = NNelem(ke, j)
            ec(1) = ec(1) + Xview(k) / 20.0#
            ec(2) = ec(2) + Yview(k) / 20.0#
            ec(3) = ec(3) + Zview(k) / 20.0#
        Next j
        ' 対角線 1-5 と 3-7 の外積
        a(1) = Xview(KsurfPoint(5)) - Xview(KsurfPoint(1))
        a(2) = Yview(KsurfPoint(5)) - Yview(KsurfPoint(1))
        a(3) = Zview(KsurfPoint(5)) - Zview(KsurfPoint(1))
        b(1) = Xview(KsurfPoint(7)) - Xview(KsurfPoint(3))
        b(2) = Yview(KsurfPoint(7)) - Yview(KsurfPoint(3))
        b(3) = Zview(KsurfPoint(7)) - Zview(KsurfPoint(3))
        ' The normal is not normalised: for a flat quadrilateral its length is twice the face
        ' area. Only its direction and sign are used here; SurfSort normalises it itself.
        fn(1) = a(2) * b(3) - a(3) * b(2)
        fn(2) = a(3) * b(1) - a(1) * b(3)
        fn(3) = a(1) * b(2) - a(2) * b(1)
        ' 要素の中心から面の中心へ向く側を外向きとする
        s = 0.0#
        ' If the normal points from the face centre back toward the element centre, it is flipped.
        ' This gives an outward normal whatever node order SurfaceSet uses for the face.
        For k = 1 To 3
            s = s + fn(k) * (fc(k) - ec(k))
        Next k
        If s < 0.0# Then
            For k = 1 To 3
                fn(k) = -fn(k)
            Next k
        End If
    End Sub

    '------------------------------------------------------------------
    ' 視線に対する外部面の表裏判定（裏面は KSelem = -2）
    '------------------------------------------------------------------
    Public Sub EyeCheck(ByVal k1 As Integer, ByVal k2 As Integer)
        Dim ke, ks As Integer
        Dim fc(3), fn(3), s As Double
        For ke = k1 To k2
            If KdrawElem(ke) > 0 Then
                For ks = 1 To 6
                    ' Only faces with KSelem = 0 are tested. Shared faces (positive) and faces
                    ' already marked as back faces are skipped.
                    If KSelem(ke, ks) = 0 Then
                        Call FaceGeom(ke, ks, fc, fn)
                        ' s is the dot product of the outward normal with the vector from the face
                        ' centre to the eye (0, Eyeh, 0). A zero result means the face is seen
                        ' edge-on, and it is treated as a back face too.
                        s = -fn(1) * fc(1) + fn(2) * (Eyeh - fc(2)) - fn(3) * fc(3)
                        If s <= 0.0# Then KSelem(ke, ks) = KSbackFace
                    End If
                Next ks
            End If
        Next ke
    End Sub

    '------------------------------------------------------------------
    ' 表裏判定の取り消し（内部面の印は残す）
    '------------------------------------------------------------------
    Public Sub OuterReset(ByVal k1 As Integer, ByVal k2 As Integer)
        Dim ke, ks As Integer
        For ke = k1 To k2
            For ks = 1 To 6
                ' Every element in k1..k2 is cleared, whether drawn or not, so the next EyeCheck
                ' starts again from all exterior faces.
                If KSelem(ke, ks) = KSbackFace Then KSelem(ke, ks) = 0
            Next ks
        Next ke
    End Sub

    '------------------------------------------------------------------
    ' 表示する外部面を遠い順に並べる（NSdraw, KEorder, KSorder）、共通辺 KinnerLine
    '------------------------------------------------------------------
    Public Sub SurfSort(ByVal k1 As Integer, ByVal k2 As Integer)
        Dim ke, ks, n, k, kl As Integer
        Dim fc(3), fn(3), r As Double
        ' Scratch arrays use 0-based face indices; KEorder/KSorder are 1-based. Only faces still
        ' at KSelem = 0 are collected, so EyeCheck must run first for back faces to be left out.
        Dim dist(6 * Nelem) As Double
        Dim ke1(6 * Nelem), ks1(6 * Nelem) As Integer
        Dim nrm(6 * Nelem, 3) As Double
        n = 0
        For ke = k1 To k2
            If KdrawElem(ke) > 0 Then
                For ks = 1 To 6
                    If KSelem(ke, ks) = 0 Then
                        Call FaceGeom(ke, ks, fc, fn)
                        ke1(n) = ke : ks1(n) = ks
                        ' 遠い面ほど先に描く
                        dist(n) = -Sqrt(fc(1) ^ 2 + (fc(2) - Eyeh) ^ 2 + fc(3) ^ 2)
                        r = Sqrt(fn(1) ^ 2 + fn(2) ^ 2 + fn(3) ^ 2)
                        If r <= 0.0# Then r = 1.0#
                        For k = 1 To 3
                            nrm(n, k) = fn(k) / r
                        Next k
                        n = n + 1
                    End If
                Next ks
            End If
        Next ke
        NSdraw = n
        Dim idx(n - 1) As Integer
        Dim key(n - 1) As Double
        For k = 0 To n - 1
            idx(k) = k : key(k) = dist(k)
        Next k
        ' Array.Sort(keys, items) reorders idx along with the keys, so idx(k) gives the original
        ' slot of the k-th face. With no faces, n = 0 and the arrays are empty.
        Array.Sort(key, idx)
        ReDim KEorder(n), KSorder(n)
        For k = 1 To n
            KEorder(k) = ke1(idx(k - 1))
            KSorder(k) = ks1(idx(k - 1))
        Next k
        '
        '   共通辺: 同じ平面上の二つの表示面に共有される要素辺
        '
        ReDim KinnerLine(NedgeAll)
        ' first(ed) holds the 1-based index of the first listed face that has edge ed, with 0
        ' meaning none yet. A later face on the same edge is compared only with that first face.
        Dim first(NedgeAll) As Integer
        For k = 0 To n - 1
            For kl = 1 To 4
                Dim ed As Integer = KSideLine(ke1(k), ks1(k), kl)
                If first(ed) = 0 Then
                    first(ed) = k + 1
                Else
                    Dim f As Integer = first(ed) - 1
                    r = nrm(f, 1) * nrm(k, 1) + nrm(f, 2) * nrm(k, 2) + nrm(f, 3) * nrm(k, 3)
                    ' The unit normals agree within about 2.6° (the cosine is above 0.999), so the
                    ' two faces lie in practically the same plane and the edge between them counts
                    ' as a common edge.
                    If r > 0.999# Then KinnerLine(ed) = 1
                End If
            Next kl
        Next k
    End Sub

    '------------------------------------------------------------------
    ' 要素の表示
    '   kind 0: 面を描き、要素番号と面番号を示す  1: 面を描く
    '   隠面処理なし (KrearTreat=0) のときは作画要素 k1～k2 の全面の輪郭
    '------------------------------------------------------------------
    Public Sub SurfaceDraw(ByVal gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, ByVal kind As Integer)
        Dim n, j, ke, ks, nm As Integer
        Dim x0, y0, xc, yc As Single
        Dim col As Color
        ' With hidden-surface treatment, faces are filled in SurfSort's far-to-near order. Without
        ' it, every face of each drawn element is outlined, so shared faces are drawn twice.
        If KrearTreat > 0 Then
            ' A font size below 1 falls back to 8. The element number is drawn KnumSb pixels above
            ' the face-number position, at the face's pixel centroid.
            Dim fnt As New Font("ＭＳ ゴシック", CSng(IIf(KnumSize < 1, 8, KnumSize)))
            For n = 1 To NSdraw
                ke = KEorder(n)
                ks = KSorder(n)
                ' The 8 face nodes are taken in SurfaceSet's order as the polygon's vertices;
                ' XYCalc turns each projection point into pixels in place.
                Call SurfaceSet(ke, ks, KsurfPoint)
                xc = 0.0# : yc = 0.0#
                For j = 1 To 8
                    nm = KsurfPoint(j)
                    x0 = Xscreen(nm)
                    y0 = Yscreen(nm)
                    Call XYCalc(x0, y0)
                    Xdraw(j) = x0
                    Ydraw(j) = y0
                    xc = xc + x0 / 8.0#
                    yc = yc + y0 / 8.0#
                Next j
                ' マウスで選ばれた面は色を変える
                If ke = KmouseElem And ks = KmouseSurf Then
                    col = Color.Yellow
                Else
                    col = Color.White
                End If
                Call PaintExe(gr, 8, col, 1)
                If kind = 0 Then
                    gr.DrawString(LTrim(Str(ke)), fnt, Brushes.Blue, xc, yc - KnumSb)
                    gr.DrawString(LTrim(Str(ks)), fnt, Brushes.Red, xc, yc)
                End If
            Next n
            fnt.Dispose()
        Else
            For ke = k1 To k2
                If KdrawElem(ke) > 0 Then
                    For ks = 1 To 6
                        Call SurfaceSet(ke, ks, KsurfPoint)
                        For j = 1 To 8
                            nm = KsurfPoint(j)
                            x0 = Xscreen(nm)
                            y0 = Yscreen(nm)
                            Call XYCalc(x0, y0)
                            Xdraw(j) = x0
                            Ydraw(j) = y0
                        Next j
                        ' nm wraps from 8 back to 1 to close the outline.
                        For j = 1 To 8
                            nm = j + 1
                            If nm > 8 Then nm = 1
                            gr.DrawLine(Pens.Black, Xdraw(j), Ydraw(j), Xdraw(nm), Ydraw(nm))
                        Next j
                    Next ks
                End If
            Next ke
        End If
    End Sub

    '------------------------------------------------------------------
    ' マウスドラッグ矩形の表示（再表示固定、ピクチャー座標）
    '------------------------------------------------------------------
    Public Sub DrawFocusRect(ByVal gr As Graphics)
        Dim x1, x2, y1, y2 As Single
        ' Xmouse/Ymouse are still in pixels here. Min/Max let the rectangle be drawn for a drag in
        ' any direction.
        x1 = Min(Xmouse(1), Xmouse(2)) : x2 = Max(Xmouse(1), Xmouse(2))
        y1 = Min(Ymouse(1), Ymouse(2)) : y2 = Max(Ymouse(1), Ymouse(2))
        gr.DrawRectangle(Pens.DarkGray, CInt(x1), CInt(y1), CInt(x2 - x1), CInt(y2 - y1))
    End Sub

    '------------------------------------------------------------------
    ' 視線回りの回転角（度）
    '   quad: ドラッグ中点の象限（1:右上、2:左上、3:左下、4:右下）、回転しない時 0 を返す
    '   象限の対角方向に対する左回りの接線方向のドラッグ量 50 画素で 3°（画面上で左回りが正）
    '------------------------------------------------------------------
    Public Sub RotateCalc(ByRef quad As Integer, ByRef angle As Single)
        Dim tx, ty, dx, dy As Single
        Select Case quad
            ' (tx, ty) is the screen counter-clockwise tangent in pixel axes (Y down), at right
            ' angles to the quadrant's diagonal. For example, quadrant 1 (upper right) gives
            ' left-and-up, (−1, −1).
            Case 1 : tx = -1.0# : ty = -1.0#
            Case 2 : tx = -1.0# : ty = 1.0#
            Case 3 : tx = 1.0# : ty = 1.0#
            Case 4 : tx = 1.0# : ty = -1.0#
            Case Else
                quad = 0 : angle = 0.0# : Exit Sub
        End Select
        dx = Xmouse(2) - Xmouse(1)
        dy = Ymouse(2) - Ymouse(1)
        ' The drag is projected onto the unit tangent and scaled by 3° per 50 pixels. Example: in
        ' quadrant 1, a drag of (−40, −40) gives 80/√2 = 56.6 pixels, so angle = 3.39°.
        angle = CSng(3.0# * (dx * tx + dy * ty) / Sqrt(2.0#) / 50.0#)
        ' quad = 0 tells the caller there is nothing to rotate.
        If angle = 0.0# Then quad = 0
    End Sub

    '------------------------------------------------------------------
    ' 矩形 Xmouse/Ymouse（投影面座標）に中心が入る要素を作画要素とする
    '   見つからない時 ke1 = 0
    '------------------------------------------------------------------
    Public Sub ElemSearch(ByRef ke1 As Integer, ByRef ke2 As Integer)
        ' Xmouse/Ymouse must already be converted to projection coordinates and sorted by
        ' MouseCalc. The centre of each drawn element is the average of its 20 projected nodes.
        Dim ke, j, kf, kl As Integer
        Dim xc, yc As Single
        kf = 0 : kl = 0
        For ke = ke1 To ke2
            If KdrawElem(ke) > 0 Then
                xc = 0.0# : yc = 0.0#
                For j = 1 To 20
                    xc = xc + Xscreen(NNelem(ke, j)) / 20.0#
                    yc = yc + Yscreen(NNelem(ke, j)) / 20.0#
                Next j
                If xc >= Xmouse(1) And xc <= Xmouse(2) And yc >= Ymouse(1) And yc <= Ymouse(2) Then
                    If kf = 0 Then kf = ke
                    kl = ke
                Else
                    ' Elements outside the rectangle stay undrawn, so repeated searches only
                    ' narrow the set. The returned ke1..ke2 are the first and last hits, and 0..0
                    ' when nothing is found.
                    KdrawElem(ke) = 0
                End If
            End If
        Next ke
        ke1 = kf
        ke2 = kl
    End Sub

    '------------------------------------------------------------------
    ' 全体の外部境界面 KAppSide = -1（内部面 0）
    '------------------------------------------------------------------
    Public Sub OutSideCheck()
        Dim ke, ks, j As Integer
        ' Two elements that share a face give it the same key, so a count of 1 means the face
        ' belongs to only one element and lies on the mesh's outer boundary.
        Dim cnt As New Dictionary(Of String, Integer)
        Dim key As String
        For ke = 1 To Nelem
            For ks = 1 To 6
                key = FaceKey(ke, ks)
                If cnt.ContainsKey(key) Then
                    cnt(key) = cnt(key) + 1
                Else
                    cnt.Add(key, 1)
                End If
            Next ks
        Next ke
        For ke = 1 To Nelem
            For ks = 1 To 6
                j = cnt(FaceKey(ke, ks))
                If j = 1 Then
                    KAppSide(ke, ks) = -1
                Else
                    KAppSide(ke, ks) = 0
                End If
            Next ks
        Next ke
    End Sub

    ' 面の角節点番号（昇順）による識別文字列
    Private Function FaceKey(ByVal ke As Integer, ByVal ks As Integer) As String
        Dim c(3) As Integer
        Dim j As Integer
        ' Corners sit at the odd positions 1, 3, 5, 7 of KsurfPoint. Sorting them makes the key
        ' independent of the order in which each element lists the face, e.g. "3,7,12,40".
        Call SurfaceSet(ke, ks, KsurfPoint)
        For j = 0 To 3
            c(j) = KsurfPoint(2 * j + 1)
        Next j
        Array.Sort(c)
        Return c(0) & "," & c(1) & "," & c(2) & "," & c(3)
    End Function

    '------------------------------------------------------------------
    ' 矩形 Xmouse/Ymouse（投影面座標）に中心が入る表示中の外部境界面を KAppSide = 1、
    ' その他の外部境界面を -1 とし、その数を nface に返す
    '------------------------------------------------------------------
    Public Sub ElemSearch3(ByRef nface As Integer)
        Dim ke, ks, n As Integer
        Dim xc, yc As Single
        nface = 0
        For ke = 1 To Nelem
            For ks = 1 To 6
                ' A face chosen by an earlier search (1) returns to being an ordinary boundary
                ' face; interior faces (0) are never chosen.
                If KAppSide(ke, ks) > 0 Then KAppSide(ke, ks) = -1
            Next ks
        Next ke
        ' With hidden-surface treatment, only the sorted visible faces can be picked. Otherwise
        ' every boundary face of the drawn elements KE1..KE2 can be picked, back faces included.
        If KrearTreat > 0 Then
            For n = 1 To NSdraw
                ke = KEorder(n) : ks = KSorder(n)
                If KAppSide(ke, ks) <> 0 Then
                    Call FaceCenterS(ke, ks, xc, yc)
                    If xc >= Xmouse(1) And xc <= Xmouse(2) And yc >= Ymouse(1) And yc <= Ymouse(2) Then
                        KAppSide(ke, ks) = 1 : nface = nface + 1
                    End If
                End If
            Next n
        Else
            For ke = KE1 To KE2
                If KdrawElem(ke) > 0 Then
                    For ks = 1 To 6
                        If KAppSide(ke, ks) <> 0 Then
                            Call FaceCenterS(ke, ks, xc, yc)
                            If xc >= Xmouse(1) And xc <= Xmouse(2) And yc >= Ymouse(1) And yc <= Ymouse(2) Then
                                KAppSide(ke, ks) = 1 : nface = nface + 1
                            End If
                        End If
                    Next ks
                End If
            Next ke
        End If
    End Sub

    ' 面の中心の投影面座標
    Private Sub FaceCenterS(ByVal ke As Integer, ByVal ks As Integer, ByRef xc As Single, ByRef yc As Single)
        Dim j As Integer
        ' Refills the shared KsurfPoint and averages the projection coordinates of the 8 face
        ' nodes.
        Call SurfaceSet(ke, ks, KsurfPoint)
        xc = 0.0# : yc = 0.0#
        For j = 1 To 8
            xc = xc + Xscreen(KsurfPoint(j)) / 8.0#
            yc = yc + Yscreen(KsurfPoint(j)) / 8.0#
        Next j
    End Sub

    '------------------------------------------------------------------
    ' 境界データの重複チェック（同じ節点・同じ要素面は新しい（後の）データを残す）
    '   ndup: 削除した個数
    '------------------------------------------------------------------
    Public Sub BDatDupCheck(ByRef ndup As Integer)
        ' Records are copied in their original order into new arrays that use indices 1..n, and
        ' the module arrays are then replaced. Example: NrestP = 5, 8, 5 gives keep = F, T, T,
        ' ndup = 1, and the result 8, 5 with the data of records 2 and 3.
        Dim keep() As Boolean = DupKeep(NboundP, NrestP, Nothing)
        Dim n, k, m As Integer
        n = KeepCount(keep, NboundP)
        ndup = NboundP - n
        Dim NrestPb(n) As Integer
        Dim JfixPb(n, Ndim) As Integer, VfixPb(n, Ndim) As Single
        n = 0
        For k = 1 To NboundP
            If keep(k) Then
                n = n + 1
                NrestPb(n) = NrestP(k)
                For m = 1 To Ndim
                    JfixPb(n, m) = JfixP(k, m) : VfixPb(n, m) = VfixP(k, m)
                Next m
            End If
        Next k
        NrestP = NrestPb : JfixP = JfixPb : VfixP = VfixPb
        NboundP = n : NboundPb = n
    End Sub

    ''' <summary>
    ''' Same as BDatDupCheck, but a record is keyed by its element-and-face pair, KsurfRest(k,
    ''' 1..2).
    ''' </summary>
    Public Sub BSDatDupCheck(ByRef ndup As Integer)
        Dim keep() As Boolean = DupKeep(NboundS, Nothing, KsurfRest)
        Dim n, k, m As Integer
        n = KeepCount(keep, NboundS)
        ndup = NboundS - n
        Dim KsurfRestb(n, 2) As Integer
        Dim JfixSb(n, Ndim) As Integer, VfixSb(n, Ndim) As Single
        n = 0
        For k = 1 To NboundS
            If keep(k) Then
                n = n + 1
                KsurfRestb(n, 1) = KsurfRest(k, 1) : KsurfRestb(n, 2) = KsurfRest(k, 2)
                For m = 1 To Ndim
                    JfixSb(n, m) = JfixS(k, m) : VfixSb(n, m) = VfixS(k, m)
                Next m
            End If
        Next k
        KsurfRest = KsurfRestb : JfixS = JfixSb : VfixS = VfixSb
        NboundS = n : NboundSb = n
    End Sub

    ''' <summary>
    ''' Node temperature records, deduplicated by node number in the same way, each with one value
    ''' and no per-dimension columns.
    ''' </summary>
    Public Sub TDatDupCheck(ByRef ndup As Integer)
        Dim keep() As Boolean = DupKeep(NBtempP, NTrestP, Nothing)
        Dim n, k As Integer
        n = KeepCount(keep, NBtempP)
        ndup = NBtempP - n
        Dim NTrestPb(n) As Integer, TempFixPb(n) As Single
        n = 0
        For k = 1 To NBtempP
            If keep(k) Then
                n = n + 1
                NTrestPb(n) = NTrestP(k) : TempFixPb(n) = TempFixP(k)
            End If
        Next k
        NTrestP = NTrestPb : TempFixP = TempFixPb
        NBtempP = n : NBtempPb = n
    End Sub

    ''' <summary>
    ''' Surface temperature records, keyed by element and face.
    ''' </summary>
    Public Sub TSDatDupCheck(ByRef ndup As Integer)
        Dim keep() As Boolean = DupKeep(NBtempS, Nothing, KsurfTrest)
        Dim n, k As Integer
        n = KeepCount(keep, NBtempS)
        ndup = NBtempS - n
        Dim KsurfTb(n, 2) As Integer, TempFixSb(n) As Single
        n = 0
        For k = 1 To NBtempS
            If keep(k) Then
                n = n + 1
                KsurfTb(n, 1) = KsurfTrest(k, 1) : KsurfTb(n, 2) = KsurfTrest(k, 2)
                TempFixSb(n) = TempFixS(k)
            End If
        Next k
        KsurfTrest = KsurfTb : TempFixS = TempFixSb
        NBtempS = n : NBtempSb = n
    End Sub

    ''' <summary>
    ''' Surface flux records, keyed by element and face, each with one Pnorm value.
    ''' </summary>
    Public Sub FDatDupCheck(ByRef ndup As Integer)
        Dim keep() As Boolean = DupKeep(Nflux, Nothing, KsurfFlux)
        Dim n, k As Integer
        n = KeepCount(keep, Nflux)
        ndup = Nflux - n
        Dim KsurfFluxb(n, 2) As Integer, Pnormb(n) As Single
        n = 0
        For k = 1 To Nflux
            If keep(k) Then
                n = n + 1
                KsurfFluxb(n, 1) = KsurfFlux(k, 1) : KsurfFluxb(n, 2) = KsurfFlux(k, 2)
                Pnormb(n) = Pnorm(k)
            End If
        Next k
        KsurfFlux = KsurfFluxb : Pnorm = Pnormb
        Nflux = n : Nfluxb = n
    End Sub

    ' 1～nd の各データを残すか。後ろから見て、同じ節点 (nodes) または同じ要素・面 (surf) が
    ' すでに出ていれば古いデータとして落とす。番号が正でないデータはそのまま残す。
    Private Function DupKeep(ByVal nd As Integer, ByVal nodes() As Integer, ByVal surf(,) As Integer) As Boolean()
        ' Walking backward means the last, newest record of a key is added to the set first. Any
        ' earlier copy then fails HashSet.Add and is dropped. Because of OrElse, a non-positive
        ' number is kept without entering the set. keep(0) is unused.
        Dim keep(nd) As Boolean
        Dim seen As New HashSet(Of String)
        Dim k As Integer
        Dim key As String
        For k = nd To 1 Step -1
            If nodes IsNot Nothing Then
                key = CStr(nodes(k))
                keep(k) = (nodes(k) <= 0) OrElse seen.Add(key)
            Else
                key = surf(k, 1) & "," & surf(k, 2)
                keep(k) = (surf(k, 1) <= 0) OrElse seen.Add(key)
            End If
        Next k
        Return keep
    End Function

    ''' <summary>
    ''' Counts the kept records among 1..nd; the callers use the count to size their new arrays.
    ''' </summary>
    Private Function KeepCount(ByVal keep() As Boolean, ByVal nd As Integer) As Integer
        Dim k, n As Integer
        n = 0
        For k = 1 To nd
            If keep(k) Then n = n + 1
        Next k
        Return n
    End Function

End Module
