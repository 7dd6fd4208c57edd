' Shows a 3-D finite-element mesh with flow results, lets the user rotate, pan, zoom and select
' elements with the mouse, and sums pressure and shear over chosen boundary faces into a total
' force. Load reads the node results from the result file Fy, four values per node into Tfp plus
' shear when IncVisc is set, then sizes the window and makes the first drawing. Each later view
' change sets flags such as InitFlag, KparamChange, KindRot and KmouseDrag, then calls InitDrawExe
' or ReDrawExe. Both of those render into the bitmap PicImage through DrawExecute, which consumes
' the flags, rebuilds the projection when asked, paints the surfaces and records the view in a
' nine-slot view store (0 to 8) that Button6 replays. Wheel zoom and middle-button pan only
' rescale and shift PicImage on screen through DrawRatio, Xmove and Ymove; they do not redraw the
' model.
Option Strict Off
Option Explicit On

Public Class FL3DPos8

#Region "変数の定義"
    ''' <summary>
    ''' A bitmap pixel at x is shown at Xmove + DrawRatio·x. MouseWheel multiplies it by 1.1 or 0.9,
    ''' and InitDrawExe and ResizeEnd set it back to 1.
    ''' </summary>
    Dim DrawRatio As Single  '描画倍率
    ''' <summary>
    ''' DrawExecute only tests whether it is 0, which means recentre the model. TextInputAll
    ''' compares the text boxes with the old values only when it is above 0, and ResizeEnd does
    ''' nothing while it is 0 or less. InitDrawExe leaves it at 2 after every draw.
    ''' </summary>
    Dim InitFlag As Integer   '初期化フラグ(0:初期描画,1:オーバーレイ描画,2:描画)
    ''' <summary>
    ''' It is -1 only while Button6 redraws an older view, so DrawExecute does not write that view
    ''' back into the view store.
    ''' </summary>
    Dim Kbackward As Integer  '1段もどし処理フラグ
    Dim KdispBound As Integer '境界面表示フラグ
    Dim KdispTB As Integer    'タイトル、説明表示
    Dim KdrawOut As Integer   '外部面領域描画フラグ
    Dim KeyCtrl As Integer    'コントロールキー操作フラグ
    Dim KeyShift As Integer   'シフトキー操作フラグ
    ''' <summary>
    ''' Button7, Button8 and Shift-drags set it to 1. While it is 1, DrawExecute calls OuterReset
    ''' instead of rebuilding KSelem with InnerCheck2, and it skips the view store; every draw
    ''' clears it.
    ''' </summary>
    Dim KindRot As Integer    '回転処理中フラグ（回転処理中:1）
    ''' <summary>
    ''' 0 means no drag and 1 means the left button is down. Value 2 means a reversible frame is on
    ''' screen and must be drawn once more to erase it. A rectangle zoom draws with 1, so the stored
    ''' value tells Button6 to recentre.
    ''' </summary>
    Dim KmouseDrag As Integer '矩形フォーカス表示中フラグ
    ''' <summary>
    ''' 1 makes DrawExecute recompute Eyeh from HFactor and redo the projection, visibility and
    ''' sort. 2, set after a mouse rotation, redoes the projection but keeps Eyeh. Every draw resets
    ''' it to 0.
    ''' </summary>
    Dim KparamChange As Integer '描画パラメーターの変更フラグ
    ''' <summary>
    ''' Slot for the next stored view, from 0 to 8. Actions that create a new view increment it
    ''' before drawing, and DrawExecute clamps it to 8 by shifting older slots down.
    ''' </summary>
    Dim Nstore As Integer     '描画パラメーター記録
    Dim PicImage As Bitmap    '描画イメージ

    ''' <summary>
    ''' KdrawElem per store slot, dimensioned (8, Nelem) in Load. Only entries KE1 to KE2 of a slot
    ''' are written or read back.
    ''' </summary>
    Dim KdrawStore(,) As Integer  '記録済み要素の表示フラグ配列
    ''' <summary>
    ''' The 9-element store arrays (slots 0 to 8) are written together in DrawExecute and read
    ''' together in Button6.
    ''' </summary>
    Dim KE1Store(8) As Integer     '最初の拡大要素番号記録
    Dim KE2Store(8) As Integer     '最後の拡大要素番号記録
    Dim KMDragStore(8) As Integer  'マウスドラッグ状態記録
    Dim KpointBound() As Integer  '境界面領域
    Dim KpointTB() As Integer
    Dim KrearStore(8) As Integer   '奥の処理の指定記録
    Dim DistFStore(8) As Single    '視点とモデルの距離の倍率
    Dim HFactStore(8) As Single    '視点の高さ倍率
    ''' <summary>
    ''' Slots 1 to 20 receive the fourth Tfp value of each element node in OutForceCalc, and
    ''' JacobElem3S interpolates them into PG.
    ''' </summary>
    Dim PE(20) As Single        '全圧
    ''' <summary>
    ''' Indexed by itm, the running Gauss-point number of one face, so Ngaus² must not exceed 27;
    ''' ShearG follows the same rule.
    ''' </summary>
    Dim PG(27) As Double
    Dim ShearE(20) As Single    '要素境界での層せん断力
    Dim ShearG(27) As Single    '重心での層せん断力
    ''' <summary>
    ''' Indexed by node, sized to Npoint in Load, and filled from the fourth field of the second
    ''' result block in CfileInput1U.
    ''' </summary>
    Dim ShearSt() As Single   '層せん断力

    'マウス操作関連データー
    Dim Xm0 As Single         '各マウス操作の基準点座標
    Dim Ym0 As Single
    ''' <summary>
    ''' Xm1/Ym1 only change after a move of more than 5 pixels, so MouseUp commits Xm1 − Xm0 and a
    ''' shorter middle drag leaves Xmove unchanged.
    ''' </summary>
    Dim Xm1 As Single         '各マウス操作の移動点座標
    Dim Ym1 As Single
    ''' <summary>
    ''' Last accepted position of a left drag; MouseMove ignores events at this same point.
    ''' </summary>
    Dim Xmb As Single         '基準となるマウスのX座標
    Dim Ymb As Single         '基準となるマウスのY座標
    ''' <summary>
    ''' Anchor corner of the selection rectangle, set only by a press without Shift.
    ''' </summary>
    Dim Xmd, Ymd As Single    'ボタンを押した点（矩形の起点）
    Dim Xmove As Single       'ピクチャーの移動量
    Dim Ymove As Single
    ''' <summary>
    ''' Last selection rectangle in picture-box pixels, with Xmouse already sorted so that width and
    ''' height are not negative.
    ''' </summary>
    Dim XYfocus As Rectangle  'フォーカス矩形領域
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

    ''' <summary>
    ''' Selects every element, opens a new store slot and redraws from scratch. InitFlag 0 with
    ''' KmouseDrag 0 recentres the model and rebuilds its rotation from ZRotate 30.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '全要素描画ボタンのクリック時の処理
        KE1 = 1
        KE2 = Nelem

        Dim ke As Integer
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

    ''' <summary>
    ''' Redraws without recentring and with ZRotate 0. KparamChange is not set here, so the
    ''' projection and sort are redone only if ParamInp finds that the text boxes changed. The draw
    ''' goes into a new store slot.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '再描画ボタンのクリック時の処理
        InitFlag = 2
        ZRotate = 0.0#
        Nstore = Nstore + 1
        KmouseDrag = 0

        InitDrawExe()

    End Sub

    ''' <summary>
    ''' Nothing is redrawn here. DrawExecute rereads the text boxes through ParamInp, so TextDispAll
    ''' is what makes the defaults last. TextInputAll would see no difference once the fields
    ''' already hold the defaults, which is why the change flag is raised here when a factor really
    ''' changed.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '表示パラメーター標準値設定ボタンのクリック時の処理
        Dim keepv As Single
        keepv = DistFactor
        DistFactor = 3.0
        If keepv <> DistFactor Then
            KparamChange = 1
        End If

        keepv = HFactor
        HFactor = 2.0
        If keepv <> HFactor Then
            KparamChange = 1
        End If

        KnumSize = 8

        RadioButton2.Checked = True

        TextDispAll()

    End Sub

    ''' <summary>
    ''' Steps back one store slot. The drag flag comes from the slot being left and everything else
    ''' from the slot below it; with Nstore 3, slot 3 decides the redraw mode and slot 2 is
    ''' restored. A nonzero flag redraws from scratch with ZRotate 30; otherwise the model keeps its
    ''' current position. Kbackward stays -1 during InitDrawExe so the restored view is not stored
    ''' again.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '前の描画ボタンのクリック時の処理

        If Nstore <= 0 Then Return

        Kbackward = -1
        Dim Kdrag As Integer
        Kdrag = KMDragStore(Nstore)

        Nstore = Nstore - 1
        KE1 = KE1Store(Nstore)
        KE2 = KE2Store(Nstore)
        KrearTreat = KrearStore(Nstore)

        DistFactor = DistFStore(Nstore)
        HFactor = HFactStore(Nstore)
        ' ParamDisp must run before InitDrawExe, because DrawExecute reads the factors and the
        ' rear setting back from the controls.
        ParamDisp()

        Dim ke As Integer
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
        Kbackward = 0

    End Sub

    ''' <summary>
    ''' Toggles between two layouts. One fills the working area, with the picture box equal to the
    ''' client area minus 232 by 176 pixels; the other is a fixed 848×668 window with a 600×450
    ''' picture box. The drawing limits and the bitmap are rebuilt at the new size before drawing,
    ''' and KindRot 1 keeps this draw out of the view store.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        '標準・全画面切換ボタンのクリック時の処理

        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If

        OptFileOut()

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            'PictureBox1の大きさ設定
            PictureBox1.Size = New Size(ClientSize.Width - 232, ClientSize.Height - 176)
        Else
            SetDesktopBounds(0, 0, 848, 668)
            PictureBox1.Size = New Size(600, 450)
        End If

        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        ZRotate = 0.0#
        DrawAreaSet()
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()

    End Sub

    ''' <summary>
    ''' Returns to the start view: the model is recentred and its rotation rebuilt from ZRotate 30,
    ''' while the element range is kept. KindRot 1 means no store slot is written.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        'ホームボタン（初期座標に回転）のクリック時の処理

        ZRotate = 30.0
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        InitDrawExe()

    End Sub

    ''' <summary>
    ''' Show opens the cut dialog without blocking. When the dialog closes, the Activated handler
    ''' runs and rebuilds the view from scratch if KE3DCut(1) was set.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        '面切断設定ボタンのクリック時の処理

        Dim hE3DPlaneCut As New E3DPlaneCut
        AddHandler hE3DPlaneCut.FormClosed, AddressOf FL3DPos8_Activated   'Mono では閉じた後に Activated が起きない
        hE3DPlaneCut.Show()

    End Sub

#End Region

#Region "処理プロシジャー"

    ''' <summary>
    ''' Returns twice the signed area of the triangle (x1,y1), (x2,y2), (xb,yb). For the edge
    ''' (0,0)→(1,0), the point (0,1) gives -1 and (0,-1) gives +1, and 0 means the point lies on the
    ''' edge's line.
    ''' </summary>
    Private Sub AreaCalc(ByRef area As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, _
                         ByVal y2 As Single, ByVal xb As Single, ByVal yb As Single)
        'point3点の面積
        area = -x1 * y2 + y1 * x2 - x2 * yb + y2 * xb - xb * y1 + yb * x1

    End Sub

    ''' <summary>
    ''' With Mstat 0 the reader searches for the output header line; otherwise it searches for a
    ''' time-step line whose second field equals kset. After the search it reads two blocks of
    ''' exactly Npoint lines. Fields 1 to 4 of the first block go to Tfp and field 3 of the second
    ''' block goes to ShearSt. One line is skipped after the steady header and two after a time-step
    ''' line, with two more between the blocks. Reaching the end of the file before the marker calls
    ''' ResultFileError and returns with nothing read.
    ''' </summary>
    Private Sub CfileInput1U(ByVal kset As Integer, ByVal fxx As String)
        '流動解析計算結果ファイルから表示結果を読み込む（定常または非定常の場合）
        'kset:読み込む時間ステップ、fxx:ファイル名

        Dim stbf As String
        Dim ir, ip As Integer
        Dim buf1() As String

        Dim fstr As New System.IO.StreamReader(fxx)

        If Mstat = 0 Then
            Do
                stbf = fstr.ReadLine()
                If stbf Is Nothing Then ResultFileError(fstr, Me) : Exit Sub
            Loop Until stbf = "＊＊ 速度・圧力等の出力 ＊＊"

            stbf = fstr.ReadLine()
            For ir = 1 To Npoint
                ' Node ir owns Tfp slots 4·ir−3 to 4·ir; for ir 2 that is 5 to 8. OutForceCalc
                ' reads them back with the same layout.
                ip = 4 * ir - 3
                stbf = fstr.ReadLine()
                ' With Option Strict Off, each field is converted to a number on assignment. A
                ' non-numeric field raises a conversion error, and a line with too few fields
                ' raises an index error.
                buf1 = stbf.Split(", ")
                Tfp(ip) = buf1(1)
                Tfp(ip + 1) = buf1(2)
                Tfp(ip + 2) = buf1(3)
                Tfp(ip + 3) = buf1(4)
            Next ir

            stbf = fstr.ReadLine()
            stbf = fstr.ReadLine()
            For ir = 1 To Npoint
                stbf = fstr.ReadLine()
                buf1 = stbf.Split(", ")
                ShearSt(ir) = buf1(3)
            Next ir
        Else
            Do
                stbf = fstr.ReadLine()
                If stbf Is Nothing Then ResultFileError(fstr, Me) : Exit Sub
                buf1 = stbf.Split(", ")
            Loop Until buf1(0) = "＜時間メッシュ番号、時間＞" AndAlso CInt(buf1(1)) = kset

            stbf = fstr.ReadLine()
            stbf = fstr.ReadLine()
            For ir = 1 To Npoint
                ip = 4 * ir - 3
                stbf = fstr.ReadLine()
                buf1 = stbf.Split(", ")
                Tfp(ip) = buf1(1)
                Tfp(ip + 1) = buf1(2)
                Tfp(ip + 2) = buf1(3)
                Tfp(ip + 3) = buf1(4)
            Next ir

            stbf = fstr.ReadLine()
            stbf = fstr.ReadLine()
            For ir = 1 To Npoint
                stbf = fstr.ReadLine()
                buf1 = stbf.Split(", ")
                ShearSt(ir) = buf1(3)
            Next ir
        End If

        fstr.Close()

    End Sub

    ''' <summary>
    ''' Uses the same Tfp layout as CfileInput1U, but the values come from fields 2 to 5 after the
    ''' node-result header and one skipped line. ShearSt is not filled here.
    ''' </summary>
    Private Sub CfileInput2U(ByVal fxx As String)
        '流動解析計算結果ファイルから表示結果を読み込む（軸対象流動解析の場合）
        'fxx:ファイル名
        '
        Dim stbf As String
        Dim ir, ip As Integer

        Dim fstr As New System.IO.StreamReader(fxx)

        Do
            stbf = fstr.ReadLine()
            If stbf Is Nothing Then ResultFileError(fstr, Me) : Exit Sub
        Loop Until stbf = "＊＊ 節点の結果出力 ＊＊"

        stbf = fstr.ReadLine()
        For ir = 1 To Npoint
            ip = 4 * ir - 3
            stbf = fstr.ReadLine()
            Dim buf1() As String = stbf.Split(", ")
            Tfp(ip) = buf1(2)
            Tfp(ip + 1) = buf1(3)
            Tfp(ip + 2) = buf1(4)
            Tfp(ip + 3) = buf1(5)
        Next ir

        fstr.Close()

    End Sub

    ''' <summary>
    ''' Keeps a 40-pixel margin on each side; a 600×450 picture box gives x limits 40 to 560 and y
    ''' limits 40 to 410. It must run after the picture box is resized and before drawing.
    ''' </summary>
    Private Sub DrawAreaSet()
        '図形の描画範囲の設定

        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

    End Sub

    ''' <summary>
    ''' Renders into gr in a fixed order. It reads the control parameters, recentres and turns the
    ''' model when InitFlag is 0, and rebuilds the view coordinates, perspective, scale, visibility
    ''' and depth order when KparamChange is above 0. It then writes the axis ranges, paints the
    ''' surfaces and any green outer faces, and stores the view. Clearing KparamChange and KindRot
    ''' at the end makes each flag set by a caller act on one draw only.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        '図形表示の実行

        Dim stbf As String
        Dim ks, ke, ip As Integer
        Dim dp As Single
        Dim xl, yl, xdmax, ydmax, deyec As Single
        Dim fontOut As New Font("ＭＳ ゴシック", 10)
        Dim fBrush As System.Drawing.Brush = New SolidBrush(Color.Black)

        xl = gr.DpiX
        yl = gr.DpiY
        xdmax = Xupper - Xlower
        ydmax = Yupper - Ylower
        ParamInp()
        If KnumSize < 1 Then KnumSize = 8
        ' With the default size 8 this is 1.2·8 + 0.5 = 10.1.
        KnumSb = 1.2 * KnumSize + 0.5

        If InitFlag = 0 Then
            'モデルデータの初期化
            '最大参照長さRlenmax
            AxisCheck(KE1, KE2, dp)
            ' Rlenmax is taken from AxisCheck only while it is still 0. Zooms into element subsets
            ' therefore keep the first reference length, and Eyeh and Rlenmodel stay on the same
            ' scale.
            If Rlenmax = 0.0 Then Rlenmax = dp
            ' After a rectangle zoom KmouseDrag is 1, so the model keeps its centre and rotation.
            ' A draw with 0 recentres on the mid-range, for example AxisMin −2 and AxisMax 6 give
            ' a centre of 2.
            If KmouseDrag = 0 Then
                For ks = 1 To 3
                    CenterPos(ks) = 0.5 * (AxisMin(ks) + AxisMax(ks))
                Next ks
                '各節点の座標記録
                For ip = 1 To Npoint
                    Xmodel(ip) = Xdata(ip) - CenterPos(1)
                    Ymodel(ip) = Ydata(ip) - CenterPos(2)
                    Zmodel(ip) = Zdata(ip) - CenterPos(3)
                Next ip
                '視点の高さEyeh
                Eyeh = Rlenmax * HFactor

                ' The rotation is rebuilt from ZRotate alone and applied to the freshly centred
                ' coordinates, which discards earlier mouse rotations.
                TmatrixCalD(0.0, 0.0, ZRotate, TransMat)

                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            End If
        End If

        If KparamChange > 0 Then
            If KparamChange = 1 Then
                Eyeh = Rlenmax * HFactor
            End If
            '視点とモデルの中心までの距離Rlenmodel
            Rlenmodel = Rlenmax * DistFactor

            Call CoordiChange(Rlenmodel)
            '透視変換
            deyec = 0.8 * Rlenmax
            Call PerspecCalc(KE1, KE2, deyec, Xview, Yview, Zview, Xscreen, Yscreen)

            AxisCheck2(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            Call DrawScale(xl, yl, xdmax, ydmax, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

            ' KSelem is cleared and rebuilt through InnerCheck2 only on non-rotation draws;
            ' rotation draws skip the ReDim and call OuterReset.
            If KindRot = 0 Then
                ReDim KSelem(Nelem, 6)
                '内部判定
                Call InnerCheck2(KE1, KE2)
            Else
                Call OuterReset(KE1, KE2)
            End If

            ' The eye-side check and the surface sort run only when rear treatment (RadioButton2)
            ' is chosen.
            If KrearTreat > 0 Then
                '視線に対する内外判定
                Call EyeCheck(KE1, KE2)
                'SortExe
                Call SurfSort(KE1, KE2)
            End If
        End If

        stbf = "X座標 " & Str(AxisMin(1)) & "～" & Str(AxisMax(1))
        stbf = stbf & "    Y座標 " & Str(AxisMin(2)) & "～" & Str(AxisMax(2))
        stbf = stbf & "    Z座標 " & Str(AxisMin(3)) & "～" & Str(AxisMax(3))
        gr.DrawString(stbf, fontOut, fBrush, 10, 10)
        fontOut.Dispose()
        fBrush.Dispose()
        '要素別に表示
        SurfaceDraw(gr, KE1, KE2, 1)

        If KdrawOut > 0 Then DrawOutSurface(gr)

        ' Only ordinary draws are stored, not rotations and not Button6 replays. When Nstore has
        ' reached 9, slots 1 to 8 move down to 0 to 7, slot 0 is dropped, and the new view goes
        ' into slot 8.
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

        KparamChange = 0
        KindRot = 0
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' DrawReversibleFrame inverts screen pixels, so drawing the same rectangle a second time
    ''' restores them. MouseMove relies on this to erase the previous frame before drawing the next
    ''' one. The corners are sorted and converted to screen coordinates first.
    ''' </summary>
    Private Sub DrawFocusRect2()
        'マウスドラッグ矩形の表示

        Dim RRect As Rectangle
        Dim PStUL, PStLR As Point

        If Xmouse(1) <= Xmouse(2) Then
            PStUL.X = Xmouse(1)
            PStLR.X = Xmouse(2)
        Else
            PStUL.X = Xmouse(2)
            PStLR.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            PStUL.Y = Ymouse(1)
            PStLR.Y = Ymouse(2)
        Else
            PStUL.Y = Ymouse(2)
            PStLR.Y = Ymouse(1)
        End If
        PStUL = PictureBox1.PointToScreen(PStUL)
        PStLR = PictureBox1.PointToScreen(PStLR)
        'Drawing Focus Rectangle
        RRect.X = PStUL.X
        RRect.Y = PStUL.Y
        RRect.Width = PStLR.X - PStUL.X
        RRect.Height = PStLR.Y - PStUL.Y
        ControlPaint.DrawReversibleFrame(RRect, Color.DarkGray, FrameStyle.Dashed)

    End Sub

    ''' <summary>
    ''' Unlike DrawFocusRect2, this draws a plain dark-gray rectangle into gr, which stays until
    ''' that surface is cleared. It uses the same corner sorting.
    ''' </summary>
    Private Sub DrawFocusRect3(ByRef gr As Graphics, ByVal x1 As Single, ByVal x2 As Single, _
                               ByVal y1 As Single, ByVal y2 As Single)
        'マウスドラッグ矩形の表示（再表示固定）

        Dim RRect As Rectangle
        Dim PStUL, PStLR As Point

        If x1 <= x2 Then
            PStUL.X = x1
            PStLR.X = x2
        Else
            PStUL.X = x2
            PStLR.X = x1
        End If
        If y1 <= y2 Then
            PStUL.Y = y1
            PStLR.Y = y2
        Else
            PStUL.Y = y2
            PStLR.Y = y1
        End If
        'Drawing Focus Rectangle
        RRect.X = PStUL.X
        RRect.Y = PStUL.Y
        RRect.Width = PStLR.X - PStUL.X
        RRect.Height = PStLR.Y - PStUL.Y
        gr.DrawRectangle(Pens.DarkGray, RRect)

    End Sub


    ''' <summary>
    ''' Paints in green each of the first NSdraw surfaces in KEorder/KSorder whose KAppSide flag is
    ''' 1, the same flag OutForceCalc sums over. The green faces are drawn on top of the normal
    ''' surfaces, and each face has 8 outline points when KindElem is 0.
    ''' </summary>
    Private Sub DrawOutSurface(ByRef gr As Graphics)
        '外部面領域の描画

        Dim ke, ks, ip, inode, numpoint As Integer
        Dim xpos, ypos As Single

        If KindElem = 0 Then numpoint = 8

        For inode = 1 To NSdraw
            ke = KEorder(inode)
            ks = KSorder(inode)
            If KAppSide(ke, ks) = 1 Then
                If KindElem = 0 Then Call SurfaceSet(ke, ks, KsurfPoint)

                For ip = 1 To numpoint
                    ' ks is reused for node numbers once KAppSide and SurfaceSet have used it as
                    ' the face number; the next pass reloads it from KSorder.
                    ks = KsurfPoint(ip)
                    xpos = Xscreen(ks)
                    ypos = Yscreen(ks)
                    Call XYCalc(xpos, ypos)
                    Xdraw(ip) = xpos
                    Ydraw(ip) = ypos
                Next ip
                Call PaintExe(gr, numpoint, Color.Green, 1)
            End If
        Next inode

    End Sub

    ''' <summary>
    ''' Clears PicImage to white, renders it through DrawExecute, and resets zoom and pan to 1, 0,
    ''' 0. InitFlag 2 afterwards means the next draw does not recentre unless a caller sets 0 again.
    ''' </summary>
    Private Sub InitDrawExe()
        '各固定パラメーターの設定処理

        Dim gr As Graphics

        PictureBox1.Image = PicImage

        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)

        Call DrawExecute(gr)

        DrawRatio = 1.0
        InitFlag = 2
        Xmove = 0
        Ymove = 0
        gr.Dispose()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Interpolates XE, YE, ZE, PE and ShearE with Shape into slot numg of XG, YG, ZG, PG and
    ''' ShearG, summing over the nodes listed in knode (the first 8 when KindElem is 0). With ic
    ''' above 0 it also builds RJmat, whose rows sum Ds, Dt and Du times the coordinates. RinvJ is
    ''' then filled with the adjugate of RJmat.
    ''' </summary>
    Private Sub JacobElem3S(ByVal ic As Integer, ByVal ie As Integer, ByVal numg As Integer, _
                            ByRef dj As Double, ByVal knode() As Integer)
        'ic:初期設定の有無を表すフラグ、ie:要素番号
        'ヤコビアン（dj）の算出及び物理座標系（x,y,z）の情報をJacobiandSub処理
        'で使用できる状態にする処理

        '　　　ガウス点の物理座標系でのデカルト座標と座標系での情報を求める
        '　　　形状関数の微係数を計算する
        '　　　ヤコビアンの計算を行う

        Dim numpoint As Integer
        Dim inod, ik, ip As Integer
        Dim CxeN As Double

        If KindElem = 0 Then numpoint = 8
        '初期設定
        For ik = 1 To 3
            For ip = 1 To 3
                RinvJ(ik, ip) = 0.0#
                RJmat(ik, ip) = 0.0#
            Next ip
        Next ik
        XG(numg) = 0.0#
        YG(numg) = 0.0#
        ZG(numg) = 0.0#
        PG(numg) = 0.0#
        ShearG(numg) = 0.0#

        For inod = 1 To numpoint
            ip = knode(inod)
            XG(numg) = XG(numg) + XE(ip) * Shape(ip)
            YG(numg) = YG(numg) + YE(ip) * Shape(ip)
            ZG(numg) = ZG(numg) + ZE(ip) * Shape(ip)
            PG(numg) = PG(numg) + PE(ip) * Shape(ip)
            ShearG(numg) = ShearG(numg) + ShearE(ip) * Shape(ip)
        Next inod

        ' The only call shown with ic 1 is OutForceCalc's surface-point pass; the
        ' finite-difference points there go through JacobElem2S instead.
        If ic > 0 Then
            'ヤコビアン計算
            For inod = 1 To numpoint
                ip = knode(inod)
                For ik = 1 To 3
                    Select Case ik
                        Case 1
                            CxeN = XE(ip)
                        Case 2
                            CxeN = YE(ip)
                        Case 3
                            CxeN = ZE(ip)
                    End Select
                    RJmat(1, ik) = RJmat(1, ik) + Ds(ip) * CxeN
                    RJmat(2, ik) = RJmat(2, ik) + Dt(ip) * CxeN
                    RJmat(3, ik) = RJmat(3, ik) + Du(ip) * CxeN
                Next ik
            Next inod
            'J-逆行列の計算
            RinvJ(1, 1) = RJmat(2, 2) * RJmat(3, 3) - RJmat(2, 3) * RJmat(3, 2)
            RinvJ(1, 2) = RJmat(1, 3) * RJmat(3, 2) - RJmat(1, 2) * RJmat(3, 3)
            RinvJ(1, 3) = RJmat(1, 2) * RJmat(2, 3) - RJmat(1, 3) * RJmat(2, 2)
            RinvJ(2, 1) = RJmat(2, 3) * RJmat(3, 1) - RJmat(2, 1) * RJmat(3, 3)
            RinvJ(2, 2) = RJmat(1, 1) * RJmat(3, 3) - RJmat(1, 3) * RJmat(3, 1)
            RinvJ(2, 3) = RJmat(1, 3) * RJmat(2, 1) - RJmat(1, 1) * RJmat(2, 3)
            RinvJ(3, 1) = RJmat(2, 1) * RJmat(3, 2) - RJmat(2, 2) * RJmat(3, 1)
            RinvJ(3, 2) = RJmat(1, 2) * RJmat(3, 1) - RJmat(1, 1) * RJmat(3, 2)
            RinvJ(3, 3) = RJmat(1, 1) * RJmat(2, 2) - RJmat(1, 2) * RJmat(2, 1)
        End If

    End Sub

    ''' <summary>
    ''' Finds the face whose screen outline contains (xb, yb), testing faces from the end of
    ''' KEorder/KSorder back to the start so the latest match wins. The outline starts at its last
    ''' point, so the closing edge is tested too. A face is accepted only when AreaCalc is not
    ''' negative for all 8 edges, and ke and ks stay 0 when no face matches.
    ''' </summary>
    Private Sub MouseElemSearch(ByRef ke As Integer, ByRef ks As Integer, ByVal xb As Integer, ByVal yb As Integer)
        'クリックされた点を含む要素と面を求める

        Dim xe1, ye1 As Single
        Dim xe2, ye2 As Single
        Dim area As Single
        Dim ik, inod, k, jkj, inode, jk, numpoint As Integer

        If KindElem = 0 Then numpoint = 8

        ke = 0
        ks = 0

        For k = NSdraw To 1 Step -1
            jkj = KEorder(k)
            jk = KSorder(k)
            If KindElem = 0 Then Call SurfaceSet(jkj, jk, KsurfPoint)

            ik = 0
            '面内部に点が入っているかの判定
            inode = KsurfPoint(numpoint)
            xe2 = Xscreen(inode)
            ye2 = Yscreen(inode)
            Call XYCalc(xe2, ye2)
            For inod = 1 To numpoint
                xe1 = xe2
                ye1 = ye2
                inode = KsurfPoint(inod)
                xe2 = Xscreen(inode)
                ye2 = Yscreen(inode)
                Call XYCalc(xe2, ye2)

                AreaCalc(area, xe1, ye1, xe2, ye2, xb, yb)
                If area < 0.0# Then
                    ik = -1
                    Exit For
                End If
            Next inod
            '面の内部に点が見つかった場合
            If ik = 0 Then
                ke = jkj
                ks = jk
                Exit For
            End If
        Next k

    End Sub

    ''' <summary>
    ''' Sums the force over every face with KAppSide 1 and returns the face count in nface and the
    ''' x, y, z totals in force. For each face it copies the element's 20 node coordinates and
    ''' results into XE to PE, and SurfaceCond fills isx, kke and xiGaf. An Ngaus × Ngaus loop then
    ''' adds pressure·area along the unit normal and, when IncVisc is 1, shear·area along the
    ''' tangential velocity.
    ''' </summary>
    Private Sub OutForceCalc(ByRef nface As Integer, ByRef force() As Single)
        '全外部面に対して作用力を計算する処理

        Dim numpoint, nbsu As Integer
        Dim ke, ks, kv, kw, iw, ick, ipm, ipq, ihen, ip, inod, ic, itm, isu, inf, isx As Integer
        Dim XiGa, GamE, dj As Double
        Dim PTg, Fric As Single
        Dim Psurf(3), Pabove(3), Vrpf(3), VrpN(3) As Single
        Dim kke(8), knoc As Integer
        Dim xiGaf(3), XGf(2, 3) As Double
        Dim dxinv(2, 3), xcros(3), Vdy(3), xabs As Double

        If KindElem = 0 Then
            nbsu = 6
            numpoint = 20
        End If
        '初期設定
        nface = 0
        force(1) = 0.0#
        force(2) = 0.0#
        force(3) = 0.0#
        '要素単位の計算
        For ke = 1 To Nelem
            For ks = 1 To nbsu
                If KAppSide(ke, ks) = 1 Then
                    nface = nface + 1
                    For inod = 1 To numpoint
                        ip = NNelem(ke, inod)
                        XE(inod) = Xdata(ip)
                        YE(inod) = Ydata(ip)
                        ZE(inod) = Zdata(ip)
                        knoc = 4 * ip - 3
                        UE(inod) = Tfp(knoc)
                        VE(inod) = Tfp(knoc + 1)
                        WE(inod) = Tfp(knoc + 2)
                        PE(inod) = Tfp(knoc + 3)
                        ' ShearE is refreshed only when IncVisc is 1. Otherwise Fric is never
                        ' used, because the viscous block is skipped.
                        If IncVisc = 1 Then
                            ShearE(inod) = ShearSt(ip)
                        End If
                    Next inod
                    If KindElem = 0 Then Call SurfaceSet(ke, ks, KsurfPoint)

                    If KindElem = 0 Then Call SurfaceCond(ks, isx, kke, xiGaf)

                    If KindElem = 0 Then
                        ' kv and kw are the local axes that vary on the face and iw is the one
                        ' that does not: isx 1 gives 1, 2 fixed 3; isx 2 gives 1, 3 fixed 2; isx 3
                        ' gives 2, 3 fixed 1. xiGaf(iw) keeps the value SurfaceCond gave it.
                        Select Case isx
                            Case 1
                                kv = 1
                                kw = 2
                                iw = 3
                            Case 2
                                kv = 1
                                kw = 3
                                iw = 2
                            Case 3
                                kv = 2
                                kw = 3
                                iw = 1
                        End Select

                        itm = 0
                        '面要素内ガウスポイントループ
                        For inf = 1 To Ngaus
                            XiGa = PosGaus(inf)
                            For isu = 1 To Ngaus
                                xiGaf(kv) = XiGa
                                xiGaf(kw) = PosGaus(isu)
                                GamE = xiGaf(kw)
                                '面要素内ガウスポイントの物理座標系での座標、ヤコビアンdj、逆行列を
                                '求める
                                itm = itm + 1
                                ShapeFunc(1, xiGaf(1), xiGaf(2), xiGaf(3))
                                Call JacobElem3S(1, ke, itm, dj, kke)
                                'ヤコビアン(dj)の値
                                dj = 0.0#
                                For ick = 1 To 3
                                    dxinv(1, ick) = RinvJ(ick, iw)
                                    dj = dj + dxinv(1, ick) * dxinv(1, ick)
                                Next ick
                                dj = System.Math.Sqrt(dj) * WeightG(inf) * WeightG(isu)
                                '圧力による作用力
                                PTg = PG(itm) * dj
                                Fric = ShearG(itm) * dj
                                '面内法線ベクトルの計算
                                For ipm = 1 To 2
                                    For ipq = 1 To 2
                                        If ipq = 1 Then
                                            Select Case ipm
                                                Case 1
                                                    xiGaf(kv) = XiGa - 0.01
                                                Case 2
                                                    xiGaf(kv) = XiGa
                                                    xiGaf(kw) = GamE - 0.01
                                            End Select
                                        Else
                                            Select Case ipm
                                                Case 1
                                                    xiGaf(kv) = XiGa + 0.01
                                                Case 2
                                                    xiGaf(kw) = GamE + 0.01
                                            End Select
                                        End If
                                        'デカルト座標の計算
                                        ShapeFunc(1, xiGaf(1), xiGaf(2), xiGaf(3))
                                        Call JacobElem2S(0, ke, itm, dj, kke)
                                        XGf(ipq, 1) = XG(itm)
                                        XGf(ipq, 2) = YG(itm)
                                        XGf(ipq, 3) = ZG(itm)
                                    Next ipq
                                    For ihen = 1 To 3
                                        dxinv(ipm, ihen) = XGf(2, ihen) - XGf(1, ihen)
                                    Next ihen
                                Next ipm
                                'Vectorial product xcros(i) = a(i) x b(i)
                                xcros(1) = dxinv(1, 2) * dxinv(2, 3) - dxinv(1, 3) * dxinv(2, 2)
                                xcros(2) = dxinv(1, 3) * dxinv(2, 1) - dxinv(1, 1) * dxinv(2, 3)
                                xcros(3) = dxinv(1, 1) * dxinv(2, 2) - dxinv(1, 2) * dxinv(2, 1)

                                'at the case of x=1.0, a rectangular projection  add 2010.4.5
                                ic = 0
                                ' Assuming a mapping with positive Jacobian determinant, the kv×kw
                                ' cross product points along +iw for isx 1 and 3, so it is flipped
                                ' on faces where the fixed coordinate is negative. For isx 2 the
                                ' pair (1, 3) gives −axis 2, so the flip is on the positive face.
                                ' In local terms the normal then points away from the element
                                ' centre.
                                If isx = 2 Then
                                    If (xiGaf(2) > 0.0#) Then ic = 1
                                Else
                                    If (xiGaf(iw) < 0.0#) Then ic = 1
                                End If
                                If ic > 0 Then
                                    For ick = 1 To 3
                                        xcros(ick) = -xcros(ick)
                                    Next ick
                                End If

                                ' The pressure term adds PG·area along the unit normal; for
                                ' example, P·dA 2 with normal (0,0,1) adds 2 to force(3) only.
                                xabs = 0.0#
                                For ick = 1 To 3
                                    xabs = xabs + xcros(ick) * xcros(ick)
                                Next ick
                                xabs = System.Math.Sqrt(xabs)
                                For ick = 1 To 3
                                    xcros(ick) = xcros(ick) / xabs

                                    '全外部面の作用力
                                    force(ick) = force(ick) + PTg * xcros(ick)
                                Next ick
                                '粘性による作用力
                                If IncVisc = 1 Then
                                    ' The viscous part samples velocity just inside the element
                                    ' (see VelGet). It adds the tangential part of that velocity
                                    ' and puts it on a plane through the surface point. The unit
                                    ' direction of that tangential part, scaled by shear·area, is
                                    ' added to the force. If the tangential velocity is zero, the
                                    ' unit direction is undefined and nothing is added.
                                    Call VelGet(ke, ks, xiGaf, Vrpf)
                                    '表面直下速度（全体座標系）
                                    Psurf(1) = XG(itm)
                                    Psurf(2) = YG(itm)
                                    Psurf(3) = ZG(itm)
                                    '表面直上速度（全体座標系）
                                    Pabove(1) = XG(itm) + Vrpf(1)
                                    Pabove(2) = YG(itm) + Vrpf(2)
                                    Pabove(3) = ZG(itm) + Vrpf(3)
                                    VertPoint(xcros, Psurf, Pabove, VrpN)

                                    'Vertical velocity component（enkanVnb vector)
                                    For ick = 1 To 3
                                        Vdy(ick) = VrpN(ick) - Psurf(ick)
                                    Next ick
                                    'Vertical velocity absolute value (abdyrp)
                                    xabs = 0.0#
                                    For ick = 1 To 3
                                        xabs = xabs + Vdy(ick) * Vdy(ick)
                                    Next ick
                                    xabs = System.Math.Sqrt(xabs)
                                    '粘性によるトルク、作用力
                                    If xabs > 0.0# Then
                                    For ick = 1 To 3
                                        Vdy(ick) = Vdy(ick) / xabs
                                        force(ick) = force(ick) + Fric * Vdy(ick)
                                    Next ick
                                    End If
                                End If
                            Next isu
                        Next inf
                    End If
                End If
            Next ks
        Next ke

    End Sub

    ''' <summary>
    ''' Writes the factors and the rear setting to the controls; ParamInp does the reverse at the
    ''' start of each DrawExecute.
    ''' </summary>
    Private Sub ParamDisp()
        ' 画面上のパラメーターを表示処理

        TextDispAll()
        If KrearTreat = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' RadioButton1 gives KrearTreat 0 and any other state gives 1.
    ''' </summary>
    Private Sub ParamInp()
        '表示パラメーターの値をテキストボックスから読み込む処理

        TextInputAll()
        If RadioButton1.Checked = True Then
            KrearTreat = 0
        Else
            KrearTreat = 1
        End If

    End Sub

    ''' <summary>
    ''' Unlike InitDrawExe, this keeps DrawRatio, Xmove and Ymove: it re-renders PicImage and paints
    ''' it at the current zoom and pan.
    ''' </summary>
    Private Sub ReDrawExe()
        '現在の描画パラメーターでイメージを再表示

        Dim gr As Graphics
        Dim ihei2, iwid2 As Integer

        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)

        Call DrawExecute(gr)

        gr.Dispose()

        gr = PictureBox1.CreateGraphics
        iwid2 = DrawRatio * PicImage.Width
        ihei2 = DrawRatio * PicImage.Height

        gr.Clear(Color.White)
        'イメージの描画
        gr.DrawImage(PicImage, Xmove, Ymove, iwid2, ihei2)

        gr.Dispose()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Str puts a leading space before non-negative numbers and LTrim removes it, so 3 is shown as
    ''' "3".
    ''' </summary>
    Private Sub TextDispAll()
        'テキストボックス表示処理

        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))

    End Sub

    ''' <summary>
    ''' Val reads the leading number, so "2.5x" gives 2.5 and "abc" gives 0. At InitFlag above 0 the
    ''' old values are kept and KparamChange becomes 1 as soon as either factor differs. At InitFlag
    ''' 0 nothing is compared; each caller shown that draws at that level sets KparamChange itself.
    ''' </summary>
    Private Sub TextInputAll()
        'テキストボックスからの値の読み込み処理

        Dim ks As Integer
        Dim jvalue As Single
        Dim itest(2) As Single

        If InitFlag > 0 Then
            itest(1) = DistFactor
            itest(2) = HFactor
        End If

        DistFactor = Val(TextBox1.Text)
        HFactor = Val(TextBox2.Text)

        If InitFlag > 0 Then
            For ks = 1 To 2
                Select Case ks
                    Case 1
                        jvalue = DistFactor
                    Case 2
                        jvalue = HFactor
                End Select

                If jvalue <> itest(ks) Then
                    KparamChange = 1
                    Exit Sub
                End If
            Next ks
        End If

    End Sub

    ''' <summary>
    ''' Moves the face coordinate inward to ±0.9 by face j: 1 sets axis 3 to +0.9, 2 sets axis 3 to
    ''' −0.9, 3 sets axis 2 to −0.9, 4 sets axis 2 to +0.9, 5 sets axis 1 to +0.9 and 6 sets axis 1
    ''' to −0.9. It then reads UG, VG and WG at slot 0 after JacobElem. For example, j 1 with (0.3,
    ''' −0.5, 1) samples (0.3, −0.5, 0.9). Only the copy GPw is changed.
    ''' </summary>
    Private Sub VelGet(ByVal ie As Integer, ByVal j As Integer, ByVal gpos() As Double, _
                       ByRef vbuf() As Single)
        '要素表面に接するガウスポイントの局所座標と要素番号を与え、
        '物理座標系での値に変換を行った速度値を求める
        '先の要素で計算済みの境界面流速を用いる
        '局所座標でV.Tを用いるため関数化を行った

        Dim numgp, ihen As Integer
        Dim dj As Double
        Dim GPw(3) As Double

        numgp = 0

        For ihen = 1 To 3
            GPw(ihen) = gpos(ihen)
        Next ihen


        If KindElem = 0 Then
            Select Case j
                Case 1
                    GPw(3) = 0.9#
                Case 2
                    GPw(3) = -0.9#
                Case 3
                    GPw(2) = -0.9#
                Case 4
                    GPw(2) = 0.9#
                Case 5
                    GPw(1) = 0.9#
                Case 6
                    GPw(1) = -0.9#
            End Select
            ShapeFunc(1, GPw(1), GPw(2), GPw(3))

        End If

        Call JacobElem(ie, 1, numgp, dj)

        vbuf(1) = UG(0)
        vbuf(2) = VG(0)
        vbuf(3) = WG(0)

    End Sub

    Private Sub VertPoint(ByVal snbuf() As Double, ByVal abuf() As Single, _
                          ByVal vabuf() As Single, ByRef vpbuf() As Single)
        'snbuf:面の法線ベクトル、abuf:点Aの座標、vabuf:点Vpの座標
        'vpbuf:垂線の足点Q座標
        '点Vpから面SURに下した垂線の足Qの値を求める

        Dim ihen As Integer
        Dim sumA, sumq As Single

        ' snbuf must be unit length. sumq is then the signed distance of vabuf from the plane
        ' through abuf with normal snbuf, and vpbuf = vabuf − sumq·snbuf on either side. Example:
        ' n=(0,0,1), A=(0,0,0), V=(1,2,3) give sumq=3 and vpbuf=(1,2,0); V=(1,2,-3) gives the same.
        sumA = 0.0#
        For ihen = 1 To 3
            sumA = sumA - snbuf(ihen) * abuf(ihen)
        Next ihen

        sumq = 0.0#
        For ihen = 1 To 3
            sumq = sumq + snbuf(ihen) * vabuf(ihen)
        Next ihen
        sumq = sumq + sumA

        For ihen = 1 To 3
            vpbuf(ihen) = vabuf(ihen) - sumq * snbuf(ihen)
        Next ihen

        sumq = 0.0#
        For ihen = 1 To 3
            sumq = sumq + snbuf(ihen) * vpbuf(ihen)
        Next ihen
        sumq = sumq + sumA

    End Sub

    ''' <summary>
    ''' Shift plus left starts a rotation stroke at the press point. Left alone anchors a rectangle
    ''' at Xmd, Ymd and sets KmouseDrag 1, and the middle button records the pan start. The bounds
    ''' checks are strict, so presses at x or y of 0 or at the full width or height are ignored.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                      Handles PictureBox1.MouseDown
        '図形描画範囲上でマウスボタンを押すイベントを処理

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If KeyShift > 0 Then
                    'マウスの移動経路の記録
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmb
                        Ymouse(1) = Ymb
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                Else
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        '選択表示処理の初期座標記録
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

            Case Windows.Forms.MouseButtons.Middle
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    '移動処理の初期座標記録
                    Xm0 = e.X
                    Ym0 = e.Y
                    Xm1 = e.X
                    Ym1 = e.Y
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Windows Forms sends MouseWheel to the focused control, so giving the picture box focus on
    ''' entry lets the wheel zoom without a click.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
                      Handles PictureBox1.MouseEnter
        'マウスカーソルが画面に入った時の処理

        PictureBox1.Select()

    End Sub

    ''' <summary>
    ''' Shift plus left only tracks the stroke's end point; nothing is drawn until MouseUp. Left
    ''' alone erases the previous frame when KmouseDrag is 2, stores the sorted rectangle, draws the
    ''' new frame and leaves KmouseDrag at 2. Middle previews the pan by painting PicImage shifted
    ''' by the distance from the press.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
             Handles PictureBox1.MouseMove
        'マウス移動イベントの処理

        Dim iwork As Integer

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                End If
            Else
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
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
                        If Xmouse(1) > Xmouse(2) Then
                            iwork = Xmouse(1)
                            Xmouse(1) = Xmouse(2)
                            Xmouse(2) = iwork
                        End If
                        If Ymouse(1) > Ymouse(2) Then
                            iwork = Ymouse(1)
                            Ymouse(1) = Ymouse(2)
                            Ymouse(2) = iwork
                        End If
                        XYfocus.X = Xmouse(1)
                        XYfocus.Y = Ymouse(1)
                        XYfocus.Width = Xmouse(2) - Xmouse(1)
                        XYfocus.Height = Ymouse(2) - Ymouse(1)

                        DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            '図形表示を移動する目安のピクセル数
            iwork = 5
            ' Moves of 5 pixels or less from the press point, or from the last painted point, do
            ' not repaint.
            If Math.Abs(e.X - Xm0) > iwork Or Math.Abs(e.Y - Ym0) > iwork Then
                If Math.Abs(e.X - Xm1) > iwork Or Math.Abs(e.Y - Ym1) > iwork Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        '図形を移動
                        Dim Xmove1, Ymove1 As Single
                        Dim iwid2, ihei2 As Integer
                        Dim gr As Graphics

                        Xm1 = e.X
                        Ym1 = e.Y
                        Xmove1 = Xmove + Xm1 - Xm0
                        Ymove1 = Ymove + Ym1 - Ym0

                        gr = PictureBox1.CreateGraphics
                        iwid2 = DrawRatio * PicImage.Width
                        ihei2 = DrawRatio * PicImage.Height

                        gr.Clear(Color.White)
                        'イメージの描画
                        gr.DrawImage(PicImage, Xmove1, Ymove1, iwid2, ihei2)

                        gr.Dispose()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finishes a drag. A Shift plus left stroke rotates the model, and a plain left drag either
    ''' computes the outer-face force (with Ctrl) or zooms into the framed elements after a
    ''' confirmation. A middle drag commits the pan. gr is disposed on both exit paths.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                      Handles PictureBox1.MouseUp
        'マウスボタンを離した時のイベントを処理

        Dim stbf As String
        Dim xup1, xup2 As Single   '回転角計算用の作業変数
        Dim yup1, yup2 As Single
        Dim Zangle, DispMat(4, 4) As Single
        Dim ibuf, KrotQuad As Integer
        Dim gr As Graphics
        Dim kEset1, ke, kE1b, kE2b As Integer
        Dim iwid2, ihei2 As Integer
        Dim jnf, inum As Integer
        Dim xsum As Single
        Dim hnforce(3) As Single
        Dim dsuml As Single


        gr = PictureBox1.CreateGraphics

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                KindRot = 1
                InitFlag = 2
                iwid2 = Xmouse(2) - Xmouse(1)
                ihei2 = Ymouse(2) - Ymouse(1)
                'クリック又はドラッグの判定基準値
                If Math.Abs(iwid2) > 50 Or Math.Abs(ihei2) > 50 Then
                    xup1 = 0.2 * PictureBox1.Width
                    xup2 = 0.8 * PictureBox1.Width
                    yup1 = 0.2 * PictureBox1.Height
                    yup2 = 0.8 * PictureBox1.Height
                    ' A stroke that stays inside the top or bottom fifth turns about z by 3 per 50
                    ' pixels of horizontal travel, so 100 pixels right gives Zangle 6 and left
                    ' gives −6. A stroke in the left or right fifth passes 3·dy/50 as the first
                    ' TmatrixCalD angle. ModelTrans applies each step to the current coordinates,
                    ' so rotations add up.
                    If (Ymouse(1) < yup1 And Ymouse(2) < yup1) Or (Ymouse(1) > yup2 And Ymouse(2) > yup2) Then
                        Zangle = 3.0 * iwid2 / 50.0
                        Call TmatrixCalD(0.0, 0.0, Zangle, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    ElseIf (Xmouse(1) < xup1 And Xmouse(2) < xup1) Or (Xmouse(1) > xup2 And Xmouse(2) > xup2) Then
                        Call TmatrixCalD(3.0 * ihei2 / 50.0, 0.0#, 0.0#, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                    Else
                        ' xsum is twice the drag midpoint x. Comparing it with the width, and the
                        ' y sum with the height, picks the quadrant: 1 upper right, 2 upper left,
                        ' 3 lower left, 4 lower right.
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

                        ' EyeAngle is the eye elevation in degrees; with HFactor 2 and DistFactor
                        ' 3 it is atan(2/3) ≈ 33.7. The Zangle turn is wrapped between a tilt of
                        ' 90 − EyeAngle and the opposite tilt, and the product is applied once.
                        If KrotQuad > 0 Then
                            EyeAngle = System.Math.Atan(Eyeh / Rlenmodel) * 180.0 / 3.141593!
                            'モデルデータの３次元表示用軸座標変換 2回目の回転（y軸回り）
                            Call TmatrixCalE(90.0# - EyeAngle, 0.0#, 0.0#, TransMat)
                            'モデルデータの3次元表示用座標変換 1回目の回転（z軸回り）
                            Call TmatrixCalD(0.0#, 0.0#, Zangle, DispMat)
                            'モデルデータの3次元表示用座標変換
                            Call TmatMulti(TransMat, DispMat)
                            'モデルデータの3次元表示用座標変換 2回目の回転（y軸回り）
                            Call TmatrixCalE(EyeAngle - 90.0#, 0.0#, 0.0#, TransMat)
                            'モデルデータの3次元表示用座標変換
                            Call TmatMulti(DispMat, TransMat)

                            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        End If
                    End If

                    ' The stroke's end becomes the start of the next stroke.
                    KparamChange = 2
                    InitDrawExe()
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                kEset1 = 0
                KindRot = 0

                Call DrawFocusRect(gr)

                xup1 = Xmouse(1)
                yup1 = Ymouse(1)
                xup2 = Xmouse(2)
                yup2 = Ymouse(2)

                ' Maps the frame from zoomed and panned picture-box pixels back to bitmap pixels;
                ' for example, Xmove −10, DrawRatio 1.1 and x 100 give 100.
                Xmouse(1) = (xup1 - Xmove) / DrawRatio
                Ymouse(1) = (yup1 - Ymove) / DrawRatio
                Xmouse(2) = (xup2 - Xmove) / DrawRatio
                Ymouse(2) = (yup2 - Ymove) / DrawRatio

                Call MouseCalc()

                kE1b = KE1
                kE2b = KE2
                ' Saves the current KdrawElem range so that a zoom which finds no elements can put
                ' it back.
                Dim Kdsave() As Integer
                ReDim Kdsave(Nelem)

                For ke = kE1b To kE2b
                    Kdsave(ke) = KdrawElem(ke)
                Next ke

                ' Needs a real drag (KmouseDrag 2) and a confirmation. If ElemSearch3 returns jnf
                ' 0, the green overlay is switched off and the handler returns. Otherwise
                ' OutForceCalc sums the forces and the text lists the face count, the components
                ' and the magnitude; for example, (3, 4, 0) gives 5. ReDrawExe then shows the
                ' green faces at the current zoom.
                If KeyCtrl > 0 And KmouseDrag > 1 Then
                    '外部面領域作用力の計算表示
                    '---表示する境界領域の設定の成否

                    stbf = "外部面領域の設定はＯＫですか？"
                    ibuf = MsgBox(stbf, MsgBoxStyle.YesNo, "領域の設定")
                    If ibuf = vbYes Then
                        Call ElemSearch3(jnf)

                        If jnf = 0 Then
                            stbf = "外部面が入っていません！"
                            MsgBox(stbf, MsgBoxStyle.OkOnly, "操作エラー")

                            KdrawOut = 0
                            Label8.Text = ""
                            gr.Dispose()
                            Exit Sub
                        End If
                        KdrawOut = 1

                        Call OutForceCalc(inum, hnforce)

                        stbf = "外郭面の数＝" & Str(inum) & vbCrLf
                        stbf = stbf & "X方向の作用力" & Str(hnforce(1)) & vbCrLf
                        stbf = stbf & "Y方向の作用力" & Str(hnforce(2)) & vbCrLf
                        stbf = stbf & "Z方向の作用力" & Str(hnforce(3))
                        dsuml = System.Math.Sqrt(hnforce(1) ^ 2 + hnforce(2) ^ 2 + hnforce(3) ^ 2)
                        stbf = stbf & vbCrLf & "合成力" & Str(dsuml)
                        Label8.Text = stbf

                        Call ReDrawExe()
                    End If
                    KeyCtrl = 0
                ElseIf KeyCtrl = 0 And KmouseDrag > 1 Then
                    stbf = "選択領域を拡大しますか？"
                    ibuf = MsgBox(stbf, MsgBoxStyle.YesNo, "画像の拡大")

                    If ibuf = vbYes Then
                        Call ElemSearch(KE1, KE2)

                        If KE1 < 1 Then
                            stbf = "拡大する要素がありません！"
                            MsgBox(stbf, MsgBoxStyle.OkOnly, "操作エラー")
                            KE1 = kE1b
                            KE2 = kE2b
                            For ke = kE1b To kE2b
                                KdrawElem(ke) = Kdsave(ke)
                            Next ke
                        Else
                            kEset1 = 1
                        End If

                    End If

                    If kEset1 = 0 Then
                        Call ReDrawExe()
                    Else
                        'ストア値に１段ずらし値を代入

                        Nstore = Nstore + 1

                        KmouseDrag = 1
                        InitFlag = 0
                        KparamChange = 1

                        PicImage.Dispose()
                        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                        InitDrawExe()
                    End If
                    ' Cleared in both cases, after InitDrawExe has already stored the value 1 for
                    ' the zoom.
                    KmouseDrag = 0
                End If
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            KindRot = 0
            'イメージの移動処理
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If

        gr.Dispose()

    End Sub

    ''' <summary>
    ''' Each wheel event multiplies DrawRatio by 1.1 or 0.9 and moves the offset so the bitmap pixel
    ''' under the cursor stays where it is. For example, with Xmove 0, DrawRatio 1 and the cursor at
    ''' 100, zooming in gives Xmove −10, and bitmap x 100 lands at −10 + 1.1·100 = 100.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                      Handles PictureBox1.MouseWheel
        '図形の拡大・縮小処理及び各種パラメーターの数値表示を行う

        If e.Delta = 0 Then Exit Sub
        Dim iwid2, ihei2 As Integer
        Dim Xwork, Ywork As Integer

        Dim gr As Graphics

        Xwork = e.X - Xmove
        Ywork = e.Y - Ymove
        gr = PictureBox1.CreateGraphics()

        Dim DrRatio As Single
        If e.Delta > 0 Then
            DrRatio = 1.1
        Else
            DrRatio = 0.9
        End If

        DrawRatio = DrRatio * DrawRatio

        Xmove = e.X - DrRatio * Xwork
        Ymove = e.Y - DrRatio * Ywork
        iwid2 = DrawRatio * PicImage.Width
        ihei2 = DrawRatio * PicImage.Height

        gr.Clear(Color.White)
        'イメージの描画
        gr.DrawImage(PicImage, Xmove, Ymove, iwid2, ihei2)

        gr.Dispose()

    End Sub

    ''' <summary>
    ''' Prints the title, the two factors and the force text from Label8, then PictureBox1.Image
    ''' scaled into 600×450 at (20, 200), whatever the on-screen zoom and pan.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
                        Handles PrintDocument1.PrintPage
        '印刷処理

        Dim gr As Graphics = e.Graphics
        Dim stbf As String

        Dim fontOut As New Font("ＭＳ ゴシック", 12)
        Dim fontP As New Font("ＭＳ ゴシック", 10)
        Dim fBrush As System.Drawing.Brush
        fBrush = New SolidBrush(Color.Black)

        'タイトル表示
        gr.DrawString(Title, fontOut, fBrush, 20, 20)

        stbf = "    視点とモデルの距離倍率＝"
        stbf = stbf & Str(DistFactor)
        gr.DrawString(stbf, fontP, fBrush, 20, 40)
        stbf = "    視点の高さ倍率＝"
        stbf = stbf & Str(HFactor)
        gr.DrawString(stbf, fontP, fBrush, 20, 60)

        'マウスドラッグで囲まれた領域内の説明
        gr.DrawString(Label8.Text, fontOut, System.Drawing.Brushes.Green, 20, 100)

        gr.DrawImage(PictureBox1.Image, 20, 200, 600, 450)


    End Sub

    ''' <summary>
    ''' Takes effect at the next draw, where ParamInp reads the radio buttons again.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        'なしボタンのクリック時の処理

        KrearTreat = 0

    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        'ありボタンのクリック時の処理

        KrearTreat = 1

    End Sub

    ''' <summary>
    ''' When the form is activated it redraws only if something changed. A finished plane cut
    ''' rebuilds the view from scratch, while KmouseDchange or KDrawDatMod give a redraw in place
    ''' with ZRotate 0. Each redraw opens a new store slot.
    ''' </summary>
    Private Sub FL3DPos8_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        '表示処理

        If KE3DCut(1) = 0 Then
            'マウスドラッグがある場合、又は外部の形状データの所要変更があれば、初期化を行って再描画
            If KmouseDchange = 0 And KDrawDatMod = 0 Then Exit Sub

            ' With no pending change the event returns.
            InitFlag = 2
            ZRotate = 0.0#

            KDrawDatMod = 0

        Else
            ' A finished plane cut forces a full recentre at 30°, and clearing KE3DCut(1) keeps it
            ' from repeating.
            InitFlag = 0
            ZRotate = 30.0
            KparamChange = 1

            KE3DCut(1) = 0
        End If

        Nstore = Nstore + 1

        KmouseDrag = 0
        InitDrawExe()

    End Sub

    ''' <summary>
    ''' Shift and Ctrl are latched from the modifier state of any key press.
    ''' </summary>
    Private Sub FL3DPos8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                 Handles Me.KeyDown
        'キーの押し下げイベントの処理

        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            KeyShift = 1
        End If
        If (e.Modifiers And Keys.Control) = Keys.Control Then
            KeyCtrl = 1
        End If

    End Sub

    ''' <summary>
    ''' Escape (character 27) clears a mouse-picked element, if any, and redraws at the current zoom
    ''' and pan.
    ''' </summary>
    Private Sub FL3DPos8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                  Handles Me.KeyPress
        'キーをプレスされた時のイベントの処理

        If e.KeyChar = ChrW(27) And KmouseElem > 0 Then
            KmouseElem = 0
            ReDrawExe()
        End If

    End Sub

    ''' <summary>
    ''' Any key release clears both latches, not only a release of Shift or Ctrl.
    ''' </summary>
    Private Sub FL3DPos8_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                              Handles Me.KeyUp
        'キーの跳ね上げイベントの処理

        KeyShift = 0
        KeyCtrl = 0

    End Sub

    ''' <summary>
    ''' Tfp (four slots per node), ShearSt and KAppSide are sized before OutSideCheck and the result
    ''' file read. The picture box is sized before DrawAreaSet and the bitmap. ParamDisp writes the
    ''' factors before the first draw reads them back. A DistFactor of 0 counts as unset and is
    ''' replaced by 3 and 2, and IncVisc 0 selects CfileInput2U while any other value reads step
    ''' Ktime with CfileInput1U.
    ''' </summary>
    Private Sub FL3DPos8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '立体図形表示

        ReDim Xmouse(2)
        ReDim Ymouse(2)

        ReDim ShearSt(Npoint)
        ReDim Tfp(4 * Npoint)
        '  重複要素を用いる場合の外部境界面
        ReDim KAppSide(Nelem, 6)


        '  各外部境界面
        Call OutSideCheck()

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            'PictureBox1の大きさ設定
            PictureBox1.Size = New Size(ClientSize.Width - 232, ClientSize.Height - 176)
        Else
            SetDesktopBounds(0, 0, 848, 668)
            PictureBox1.Size = New Size(600, 450)
        End If

        Call GausSetStd()

        '流動計算結果の場合の流速、ガス、液体の体積率データの入力
        Label1.Text = Title
        Label8.Text = ""

        If DistFactor = 0.0# Then
            DistFactor = 3.0
            HFactor = 2.0
        End If

        If IncVisc = 0 Then
            Call CfileInput2U(Fy)
        Else
            Call CfileInput1U(Ktime, Fy)
        End If

        Call ParamDisp()

        'ストア及び境界表面用配列の作成
        ReDim KdrawStore(8, Nelem)

        Nstore = 0
        '初期化フラグ
        KmouseDchange = 1
        KmouseElem = 0
        KmouseSurf = 0
        '矩形表示フラグ
        KmouseDrag = 0

        ' These values make the first draw recentre the model and rebuild all screen data; with
        ' Nstore 0 the view goes into slot 0.
        InitFlag = 0
        KparamChange = 1
        KindRot = 0

        ZRotate = 30.0

        DrawAreaSet()

        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        InitDrawExe()

    End Sub

    ''' <summary>
    ''' Ignored until the first draw has raised InitFlag above 0. The window is held to at least
    ''' 848×668 and the picture box keeps the 232×176 margins. A new bitmap is drawn as in
    ''' InitDrawExe but with KparamChange 1, so the projection is rebuilt, and zoom and pan reset to
    ''' 1, 0, 0.
    ''' </summary>
    Private Sub FL3DPos8_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) _
                        Handles Me.ResizeEnd
        'フォームサイズの変更終了時の処理

        If InitFlag <= 0 Then Exit Sub

        If Me.Width < 848 Then Me.Width = 848
        If Me.Height < 668 Then Me.Height = 668

        PictureBox1.Size = New Size(ClientSize.Width - 232, ClientSize.Height - 176)
        InitFlag = 2
        KparamChange = 1
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)

        DrawAreaSet()

        gr.Clear(Color.White)

        Call DrawExecute(gr)

        DrawRatio = 1.0
        Xmove = 0
        Ymove = 0
        gr.Dispose()

    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        '操作説明ボタンをクリックした時の処理

        Dim hMouseShift As New MouseShift
        hMouseShift.Show()

    End Sub

#End Region

End Class
