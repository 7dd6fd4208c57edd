''' <summary>
''' 構造の作画と、作画上でのマウスによる境界条件の設定。面をクリックするとその面（KmouseElem,
''' KmouseSurf）、Ctrl＋矩形ドラッグでは矩形内の節点（KAppPoint）または外部面（KAppSide = 1）を対象に
''' FL3DDraw2 を開く。FL3DDraw2 がデータを変更すると（KmouseDchange = 1）、再表示時に描き直す。
''' </summary>
Public Class FL3DDraw

#Region "変数の定義"
    ''' <summary>
    ''' DrawRatio is the scale used when blitting PicImage to the screen. InitDrawExe resets it to
    ''' 1, and each wheel step multiplies it by 1.1 or 0.9.
    ''' </summary>
    Dim DrawRatio As Single  '描画倍率
    ''' <summary>
    ''' With 0, DrawExecute re-centres the model and applies the ZRotate rotation. With 2, the
    ''' current model coordinates are reused. After the first draw the value is 2, which also
    ''' enables ResizeEnd.
    ''' </summary>
    Dim InitFlag As Integer   '初期化フラグ(0:初期描画,2:描画)
    ''' <summary>
    ''' This is set to -1 only while Button6 restores a view, so DrawExecute does not record the
    ''' restored view as a new one.
    ''' </summary>
    Dim Kbackward As Integer  '1段もどし処理フラグ
    Dim KeyCtrl As Integer    'コントロールキー操作フラグ
    Dim KeyShift As Integer   'シフトキー操作フラグ
    Dim KindRot As Integer    '回転処理中フラグ（回転処理中:1）
    ''' <summary>
    ''' 0 means no drag, 1 means the left button is pressed, and 2 means a reversible rectangle is
    ''' on screen that must be drawn again to erase it. ZoomExe also sets 1 so that DrawExecute
    ''' keeps the current orientation.
    ''' </summary>
    Dim KmouseDrag As Integer '矩形フォーカス表示中フラグ
    ''' <summary>
    ''' 1 recomputes the eye height from HFactor and redoes the projection. 2, set after a rotation,
    ''' redoes the projection but keeps Eyeh. 0 skips the projection. Every draw resets it to 0.
    ''' </summary>
    Dim KparamChange As Integer '描画パラメーターの変更フラグ
    ''' <summary>
    ''' Nstore is the slot of the latest recorded view. It ranges from 0 to 8, and the slots start
    ''' at 0.
    ''' </summary>
    Dim Nstore As Integer     '描画パラメーター記録
    Dim PicImage As Bitmap    '描画イメージ
    Dim hDraw2 As FL3DDraw2   '境界条件入力画面

    ''' <summary>
    ''' KdrawStore(Nstore, ke) holds the per-element draw flags for up to nine recorded views (rows
    ''' 0..8). The load handler sizes it.
    ''' </summary>
    Dim KdrawStore(,) As Integer  '記録済み要素の表示フラグ配列
    Dim KE1Store(8) As Integer     '最初の拡大要素番号記録
    Dim KE2Store(8) As Integer     '最後の拡大要素番号記録
    Dim KMDragStore(8) As Integer  'マウスドラッグ状態記録
    Dim KrearStore(8) As Integer   '奥の処理の指定記録
    Dim DistFStore(8) As Single    '視点とモデルの距離の倍率
    Dim HFactStore(8) As Single    '視点の高さ倍率

    'マウス操作関連データー
    Dim Xm0 As Single         '各マウス操作の基準点座標
    Dim Ym0 As Single
    Dim Xm1 As Single         '各マウス操作の移動点座標
    Dim Ym1 As Single
    Dim Xmb As Single         '基準となるマウスのX座標
    Dim Ymb As Single         '基準となるマウスのY座標
    Dim Xmd As Single         'ボタンを押した点の座標
    Dim Ymd As Single
    ''' <summary>
    ''' Xmove and Ymove are the pixel offset of the scaled image. Mouse positions convert to image
    ''' coordinates as (e.X - Xmove) / DrawRatio.
    ''' </summary>
    Dim Xmove As Single       'ピクチャーの移動量
    Dim Ymove As Single
#End Region

#Region "フォームイベントの処理"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '印刷ボタンのクリック時の処理
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '中止ボタンのクリック時の処理
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '全要素描画ボタンのクリック時の処理
        Dim ke As Integer
        ' All elements are selected and a new view slot is recorded. InitFlag 0 with ZRotate 30
        ' rebuilds the model from the default orientation.
        KE1 = 1
        KE2 = Nelem
        For ke = 1 To Nelem
            KdrawElem(ke) = 1
        Next ke
        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ZRotate = 30.0
        InitDrawExe()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '再描画ボタンのクリック時の処理
        InitFlag = 2
        ZRotate = 0.0#
        Nstore = Nstore + 1
        KmouseDrag = 0
        KparamChange = 1
        InitDrawExe()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '表示パラメーター標準値設定ボタンのクリック時の処理
        If DistFactor <> 3.0 Or HFactor <> 2.0 Then KparamChange = 1
        DistFactor = 3.0
        HFactor = 2.0
        KnumSize = 8
        RadioButton2.Checked = True
        TextDispAll()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '前の描画ボタンのクリック時の処理
        Dim ke, Kdrag As Integer
        ' Slot 0 is the first view, so there is nothing earlier to go back to.
        If Nstore <= 0 Then Return
        Kbackward = -1
        ' The drag state is read from the view being left, before Nstore drops. Example: after a
        ' zoom recorded in slot 1 with drag state 1, going back sets Kdrag = 1 and restores slot
        ' 0. Because Kdrag > 0, the model is re-centred with the default rotation, since the zoom
        ' had kept the old centre.
        Kdrag = KMDragStore(Nstore)
        Nstore = Nstore - 1
        KE1 = KE1Store(Nstore)
        KE2 = KE2Store(Nstore)
        KrearTreat = KrearStore(Nstore)
        DistFactor = DistFStore(Nstore)
        HFactor = HFactStore(Nstore)
        ParamDisp()
        For ke = KE1 To KE2
            KdrawElem(ke) = KdrawStore(Nstore, ke)
        Next ke
        KmouseDrag = 0
        KindRot = 0
        If Kdrag > 0 Then
            InitFlag = 0
            ZRotate = 30.0
        Else
            InitFlag = 2
            ZRotate = 0.0#
        End If
        KparamChange = 1
        InitDrawExe()
        ' Kbackward is cleared only after InitDrawExe, so the restore is not recorded.
        Kbackward = 0
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        '標準・全画面切換ボタンのクリック時の処理
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        OptFileOut()
        ScreenSet()
        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        ZRotate = 0.0#
        DrawAreaSet()
        ' The bitmap is recreated because ScreenSet has changed the picture box size.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        'ホームボタン（初期座標に回転）のクリック時の処理
        ZRotate = 30.0
        ' This re-centres with the default rotation. KindRot 1 makes DrawExecute call OuterReset
        ' instead of InnerCheck2 and skips recording the view.
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        InitDrawExe()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        '面切断設定ボタンのクリック時の処理
        Dim hE3DPlaneCut As New E3DPlaneCut
        AddHandler hE3DPlaneCut.FormClosed, AddressOf FL3DDraw_Activated   'Mono では閉じた後に Activated が起きない
        hE3DPlaneCut.Show()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        '操作説明ボタンをクリックした時の処理
        Dim hMouseShift As New MouseShift
        hMouseShift.Show()
    End Sub

    Private Sub CheckBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
        '要素・面番号の表示切換
        ReDrawExe()
    End Sub

    Private Sub BoundKind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles RadioButton3.Click, RadioButton4.Click, RadioButton5.Click, RadioButton6.Click, RadioButton7.Click
        '境界条件の種類の切換（前の指定は取り消す）
        BoundKindInp()
        ' Switching the boundary kind cancels any rectangle selection and face pick made for the
        ' previous kind.
        FlagClear()
        KmouseElem = 0
        KmouseSurf = 0
        Label8.Text = ""
        ReDrawExe()
    End Sub

    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        'なしボタンのクリック時の処理
        KrearTreat = 0
    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        'ありボタンのクリック時の処理
        KrearTreat = 1
    End Sub

    ''' <summary>
    ''' This runs on activation and also after E3DPlaneCut or FL3DDraw2 closes. A plane cut,
    ''' signalled through KE3DCut(1), is handled first: it rebuilds the view in a new slot. A change
    ''' made by FL3DDraw2 only cancels the selection and redraws with the current view.
    ''' </summary>
    Private Sub FL3DDraw_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        '表示処理
        If KE3DCut(1) <> 0 Then
            '面切断の後は初期化して再描画
            InitFlag = 0
            ZRotate = 30.0
            KparamChange = 1
            KE3DCut(1) = 0
            Nstore = Nstore + 1
            KmouseDrag = 0
            InitDrawExe()
        ElseIf KmouseDchange > 0 Then
            '境界条件が変更された場合、指定を取り消して再描画
            KmouseDchange = 0
            ' This marks the structure data as changed after boundary conditions were edited.
            KdataChange = 1
            Call FlagClear()
            KDrawDatMod = 0
            ReDrawExe()
        End If
    End Sub

    Private Sub FL3DDraw_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'キーの押し下げイベントの処理
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then KeyShift = 1
        If (e.Modifiers And Keys.Control) = Keys.Control Then KeyCtrl = 1
    End Sub

    Private Sub FL3DDraw_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        'Escキーで面の選択を取り消す
        If e.KeyChar = ChrW(27) And KmouseElem > 0 Then
            KmouseElem = 0
            KmouseSurf = 0
            Label8.Text = ""
            ReDrawExe()
        End If
    End Sub

    Private Sub FL3DDraw_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        'キーの跳ね上げイベントの処理
        KeyShift = 0
        KeyCtrl = 0
    End Sub

    Private Sub FL3DDraw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '構造の作画
        ReDim Xmouse(2)
        ReDim Ymouse(2)
        ' Both arrays are sized to the current node and element counts. In KAppSide, 0 means not
        ' an exterior face, -1 an exterior face, and 1 selected, as FacePick and FlagClear show.
        ReDim KAppPoint(Npoint)
        ReDim KAppSide(Nelem, 6)
        '各外部境界面
        Call OutSideCheck()

        ScreenSet()
        Label1.Text = Title
        Label8.Text = ""

        ' A DistFactor of 0 is taken as never set, so the defaults 3 and 2 are used.
        If DistFactor = 0.0# Then
            DistFactor = 3.0
            HFactor = 2.0
        End If
        If KnumSize < 1 Then KnumSize = 8

        '境界条件の種類
        If IncVisc = 0 Then
            RadioButton3.Text = "速度ポテンシャル固定の節点"
            RadioButton4.Text = "速度ポテンシャル固定の面"
            RadioButton5.Text = "面垂直流の面"
            RadioButton6.Visible = False
            RadioButton7.Visible = False
        Else
            RadioButton3.Text = "速度・圧力固定の節点"
            RadioButton4.Text = "速度・圧力固定の面"
            RadioButton5.Text = "温度固定の節点"
            RadioButton6.Text = "温度固定の面"
            RadioButton7.Text = "熱流束の面"
        End If
        RadioButton3.Checked = True
        BoundKindInp()

        Call ParamDisp()
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        KmouseDchange = 0
        KDrawDatMod = 0
        KmouseElem = 0
        KmouseSurf = 0
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0
        ' The drawing margins must be set from the final picture box size before the first bitmap
        ' is created.
        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    Private Sub FL3DDraw_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        'フォームサイズの変更終了時の処理
        If InitFlag <= 0 Then Exit Sub
        ' The form is kept at least 848 by 668. The picture box gets the client area less 232 by
        ' 176 pixels, which are left for the controls.
        If Me.Width < 848 Then Me.Width = 848
        If Me.Height < 668 Then Me.Height = 668
        PictureBox1.Size = New Size(ClientSize.Width - 232, ClientSize.Height - 176)
        KindRot = 1
        KparamChange = 1
        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
                        Handles PrintDocument1.PrintPage
        '印刷処理
        Dim gr As Graphics = e.Graphics
        Dim stbf As String
        Dim fontOut As New Font("ＭＳ ゴシック", 12)
        Dim fontP As New Font("ＭＳ ゴシック", 10)
        Dim fBrush As System.Drawing.Brush = New SolidBrush(Color.Black)

        gr.DrawString(Title, fontOut, fBrush, 20, 20)
        stbf = "    視点とモデルの距離倍率＝" & Str(DistFactor)
        gr.DrawString(stbf, fontP, fBrush, 20, 40)
        stbf = "    視点の高さ倍率＝" & Str(HFactor)
        gr.DrawString(stbf, fontP, fBrush, 20, 60)
        gr.DrawString(GroupBox2.Text & "：" & BoundKindText(), fontP, fBrush, 20, 80)
        ' PictureBox1.Image is PicImage at its own scale. The wheel zoom and middle-button pan
        ' shown on screen are not printed.
        gr.DrawImage(PictureBox1.Image, 20, 100, 600, 450)
    End Sub
#End Region

#Region "マウス操作"
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                      Handles PictureBox1.MouseDown
        '図形描画範囲上でマウスボタンを押すイベントを処理
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                'Mono では子画面を閉じた後にキーイベントが届かないことがあるため、押下時の修飾キーで判定
                If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then KeyShift = 1 Else KeyShift = 0
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then KeyCtrl = 1 Else KeyCtrl = 0
                ' Only presses strictly inside the picture box start an operation. Presses on the
                ' edge pixels are ignored.
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X
                    Ymb = e.Y
                    Xmd = e.X
                    Ymd = e.Y
                    ' Both corners start at the press point, so a rotation or rectangle starts
                    ' with zero extent.
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                    ' A Shift press never starts a rectangle, because it is a rotation drag.
                    If KeyShift = 0 Then KmouseDrag = 1
                End If
            Case Windows.Forms.MouseButtons.Middle
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xm0 = e.X
                    Ym0 = e.Y
                    Xm1 = e.X
                    Ym1 = e.Y
                End If
        End Select
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        'ホイールを受けるためピクチャーを選択
        PictureBox1.Select()
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
             Handles PictureBox1.MouseMove
        'マウス移動イベントの処理
        Dim iwork As Single
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' For a Shift drag only the end point is tracked. The rotation itself happens on
            ' release, using Xmouse(1)..Xmouse(2).
            If e.X <> Xmb Or e.Y <> Ymb Then
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    If KeyShift > 0 Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    Else
                        '前の矩形を消してから新しい矩形を描く
                        If KmouseDrag > 1 Then
                            DrawFocusRect2()
                            KmouseDrag = 1
                        End If
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmd
                        Ymouse(1) = Ymd
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                        ' The corners are ordered so that Xmouse(1) <= Xmouse(2) and Ymouse(1) <=
                        ' Ymouse(2), which RectFlag and ZoomExe rely on.
                        If Xmouse(1) > Xmouse(2) Then
                            iwork = Xmouse(1) : Xmouse(1) = Xmouse(2) : Xmouse(2) = iwork
                        End If
                        If Ymouse(1) > Ymouse(2) Then
                            iwork = Ymouse(1) : Ymouse(1) = Ymouse(2) : Ymouse(2) = iwork
                        End If
                        DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            '図形を移動（5画素以上動いた時）
            If Math.Abs(e.X - Xm1) > 5 Or Math.Abs(e.Y - Ym1) > 5 Then
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xm1 = e.X
                    Ym1 = e.Y
                    BlitImage(Xmove + Xm1 - Xm0, Ymove + Ym1 - Ym0)
                End If
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                      Handles PictureBox1.MouseUp
        'マウスボタンを離した時のイベントを処理
        Dim gr As Graphics
        Dim ibuf As Integer

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                Call RotateExe()
            ElseIf Math.Abs(e.X - Xmd) <= 2 And Math.Abs(e.Y - Ymd) <= 2 Then
                '----- クリック：面の選択 -----
                If KmouseDrag > 1 Then DrawFocusRect2()
                KmouseDrag = 0
                Call FacePick((e.X - Xmove) / DrawRatio, (e.Y - Ymove) / DrawRatio)
            Else
                gr = PictureBox1.CreateGraphics
                Call DrawFocusRect(gr)
                gr.Dispose()
                KmouseDrag = 0
                If KeyCtrl > 0 Then
                    '----- Ctrl＋矩形ドラッグ：節点・面の一括指定 -----
                    KeyCtrl = 0
                    ' The MsgBox result is compared with vbYes. Choosing No just redraws, which
                    ' also removes the rectangle.
                    ibuf = MsgBox("矩形内を境界条件の設定対象にしますか？", MsgBoxStyle.YesNo, "一括指定")
                    If ibuf = vbYes Then
                        Call RectFlag((Xmouse(1) - Xmove) / DrawRatio, (Ymouse(1) - Ymove) / DrawRatio, _
                                      (Xmouse(2) - Xmove) / DrawRatio, (Ymouse(2) - Ymove) / DrawRatio)
                    Else
                        ReDrawExe()
                    End If
                Else
                    '----- 矩形ドラッグ：部分拡大 -----
                    ibuf = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                    If ibuf = vbYes Then
                        Call ZoomExe((Xmouse(1) - Xmove) / DrawRatio, (Ymouse(1) - Ymove) / DrawRatio, _
                                     (Xmouse(2) - Xmove) / DrawRatio, (Ymouse(2) - Ymove) / DrawRatio)
                    Else
                        ReDrawExe()
                    End If
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            'イメージの移動処理
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If
    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                      Handles PictureBox1.MouseWheel
        '図形の拡大・縮小処理（カーソル位置を固定）
        Dim DrRatio, Xwork, Ywork As Single
        ' The image point under the cursor stays fixed. Example: with e.X = 300, Xmove = 100 and
        ' DrawRatio = 1, Xwork is 200. A step of 1.1 gives Xmove = 300 - 220 = 80. The cursor then
        ' maps to (300 - 80) / 1.1 = 200, the same image point as before.
        If e.Delta = 0 Then Exit Sub
        If e.Delta > 0 Then
            DrRatio = 1.1
        Else
            DrRatio = 0.9
        End If
        Xwork = e.X - Xmove
        Ywork = e.Y - Ymove
        DrawRatio = DrRatio * DrawRatio
        Xmove = e.X - DrRatio * Xwork
        Ymove = e.Y - DrRatio * Ywork
        BlitImage(Xmove, Ymove)
    End Sub
#End Region

#Region "処理プロシジャー"
    Private Sub ScreenSet()
        '画面の大きさの設定
        If Kscreen = 0 Then
            ' With Kscreen 0 the form fills the working area. With 1 it is fixed at 848 by 668
            ' with a 600 by 450 picture.
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 232, ClientSize.Height - 176)
        Else
            SetDesktopBounds(0, 0, 848, 668)
            PictureBox1.Size = New Size(600, 450)
        End If
    End Sub

    Private Sub DrawAreaSet()
        '図形の描画範囲の設定（周囲40画素の余白）
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40
    End Sub

    Private Sub BoundKindInp()
        '境界条件の種類 KmouseDset（1～5、粘性なしは1～3）
        If RadioButton3.Checked Then KmouseDset = 1
        If RadioButton4.Checked Then KmouseDset = 2
        If RadioButton5.Checked Then KmouseDset = 3
        If RadioButton6.Checked Then KmouseDset = 4
        If RadioButton7.Checked Then KmouseDset = 5
    End Sub

    Private Function BoundKindText() As String
        Select Case KmouseDset
            Case 1 : Return RadioButton3.Text
            Case 2 : Return RadioButton4.Text
            Case 3 : Return RadioButton5.Text
            Case 4 : Return RadioButton6.Text
            ' Case Else covers 5 and any other value.
            Case Else : Return RadioButton7.Text
        End Select
    End Function

    Private Function PointKind() As Boolean
        '節点に設定する種類か（速度・圧力固定の節点、温度固定の節点）
        Return KmouseDset = 1 Or (IncVisc > 0 And KmouseDset = 3)
    End Function

    Private Sub FlagClear()
        '一括指定の取り消し（外部境界面の印 -1 は残す）
        Dim k, j As Integer
        For k = 1 To Npoint
            KAppPoint(k) = 0
        Next k
        For k = 1 To Nelem
            For j = 1 To 6
                ' Selected faces (1) return to -1, so the exterior marks survive. Non-exterior
                ' faces (0) are untouched and all node marks are cleared.
                If KAppSide(k, j) > 0 Then KAppSide(k, j) = -1
            Next j
        Next k
    End Sub

    Private Sub ParamDisp()
        '画面上のパラメーターの表示
        TextDispAll()
        If KrearTreat = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
    End Sub

    Private Sub ParamInp()
        '表示パラメーターの読み込み
        Dim d1, d2 As Single
        d1 = DistFactor
        d2 = HFactor
        ' Val turns non-numeric text into 0. A change only forces a new projection after the first
        ' draw (InitFlag > 0).
        DistFactor = Val(TextBox1.Text)
        HFactor = Val(TextBox2.Text)
        If InitFlag > 0 And (d1 <> DistFactor Or d2 <> HFactor) Then KparamChange = 1
        If RadioButton1.Checked = True Then
            KrearTreat = 0
        Else
            KrearTreat = 1
        End If
    End Sub

    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
    End Sub

    Private Sub DrawExecute(ByVal gr As Graphics)
        '図形表示の実行
        Dim stbf As String
        Dim ks, ke, ip As Integer
        Dim dp, deyec As Single
        Dim fontOut As New Font("ＭＳ ゴシック", 10)

        ' The text boxes are read on every draw, so edits to the factors take effect on the next
        ' redraw.
        ParamInp()
        If KnumSize < 1 Then KnumSize = 8
        KnumSb = 1.2 * KnumSize + 0.5

        If InitFlag = 0 Then
            ' Rlenmax is filled from AxisCheck's result only while it is still 0, so later zooms
            ' keep the first value.
            AxisCheck(KE1, KE2, dp)
            If Rlenmax = 0.0 Then Rlenmax = dp
            '部分拡大の時は向きと中心を保つ
            If KmouseDrag = 0 Then
                For ks = 1 To 3
                    CenterPos(ks) = 0.5 * (AxisMin(ks) + AxisMax(ks))
                Next ks
                For ip = 1 To Npoint
                    Xmodel(ip) = Xdata(ip) - CenterPos(1)
                    Ymodel(ip) = Ydata(ip) - CenterPos(2)
                    Zmodel(ip) = Zdata(ip) - CenterPos(3)
                Next ip
                Eyeh = Rlenmax * HFactor
                Call TmatrixCalD(0.0, 0.0, ZRotate, TransMat)
                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            End If
        End If

        If KparamChange > 0 Then
            ' A value of 2 (rotation) keeps the current Eyeh, while 1 resets it from HFactor.
            If KparamChange = 1 Then Eyeh = Rlenmax * HFactor
            Rlenmodel = Rlenmax * DistFactor
            Call CoordiChange(Rlenmodel)
            '透視変換
            deyec = 0.8 * Rlenmax
            Call PerspecCalc(KE1, KE2, deyec, Xview, Yview, Zview, Xscreen, Yscreen)
            Call AxisCheck2(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            Call DrawScale(gr.DpiX, gr.DpiY, Xupper - Xlower, Yupper - Ylower, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            ' Only during a non-rotation draw is KSelem reallocated for the current Nelem and
            ' InnerCheck2 called. Rotations use OuterReset.
            If KindRot = 0 Then
                ReDim KSelem(Nelem, 6)
                Call InnerCheck2(KE1, KE2)
            Else
                Call OuterReset(KE1, KE2)
            End If
            ' NSdraw, KEorder and KSorder are only refreshed with rear treatment on.
            ' MouseElemSearch and the face painting in BoundDraw use them only in that case, so
            ' face picking needs rear treatment.
            If KrearTreat > 0 Then
                Call EyeCheck(KE1, KE2)
                Call SurfSort(KE1, KE2)
            End If
        End If

        stbf = "X座標 " & Str(AxisMin(1)) & "～" & Str(AxisMax(1))
        stbf = stbf & "    Y座標 " & Str(AxisMin(2)) & "～" & Str(AxisMax(2))
        stbf = stbf & "    Z座標 " & Str(AxisMin(3)) & "～" & Str(AxisMax(3))
        gr.DrawString(stbf, fontOut, Brushes.Black, 10, 10)
        '要素別に表示（番号表示は kind 0）
        If CheckBox1.Checked Then
            SurfaceDraw(gr, KE1, KE2, 0)
        Else
            SurfaceDraw(gr, KE1, KE2, 1)
        End If
        Call BoundDraw(gr)

        '表示の記録（回転、もどしは記録しない）
        If KindRot = 0 And Kbackward = 0 Then
            If Nstore > 8 Then
                Nstore = 8
                For ks = 1 To Nstore
                    ke = ks - 1
                    For ip = 1 To Nelem
                        KdrawStore(ke, ip) = KdrawStore(ks, ip)
                    Next ip
                    KE1Store(ke) = KE1Store(ks)
                    KE2Store(ke) = KE2Store(ks)
                    KMDragStore(ke) = KMDragStore(ks)
                    KrearStore(ke) = KrearStore(ks)
                    DistFStore(ke) = DistFStore(ks)
                    HFactStore(ke) = HFactStore(ks)
                Next ks
            End If
            For ke = KE1 To KE2
                KdrawStore(Nstore, ke) = KdrawElem(ke)
            Next ke
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KMDragStore(Nstore) = KmouseDrag
            KrearStore(Nstore) = KrearTreat
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
        End If
        ' Clearing these flags lets a following ReDrawExe skip the projection and record normally.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()
    End Sub

    Private Sub BoundDraw(ByVal gr As Graphics)
        '選んだ種類の設定済み境界（節点：青丸、面：水色）と一括指定（緑）の表示
        Dim k, n, j, ke, ks, nm As Integer
        Dim x0, y0 As Single
        Dim onum() As Integer
        '表示面の順位（0は非表示）
        ReDim onum(Nelem * 6 + 6)
        If KrearTreat > 0 Then
            For n = 1 To NSdraw
                onum(KEorder(n) * 6 + KSorder(n)) = n
            Next n
        End If
        Dim surf(,) As Integer = Nothing
        Dim nsurf As Integer = 0
        ' Node kinds leave nsurf at 0, so no face list is painted for them.
        If IncVisc = 0 Then
            If KmouseDset = 2 Then surf = KsurfRest : nsurf = NboundS
            If KmouseDset = 3 Then surf = KsurfFlux : nsurf = Nflux
        Else
            If KmouseDset = 2 Then surf = KsurfRest : nsurf = NboundS
            If KmouseDset = 4 Then surf = KsurfTrest : nsurf = NBtempS
            If KmouseDset = 5 Then surf = KsurfFlux : nsurf = Nflux
        End If
        For k = 1 To nsurf
            ke = surf(k, 1) : ks = surf(k, 2)
            If ke >= 1 And ke <= Nelem And ks >= 1 And ks <= 6 Then
                If onum(ke * 6 + ks) > 0 Then Call FacePaint(gr, ke, ks, Color.LightSkyBlue)
            End If
        Next k
        For n = 1 To NSdraw
            ' AndAlso keeps KAppSide from being read when rear treatment is off. Selected faces
            ' are painted only with it on.
            If KrearTreat > 0 AndAlso KAppSide(KEorder(n), KSorder(n)) = 1 Then Call FacePaint(gr, KEorder(n), KSorder(n), Color.LightGreen)
        Next n
        '節点：表示面上（隠面処理なしは作画要素）の節点だけ
        Dim vis(Npoint) As Boolean
        If KrearTreat > 0 Then
            For n = 1 To NSdraw
                Call SurfaceSet(KEorder(n), KSorder(n), KsurfPoint)
                For j = 1 To 8
                    vis(KsurfPoint(j)) = True
                Next j
            Next n
        Else
            For ke = KE1 To KE2
                If KdrawElem(ke) > 0 Then
                    For j = 1 To 20
                        vis(NNelem(ke, j)) = True
                    Next j
                End If
            Next ke
        End If
        Dim nodes() As Integer = Nothing
        Dim nnode As Integer = 0
        If KmouseDset = 1 Then nodes = NrestP : nnode = NboundP
        ' Temperature nodes use kind 3 only with viscosity. Face kinds leave nnode at 0.
        If IncVisc > 0 And KmouseDset = 3 Then nodes = NTrestP : nnode = NBtempP
        For k = 1 To nnode
            nm = nodes(k)
            If nm >= 1 And nm <= Npoint Then
                If vis(nm) Then
                    x0 = Xscreen(nm) : y0 = Yscreen(nm)
                    Call XYCalc(x0, y0)
                    gr.FillEllipse(Brushes.Blue, x0 - 3, y0 - 3, 6, 6)
                End If
            End If
        Next k
        ' Green outlines of radius 4 are drawn after the filled blue dots of radius 3, so a set
        ' node that is also selected shows both.
        For k = 1 To Npoint
            If KAppPoint(k) > 0 And vis(k) Then
                x0 = Xscreen(k) : y0 = Yscreen(k)
                Call XYCalc(x0, y0)
                gr.DrawEllipse(Pens.Green, x0 - 4, y0 - 4, 8, 8)
            End If
        Next k
    End Sub

    Private Sub FacePaint(ByVal gr As Graphics, ByVal ke As Integer, ByVal ks As Integer, ByVal col As Color)
        '1面の塗りつぶし
        Dim j As Integer
        Dim x0, y0 As Single
        Call SurfaceSet(ke, ks, KsurfPoint)
        For j = 1 To 8
            x0 = Xscreen(KsurfPoint(j))
            y0 = Yscreen(KsurfPoint(j))
            Call XYCalc(x0, y0)
            Xdraw(j) = x0
            Ydraw(j) = y0
        Next j
        Call PaintExe(gr, 8, col, 1)
    End Sub

    Private Sub FacePick(ByVal xb As Single, ByVal yb As Single)
        'クリックされた点（画像座標）を含む表示面を求め、その面の境界条件を入力する
        Dim ke, ks As Integer
        ' ke = 0 means no displayed face contains the point. This is always the case with rear
        ' treatment off.
        Call MouseElemSearch(ke, ks, xb, yb)
        If ke = 0 Then
            MsgBox("面が選択されていません！", MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If
        ' Only exterior faces (KAppSide -1 or 1) can take a face condition.
        If KAppSide(ke, ks) = 0 Then
            MsgBox("外部境界面ではありません！", MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If
        ' A face pick replaces any rectangle selection. KDrawDatMod is 0 here for a single face
        ' and 1 after a rectangle selection.
        Call FlagClear()
        KmouseElem = ke
        KmouseSurf = ks
        KDrawDatMod = 0
        Label8.Text = "選択面：要素" & Str(ke) & "  面" & Str(ks)
        ReDrawExe()
        Call Draw2Open()
    End Sub

    Private Sub MouseElemSearch(ByRef ke As Integer, ByRef ks As Integer, ByVal xb As Single, ByVal yb As Single)
        '点を含む表示面（手前のものから探す）、なければ ke = 0
        Dim k, j, i As Integer
        Dim inside As Boolean
        Dim px(8), py(8) As Single
        ke = 0
        ks = 0
        If KrearTreat = 0 Then Exit Sub
        ' The search runs from the last face in drawing order back to the first. The first hit is
        ' therefore the face painted last, which covers the others where they overlap.
        For k = NSdraw To 1 Step -1
            Call SurfaceSet(KEorder(k), KSorder(k), KsurfPoint)
            For j = 1 To 8
                px(j) = Xscreen(KsurfPoint(j))
                py(j) = Yscreen(KsurfPoint(j))
                Call XYCalc(px(j), py(j))
            Next j
            '交差数による内外判定
            inside = False
            i = 8
            For j = 1 To 8
                If (py(j) > yb) <> (py(i) > yb) Then
                    If xb < (px(i) - px(j)) * (yb - py(j)) / (py(i) - py(j)) + px(j) Then inside = Not inside
                End If
                i = j
            Next j
            If inside Then
                ke = KEorder(k)
                ks = KSorder(k)
                Exit Sub
            End If
        Next k
    End Sub

    Private Sub RectFlag(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        '矩形（画像座標）内の表示中の外部境界面上の節点、又は外部境界面を一括指定する
        Dim n, j, nm, nf As Integer
        Dim xs, ys As Single
        Call FlagClear()
        KmouseElem = 0
        KmouseSurf = 0
        Xmouse(1) = x1 : Ymouse(1) = y1
        Xmouse(2) = x2 : Ymouse(2) = y2
        Call MouseCalc()
        nf = 0
        ' For node kinds, nodes on exterior faces (KAppSide <> 0) inside the rectangle are marked.
        ' The KAppPoint(nm) = 0 check keeps a node shared by several faces from being counted
        ' twice.
        If PointKind() Then
            '対象の面：隠面処理ありは表示面、なしは作画要素の全面
            Dim fe As New List(Of Integer), fs As New List(Of Integer)
            If KrearTreat > 0 Then
                For n = 1 To NSdraw
                    fe.Add(KEorder(n)) : fs.Add(KSorder(n))
                Next n
            Else
                For n = KE1 To KE2
                    If KdrawElem(n) > 0 Then
                        For j = 1 To 6
                            fe.Add(n) : fs.Add(j)
                        Next j
                    End If
                Next n
            End If
            For n = 0 To fe.Count - 1
                If KAppSide(fe(n), fs(n)) <> 0 Then
                    Call SurfaceSet(fe(n), fs(n), KsurfPoint)
                    For j = 1 To 8
                        nm = KsurfPoint(j)
                        xs = Xscreen(nm) : ys = Yscreen(nm)
                        If KAppPoint(nm) = 0 And xs >= Xmouse(1) And xs <= Xmouse(2) And ys >= Ymouse(1) And ys <= Ymouse(2) Then
                            KAppPoint(nm) = 1
                            nf = nf + 1
                        End If
                    Next j
                End If
            Next n
            Label8.Text = "指定節点数＝" & Str(nf)
        Else
            ' For face kinds, ElemSearch3 does the marking and returns the count in nf.
            Call ElemSearch3(nf)
            Label8.Text = "指定面数＝" & Str(nf)
        End If
        ' An empty selection shows a message and opens no input form.
        If nf = 0 Then
            MsgBox("節点又は外部面が入っていません！", MsgBoxStyle.OkOnly, "操作エラー")
            Label8.Text = ""
            ReDrawExe()
            Exit Sub
        End If
        KDrawDatMod = 1
        ReDrawExe()
        Call Draw2Open()
    End Sub

    Private Sub Draw2Open()
        '境界条件入力画面を開く
        hDraw2 = New FL3DDraw2
        hDraw2.Text = BoundKindText()
        AddHandler hDraw2.FormClosed, AddressOf FL3DDraw_Activated   'Mono では閉じた後に Activated が起きない
        hDraw2.Show()
    End Sub

    Private Sub ZoomExe(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        '矩形（画像座標）内の要素の拡大表示
        Dim ke, kE1b, kE2b As Integer
        ' The previous range and draw flags are saved so they can be restored if ElemSearch finds
        ' no element (KE1 < 1).
        Dim Kdsave(Nelem) As Integer
        Xmouse(1) = x1 : Ymouse(1) = y1
        Xmouse(2) = x2 : Ymouse(2) = y2
        Call MouseCalc()
        kE1b = KE1
        kE2b = KE2
        For ke = kE1b To kE2b
            Kdsave(ke) = KdrawElem(ke)
        Next ke
        Call ElemSearch(KE1, KE2)
        If KE1 < 1 Then
            MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
            KE1 = kE1b
            KE2 = kE2b
            For ke = kE1b To kE2b
                KdrawElem(ke) = Kdsave(ke)
            Next ke
            ReDrawExe()
            Exit Sub
        End If
        Nstore = Nstore + 1
        ' KmouseDrag 1 during the draw keeps the orientation and records the slot with drag state
        ' 1. Button6 later uses that state to re-centre.
        KmouseDrag = 1
        InitFlag = 0
        KparamChange = 1
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
        KmouseDrag = 0
    End Sub

    Private Sub RotateExe()
        'Shift＋ドラッグによる回転（上下の帯：Z軸回り、左右の帯：X軸回り、その他：視線回り）
        Dim xup1, xup2, yup1, yup2, iwid2, ihei2, Zangle, xsum As Single
        Dim DispMat(4, 4) As Single
        Dim KrotQuad As Integer
        iwid2 = Xmouse(2) - Xmouse(1)
        ihei2 = Ymouse(2) - Ymouse(1)
        ' A drag of 50 pixels or less in both directions is ignored.
        If Math.Abs(iwid2) <= 50 And Math.Abs(ihei2) <= 50 Then Exit Sub
        KindRot = 1
        InitFlag = 2
        xup1 = 0.2 * PictureBox1.Width
        xup2 = 0.8 * PictureBox1.Width
        yup1 = 0.2 * PictureBox1.Height
        yup2 = 0.8 * PictureBox1.Height
        ' If both ends are in the top or bottom 20% band, the model turns about Z by 3 degrees per
        ' 50 pixels of horizontal drag. For example, 100 pixels gives 6 degrees. The left and
        ' right bands use the vertical drag for a turn about X.
        If (Ymouse(1) < yup1 And Ymouse(2) < yup1) Or (Ymouse(1) > yup2 And Ymouse(2) > yup2) Then
            Zangle = 3.0 * iwid2 / 50.0
            Call TmatrixCalD(0.0, 0.0, Zangle, TransMat)
            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
        ElseIf (Xmouse(1) < xup1 And Xmouse(2) < xup1) Or (Xmouse(1) > xup2 And Xmouse(2) > xup2) Then
            Call TmatrixCalD(3.0 * ihei2 / 50.0, 0.0#, 0.0#, TransMat)
            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
        Else
            ' Otherwise the quadrant comes from the drag midpoint. Above the centre and left gives
            ' 2, above and right gives 1, below and left gives 3, and below and right gives 4.
            xsum = Xmouse(1) + Xmouse(2)
            If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then
                If xsum < PictureBox1.Width Then
                    KrotQuad = 2
                Else
                    KrotQuad = 1
                End If
            Else
                If xsum < PictureBox1.Width Then
                    KrotQuad = 3
                Else
                    KrotQuad = 4
                End If
            End If
            Call RotateCalc(KrotQuad, Zangle)
            If KrotQuad > 0 Then
                '視線をZ軸に合わせて回し、元に戻す
                EyeAngle = System.Math.Atan(Eyeh / Rlenmodel) * 180.0 / System.Math.PI
                Call TmatrixCalE(90.0# - EyeAngle, 0.0#, 0.0#, TransMat)
                Call TmatrixCalD(0.0#, 0.0#, Zangle, DispMat)
                Call TmatMulti(TransMat, DispMat)
                Call TmatrixCalE(EyeAngle - 90.0#, 0.0#, 0.0#, TransMat)
                Call TmatMulti(DispMat, TransMat)
                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            End If
        End If
        ' A value of 2 redoes the projection without resetting Eyeh from HFactor.
        KparamChange = 2
        InitDrawExe()
        ' The end point becomes the new start, so a later rotation measures from here.
        Xmouse(1) = Xmouse(2)
        Ymouse(1) = Ymouse(2)
    End Sub

    Private Sub DrawFocusRect2()
        'マウスドラッグ矩形の表示（反転表示、画面座標）
        Dim RRect As Rectangle
        Dim PStUL, PStLR As Point
        ' DrawReversibleFrame works in screen coordinates, so both corners are converted from
        ' picture box coordinates.
        PStUL = PictureBox1.PointToScreen(New Point(CInt(Xmouse(1)), CInt(Ymouse(1))))
        PStLR = PictureBox1.PointToScreen(New Point(CInt(Xmouse(2)), CInt(Ymouse(2))))
        RRect = New Rectangle(PStUL.X, PStUL.Y, PStLR.X - PStUL.X, PStLR.Y - PStUL.Y)
        ControlPaint.DrawReversibleFrame(RRect, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    Private Sub InitDrawExe()
        '新しいイメージに描画（表示倍率、移動は元に戻す）
        Dim gr As Graphics
        ' The drawing is made into PicImage at scale 1. The zoom and pan are reset because the new
        ' image replaces the old one.
        PictureBox1.Image = PicImage
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        DrawRatio = 1.0
        InitFlag = 2
        Xmove = 0
        Ymove = 0
        gr.Dispose()
        PictureBox1.Invalidate()
        Application.DoEvents()
    End Sub

    Private Sub ReDrawExe()
        '現在の描画パラメーターでイメージを再表示（表示倍率、移動は保つ）
        Dim gr As Graphics
        ' There is no image until the first InitDrawExe.
        If PictureBox1.Image Is Nothing Then Exit Sub
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        gr.Dispose()
        ' Unlike InitDrawExe, the current zoom and pan are kept by blitting with Xmove, Ymove and
        ' DrawRatio.
        BlitImage(Xmove, Ymove)
    End Sub

    Private Sub BlitImage(ByVal xm As Single, ByVal ym As Single)
        'イメージを表示倍率と移動量で画面に描く
        Dim gr As Graphics = PictureBox1.CreateGraphics
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, xm, ym, DrawRatio * PicImage.Width, DrawRatio * PicImage.Height)
        gr.Dispose()
        Application.DoEvents()
    End Sub
#End Region

End Class
