Imports System.IO

''' <summary>
''' Velocity-vector view of a steady result, with the view tools of FL3DPos7: an arrow from every
''' node of the visible faces (every second one, the corners, when KVecStep = 2).
''' </summary>
Public Class FL3DPos6
    Dim PicImage As Bitmap                  '表示用Bitmap
    Dim LabBuf As String                    'ラベル表示用

    Dim InitFlag As Integer                 '0:初期設定、2:設定済
    Dim Kbackward As Integer                '戻り処理フラグ
    Dim KeyShift As Integer                 'Shiftキーの操作フラグ
    ''' <summary>
    ''' Besides keeping a drawing out of the history, a nonzero value makes DrawExecute keep the
    ''' existing face flags and call OuterReset instead of rebuilding KSelem and running
    ''' InnerCheck2.
    ''' </summary>
    Dim KindRot As Integer                  '回転後の描画（履歴に残さない）
    Dim KmouseDrag As Integer               '0:なし、1:マウスDown、2:矩形表示中
    ''' <summary>
    ''' With 1, DrawExecute also recomputes Eyeh from HFactor; with 2 (a rotation), Eyeh is kept and
    ''' only the projection is redone.
    ''' </summary>
    Dim KparamChange As Integer             '0:なし、1:変更あり、2:回転あり
    Dim LineWidth As Integer                '線幅
    Dim Nstore As Integer                   '履歴の位置
    Dim Carrow As Single                    '矢印の大きさ係数
    Dim DispFactor As Single                '表示長さ係数
    ''' <summary>
    ''' Zero until the first full rebuild and reset to zero in Load, so the arrow scale is chosen
    ''' once per opening of the form.
    ''' </summary>
    Dim DispmagStd As Single                '速度１に対する矢印の長さ（最初の作画で決定）

    '----- 作画の履歴（0～8） -----
    Dim KdrawStore(,) As Integer
    ''' <summary>
    ''' Slot Nstore of each array holds one drawing: element range, zoom flag, hidden-surface flag,
    ''' common-side flag, distance and height factors. KdrawStore(slot, element) holds the element
    ''' draw flags and is sized (8, Nelem) in Load.
    ''' </summary>
    Dim KE1Store(8), KE2Store(8), KMDragStore(8), KrearStore(8), KcomStore(8) As Integer
    Dim DistFStore(8), HFactStore(8) As Single

    '----- ベクトル矢印の先端 -----
    Dim Xmodel2(), Ymodel2(), Zmodel2() As Single
    ''' <summary>
    ''' View coordinates of the arrow tips. DrawExecute fills them with the same axis swap and depth
    ''' shift that the nodes get, and PerspecCalc projects them into Xscreen2 and Yscreen2.
    ''' </summary>
    Dim Xview2(), Yview2(), Zview2() As Single
    Dim Xscreen2(), Yscreen2() As Single

    '----- 定常解の速度の読込み（Tfp(3i-2..3i) = U,V,W） -----
    Private Sub CfileInpU(ByVal fxx As String)
        ' Skips lines up to the first exact header line, skips the line after it, then reads
        ' Npoint rows. Fields 1 to 3 of each row are the velocity components, and field 0 is not
        ' used.
        Dim sr As New StreamReader(fxx)
        Dim dat() As String
        Dim i As Integer

        Do
        Loop Until sr.ReadLine() = "＊＊ 速度・圧力等の出力 ＊＊"
        sr.ReadLine()
        For i = 1 To Npoint
            dat = sr.ReadLine().Split(","c)
            Tfp(3 * i - 2) = CSng(dat(1))
            Tfp(3 * i - 1) = CSng(dat(2))
            Tfp(3 * i) = CSng(dat(3))
        Next i
        sr.Close()
    End Sub

    ''' <summary>
    ''' Leaves a 40-pixel margin on every side. A 600 × 450 box gives x 40 to 560 and y 40 to 410.
    ''' </summary>
    Private Sub DrawAreaSet()
        Xlower = 40.0#
        Xupper = PictureBox1.Width - 40
        Ylower = 40.0#
        Yupper = PictureBox1.Height - 40
    End Sub

    Private Sub DrawExecute(ByRef gr As Graphics)
        '作画の実行
        Dim i, k As Integer
        Dim rlen, dmag, vmax As Single
        Dim sbuf As String
        Dim fontA As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)

        ' ParamInp runs first because it can set InitFlag back to 0 and raise KparamChange, which
        ' decides which of the blocks below run.
        Call ParamInp()
        If InitFlag = 0 Then
            ' Rlenmax is taken from the first AxisCheck only and then kept, so the eye distance
            ' does not change after a zoom. Load resets it to zero.
            Call AxisCheck(KE1, KE2, rlen)
            If Rlenmax = 0.0# Then Rlenmax = rlen
            ' After an accepted zoom, KmouseDrag is 1 and this block is skipped. The model and tip
            ' coordinates are then left as they are, with no re-centring or re-rotation.
            If KmouseDrag = 0 Then
                For k = 1 To 3
                    CenterPos(k) = 0.5 * (AxisMin(k) + AxisMax(k))
                Next k
                ' The longest arrow of the whole result is 1/19.25 of the model diagonal at
                ' DispFactor 1; the scale is fixed at the first drawing.
                If DispmagStd = 0.0# Then
                    ' Example: a model diagonal of 38.5 and VecMaxb = 2 give DispmagStd = 38.5 /
                    ' 19.25 / 2 = 1. The fastest node then gets an arrow 2 model units long.
                    rlen = CSng(Math.Sqrt((AxisMax(1) - AxisMin(1)) ^ 2 + (AxisMax(2) - AxisMin(2)) ^ 2 + (AxisMax(3) - AxisMin(3)) ^ 2))
                    If VecMaxb > 0.0# Then DispmagStd = rlen / 19.25 / VecMaxb Else DispmagStd = 1.0#
                End If
                ' DispFactor scales every arrow in proportion. A value of 2 doubles each tip
                ' offset from its node.
                dmag = DispmagStd * DispFactor
                For i = 1 To Npoint
                    Xmodel(i) = Xdata(i) - CenterPos(1)
                    Ymodel(i) = Ydata(i) - CenterPos(2)
                    Zmodel(i) = Zdata(i) - CenterPos(3)
                    ' The tips are built in the same centred model coordinates as the nodes, so a
                    ' single ModelTrans keeps each arrow attached to its node.
                    Xmodel2(i) = Xmodel(i) + dmag * Tfp(3 * i - 2)
                    Ymodel2(i) = Ymodel(i) + dmag * Tfp(3 * i - 1)
                    Zmodel2(i) = Zmodel(i) + dmag * Tfp(3 * i)
                Next i
                Eyeh = Rlenmax * HFactor
                ' ZRotate is 30 on a rebuild from the home view and 0 otherwise, so the nodes and
                ' the tips both get the same turn about Z.
                Call TmatrixCalD(0.0#, 0.0#, ZRotate, TransMat)
                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                Call ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
            End If
            sbuf = "X座標 " & Str(AxisMin(1)) & "～" & Str(AxisMax(1))
            sbuf = sbuf & "    Y座標 " & Str(AxisMin(2)) & "～" & Str(AxisMax(2))
            Label14.Text = sbuf & "    Z座標 " & Str(AxisMin(3)) & "～" & Str(AxisMax(3))
            LabBuf = "速度ベクトル図"
            Label1.Text = Title & Cr & LabBuf
        End If

        If KparamChange > 0 Then
            If KparamChange = 1 Then Eyeh = Rlenmax * HFactor
            Rlenmodel = Rlenmax * DistFactor
            Call CoordiChange(Rlenmodel)
            ' The tips go through the same view change as CoordiChange does for the nodes.
            For i = 1 To Npoint
                ' Example: a tip at (1, 2, 3) with Rlenmodel 30 becomes view point (1, 3, 32). Y
                ' and Z are swapped and the depth is pushed out by the eye distance.
                Xview2(i) = Xmodel2(i)
                Yview2(i) = Zmodel2(i)
                Zview2(i) = Ymodel2(i) + Rlenmodel
            Next i
            ' Both point sets use the same eye distance, 0.8 × Rlenmax, so the tip screen points
            ' line up with the node screen points.
            Call PerspecCalc(KE1, KE2, 0.8 * Rlenmax, Xview, Yview, Zview, Xscreen, Yscreen)
            Call PerspecCalc(KE1, KE2, 0.8 * Rlenmax, Xview2, Yview2, Zview2, Xscreen2, Yscreen2)
            Call AxisCheck2(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            Call DrawScale(gr.DpiX, gr.DpiY, Xupper - Xlower, Yupper - Ylower, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            ' Ordinary drawings rebuild the face flags, six per element, for the current range.
            ' Rotations and resizes keep them.
            If KindRot = 0 Then
                ReDim KSelem(Nelem, 6)
                Call InnerCheck2(KE1, KE2)
            Else
                Call OuterReset(KE1, KE2)
            End If
            ' The depth order (KEorder, KSorder, NSdraw) is computed only when hidden-surface
            ' treatment is on, because only that branch of SurfaceDraw6 reads it.
            If KrearTreat > 0 Then
                Call EyeCheck(KE1, KE2)
                Call SurfSort(KE1, KE2)
            End If
        End If

        ' vmax covers only the elements KE1 to KE2. After a zoom or a cut, the label can show less
        ' than VecMaxb, while the arrow scale stays fixed.
        Call VecMaxCalc(KE1, KE2, vmax)
        gr.DrawString("作画範囲の最大速度＝" & Str(vmax), fontA, Brushes.Black, 10, Ylower - 30)
        Call SurfaceDraw6(gr)

        ' Callers raise Nstore before InitDrawExe, so each new ordinary drawing lands in a fresh
        ' slot. Rotations and backward steps are not stored.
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
                    KrearStore(i - 1) = KrearStore(i)
                    KcomStore(i - 1) = KcomStore(i)
                    DistFStore(i - 1) = DistFStore(i)
                    HFactStore(i - 1) = HFactStore(i)
                Next i
            End If
            ' Only KE1 to KE2 are saved. Button6 restores the same range from the same slot.
            For k = KE1 To KE2
                KdrawStore(Nstore, k) = KdrawElem(k)
            Next k
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KMDragStore(Nstore) = KmouseDrag
            KrearStore(Nstore) = KrearTreat
            KcomStore(Nstore) = KcomSide
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
        End If
        ' The flags are cleared so that a later redraw with no changes skips the re-projection and
        ' the face rebuild.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()
    End Sub

    '----- 面上節点のベクトル矢印 -----
    Private Sub ArrowDraw(ByVal gr As Graphics)
        Dim n, kp, k As Integer
        Dim x1, y1, x2, y2 As Single
        Dim a, l As Double
        Dim pen1 As New Pen(Color.Blue, LineWidth)

        ' KsurfPoint holds the eight nodes of the face that FaceXY set last. KVecStep 1 draws all
        ' eight; 2 takes n = 1, 3, 5, 7. A node shared by several drawn faces gets its arrow once
        ' for each face.
        For n = 1 To 8 Step KVecStep
            kp = KsurfPoint(n)
            x1 = Xscreen(kp)
            y1 = Yscreen(kp)
            ' XYCalc is the same mapping FaceXY uses, so the arrow roots fall on the drawn face
            ' nodes.
            Call XYCalc(x1, y1)
            x2 = Xscreen2(kp)
            y2 = Yscreen2(kp)
            Call XYCalc(x2, y2)
            gr.DrawLine(pen1, x1, y1, x2, y2)
            ' Two barbs 150 degrees off the shaft, 0.3 × shaft × Carrow long.
            a = Math.Atan2(y2 - y1, x2 - x1)
            ' Example: a 50-pixel shaft with Carrow 1 gives 15-pixel barbs.
            l = 0.3 * Carrow * Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
            ' k = -1 and k = 1 put one barb on each side of the shaft.
            For k = -1 To 1 Step 2
                gr.DrawLine(pen1, x2, y2, CSng(x2 + l * Math.Cos(a + k * 2.618)), CSng(y2 + l * Math.Sin(a + k * 2.618)))
            Next k
        Next n
        pen1.Dispose()
    End Sub

    '----- 面と矢印の作画 -----
    Private Sub SurfaceDraw6(ByVal gr As Graphics)
        Dim n, k, j, ke, ks As Integer

        If KrearTreat > 0 Then
            ' Far faces first: each face is painted white, then its arrows and its sides.
            For n = 1 To NSdraw
                ke = KEorder(n)
                ks = KSorder(n)
                Call FaceXY(ke, ks)
                Call PaintExe(gr, 8, Color.White, 0)
                Call ArrowDraw(gr)
                For k = 1 To 4
                    ' Side k is drawn unless it is an inner line and common sides are hidden. Each
                    ' side is two segments (j = 2k-1, 2k), and j Mod 8 + 1 wraps node 8 back to
                    ' node 1.
                    If KcomSide > 0 OrElse KinnerLine(KSideLine(ke, ks, k)) = 0 Then
                        For j = 2 * k - 1 To 2 * k
                            gr.DrawLine(Pens.Black, Xdraw(j), Ydraw(j), Xdraw(j Mod 8 + 1), Ydraw(j Mod 8 + 1))
                        Next j
                    End If
                Next k
            Next n
        Else
            ' Without hidden-surface treatment, all six faces of each flagged element are drawn
            ' with no fill. Arrows on back and inner faces therefore stay visible.
            For ke = KE1 To KE2
                If KdrawElem(ke) > 0 Then
                    For ks = 1 To 6
                        Call FaceXY(ke, ks)
                        For j = 1 To 8
                            gr.DrawLine(Pens.Black, Xdraw(j), Ydraw(j), Xdraw(j Mod 8 + 1), Ydraw(j Mod 8 + 1))
                        Next j
                        Call ArrowDraw(gr)
                    Next ks
                End If
            Next ke
        End If
    End Sub

    '----- 面の8節点の作画座標（Xdraw, Ydraw） -----
    Private Sub FaceXY(ByVal ke As Integer, ByVal ks As Integer)
        Dim j As Integer
        Dim x, y As Single

        ' SurfaceSet fills KsurfPoint, and ArrowDraw reads the same array afterwards. FaceXY must
        ' therefore be called for a face before its arrows are drawn.
        Call SurfaceSet(ke, ks, KsurfPoint)
        For j = 1 To 8
            x = Xscreen(KsurfPoint(j))
            y = Yscreen(KsurfPoint(j))
            Call XYCalc(x, y)
            Xdraw(j) = x
            Ydraw(j) = y
        Next j
    End Sub

    ''' <summary>
    ''' Draws into PicImage through the picture box, then sets InitFlag to 2 so that later drawings
    ''' reuse the model coordinates unless a handler sets it back to 0.
    ''' </summary>
    Private Sub InitDrawExe()
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        InitFlag = 2
        gr.Dispose()
        PictureBox1.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub ParamDisp()
        ' Writes the current values back to the boxes, because the next ParamInp reads the boxes
        ' and would otherwise undo values restored from the history.
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox3.Text = LTrim(Str(LineWidth))
        TextBox5.Text = LTrim(Str(DispFactor))
        TextBox6.Text = LTrim(Str(Carrow))
        If KrearTreat = 0 Then RadioButton1.Checked = True Else RadioButton2.Checked = True
        If KcomSide = 0 Then RadioButton3.Checked = True Else RadioButton4.Checked = True
    End Sub

    ''' <summary>
    ''' Reads the boxes. After the first drawing a new distance or height asks for a new
    ''' projection, and a new length factor for new arrow tips (a full rebuild).
    ''' </summary>
    Private Sub ParamInp()
        Dim d, h, f As Single

        d = DistFactor
        h = HFactor
        f = DispFactor
        DistFactor = CSng(Val(TextBox1.Text))
        HFactor = CSng(Val(TextBox2.Text))
        ' The line width is clamped to 1 to 3. Entering 5 gives 3, and 0 or text gives 1.
        LineWidth = Math.Min(Math.Max(CInt(Val(TextBox3.Text)), 1), 3)
        DispFactor = CSng(Val(TextBox5.Text))
        Carrow = CSng(Val(TextBox6.Text))
        If RadioButton1.Checked Then KrearTreat = 0 Else KrearTreat = 1
        If RadioButton3.Checked Then KcomSide = 0 Else KcomSide = 1
        If InitFlag > 0 Then
            ' The old values were saved before reading, so only a real change triggers work.
            ' Distance or height alone needs just a new projection.
            If d <> DistFactor Or h <> HFactor Then KparamChange = 1
            If f <> DispFactor Then
                KparamChange = 1
                InitFlag = 0
                ' A rebuild starts again from Xdata, which discards earlier rotations, so the 30°
                ' home turn is applied again.
                ZRotate = 30.0#
            End If
        End If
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
        KE1 = 1
        KE2 = Nelem
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next k
        ' A new history slot is opened before the full view is drawn and stored.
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
        ' InitFlag 2 with ZRotate 0 reuses the current orientation. ParamInp inside DrawExecute
        ' decides whether a new projection or a rebuild is needed.
        ZRotate = 0.0#
        Nstore = Nstore + 1
        KmouseDrag = 0
        Call InitDrawExe()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '標準に設定（次の作画から）
        TextBox1.Text = "3"
        TextBox2.Text = "2"
        TextBox3.Text = "2"
        TextBox5.Text = "1"
        TextBox6.Text = "1"
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '前の描画
        Dim k, msd As Integer
        ' Example: with Nstore 3, the zoom flag is read from slot 3 (the view being left), and
        ' then slot 2 is restored. Kbackward -1 stops that redraw from being stored again.
        If Nstore <= 0 Then Exit Sub
        Kbackward = -1
        msd = KMDragStore(Nstore)
        Nstore = Nstore - 1
        KE1 = KE1Store(Nstore)
        KE2 = KE2Store(Nstore)
        KrearTreat = KrearStore(Nstore)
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
        ' KindRot 1 keeps the home redraw out of the history, while InitFlag 0 rebuilds the model
        ' with the 30° turn.
        KindRot = 1
        KparamChange = 1
        Call InitDrawExe()
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim fcut As New E3DPlaneCut()
        ' Through this handler, closing the cut form runs the Activated logic, which rebuilds the
        ' model when KE3DCut(1) was set.
        AddHandler fcut.FormClosed, AddressOf FL3DPos6_Activated   'Mono では閉じた後に Activated が起きない
        fcut.Show()
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Dim fms As New MouseShift()
        fms.Show()
    End Sub

    '----- 画面の大きさ（Kscreen 0:全画面、1:標準） -----
    Private Sub ScreenSet()
        ' In full-screen mode the picture takes the working area less 184 pixels of width and 160
        ' of height for the controls. The standard mode is a fixed 810 × 651 form with a 600 × 450
        ' picture. A new bitmap follows in both cases because the size changes.
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 810, 651)
            PictureBox1.Size = New Size(600, 450)
        End If
        Call DrawAreaSet()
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
        If e.Button <> MouseButtons.Left Then Exit Sub
        If KeyShift > 0 Then
            '回転（矢印の先端も同じ回転）
            Call ViewRotate(PictureBox1, k)
            If k > 0 Then
                ' The tips get the same ModelTrans as the nodes, so the arrows stay attached after
                ' the turn.
                Call ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                KindRot = 1
                InitFlag = 2
                KparamChange = 2
                Call InitDrawExe()
                ' The drag start moves to the current point, so the next rotation is measured from
                ' here.
                Xmouse(1) = Xmouse(2)
                Ymouse(1) = Ymouse(2)
            End If
        ElseIf KmouseDrag > 0 Then
            '部分拡大
            KindRot = 0
            If KmouseDrag > 1 Then Call ViewZoom(PictureBox1, k) 'ドラッグなしのクリックでは尋ねない
            ' k > 0 means the zoom was accepted. KmouseDrag 1 then makes DrawExecute keep the
            ' coordinates unchanged, and the zoomed view gets its own history slot.
            If k > 0 Then
                Nstore = Nstore + 1
                KmouseDrag = 1
                InitFlag = 0
                KparamChange = 1
            End If
            Call InitDrawExe()
            ' The drag state is cleared after drawing, because DrawExecute still needs the value 1
            ' during the draw.
            KmouseDrag = 0
        End If
    End Sub

    ''' <summary>
    ''' The picture is printed at a fixed 600 × 450 size below the title and the two view factors,
    ''' whatever size the screen picture has.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        'コピー印刷
        Dim gr As Graphics = e.Graphics
        Dim fontA As New Font("ＭＳ ゴシック", 12)
        Dim fontB As New Font("ＭＳ ゴシック", 10)
        gr.DrawString(Title, fontA, Brushes.Black, 20, 20)
        gr.DrawString(LabBuf, fontB, Brushes.Black, 20, 40)
        gr.DrawString("    視点とモデルの距離倍率＝" & Str(DistFactor), fontB, Brushes.Black, 20, 60)
        gr.DrawString("    視点の高さ倍率＝" & Str(HFactor), fontB, Brushes.Black, 20, 80)
        gr.DrawImage(PictureBox1.Image, 20, 100, 600, 450)
    End Sub

    ''' <summary>
    ''' Redraws on every activation; after a plane cut (KE3DCut(1) set) the model is rebuilt and
    ''' the flag cleared.
    ''' </summary>
    Private Sub FL3DPos6_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If KE3DCut(1) = 0 Then
            InitFlag = 2
            ZRotate = 0.0#
        Else
            InitFlag = 0
            ZRotate = 30.0#
            KparamChange = 1
            KE3DCut(1) = 0
        End If
        ' Every activation opens a new history slot, so the drawing made on returning to this form
        ' is stored.
        Nstore = Nstore + 1
        Call InitDrawExe()
    End Sub

    Private Sub FL3DPos6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyShift stays 1 until any key is released. MouseUp treats a left-button drag as a
        ' rotation while it is set.
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then KeyShift = 1
    End Sub

    Private Sub FL3DPos6_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        KeyShift = 0
    End Sub

    Private Sub FL3DPos6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The arrays are sized to Npoint; index 0 goes unused because all loops start at 1. Tfp
        ' holds three values per node.
        ReDim Xmodel2(Npoint), Ymodel2(Npoint), Zmodel2(Npoint)
        ReDim Xview2(Npoint), Yview2(Npoint), Zview2(Npoint)
        ReDim Xscreen2(Npoint), Yscreen2(Npoint)
        ReDim Xmouse(2), Ymouse(2)
        ReDim Tfp(3 * Npoint)
        Call CfileInpU(Fy)
        ' The whole model is drawn first (Elem3DPrep), so this is the largest speed of the result.
        Call VecMaxCalc(1, Nelem, VecMaxb)

        Label1.Text = Title
        ' Hidden-surface treatment and common sides start on. DistFactor and HFactor keep earlier
        ' values when they are already nonzero.
        KrearTreat = 1
        KcomSide = 1
        Rlenmax = 0.0#
        DispmagStd = 0.0#
        If DistFactor = 0.0# Then
            DistFactor = 3.0#
            HFactor = 2.0#
        End If
        DispFactor = 1.0#
        Carrow = 1.0#
        LineWidth = 2
        Call ParamDisp()
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0#
        ' ScreenSet must run before InitDrawExe because it creates PicImage and sets the drawing
        ' area.
        Call ScreenSet()
        Call InitDrawExe()
    End Sub

    Private Sub FL3DPos6_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        ' Only after the first drawing: the form is held to at least 810 × 651, then the picture,
        ' margins and bitmap follow the new client size.
        If InitFlag > 0 Then
            If Me.Width < 810 Then Me.Width = 810
            If Me.Height < 651 Then Me.Height = 651
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 160)
            Call DrawAreaSet()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            InitFlag = 2
            KparamChange = 1
            KindRot = 1
            Call InitDrawExe()
        End If
    End Sub

    ''' <summary>
    ''' Hidden-surface treatment off shows common edges; hiding common edges turns it on.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        KrearTreat = 0
        RadioButton4.Checked = True
    End Sub

    Private Sub RadioButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        KrearTreat = 1
        RadioButton2.Checked = True
    End Sub
End Class
