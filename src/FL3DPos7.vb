' Shows a 3D element model with velocity arrows for one time mesh of a velocity file, drawn in
' perspective into a bitmap shown in PictureBox1, and also offers printing, stepping through time
' meshes, a timed slideshow and saving frames as JPEG files. Load reads the chosen time mesh into
' Tfp, sets defaults and calls InitDrawExe, which calls DrawExecute to read the text boxes,
' rebuild the model and arrow-tip coordinates, project them, draw them, and record the view in a
' history of up to nine slots. The shared flags InitFlag, KparamChange, KindRot, KmouseDrag and
' Kbackward decide which stages DrawExecute repeats, so each handler sets them before it redraws.
' DrawExecute2 redraws only the arrows for slides and reuses the centre, scale and accumulated
' rotation left by DrawExecute.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Printing

Public Class FL3DPos7
    ''' <summary>
    ''' The bitmap that InitDrawExe and the slide handlers assign to PictureBox1.Image; a new one is
    ''' created whenever the picture box size changes, so drawing code goes through
    ''' PictureBox1.Image.
    ''' </summary>
    Dim PicImage As Bitmap                  '表示用Bitmap
    Dim Fx As String                        'ファイル名
    Dim LabBuf As String                    'ラベル表示用

    ''' <summary>
    ''' DrawExecute redoes axis ranges, centring, arrow tips and the initial rotation only while
    ''' this is 0. InitDrawExe sets it to 2 after each draw, and TextInputAll and Button5 drop it
    ''' back to 0 when DispFactor changes.
    ''' </summary>
    Dim InitFlag As Integer                 'Form_Load時の初期設定済フラグ（0:未設定、2:設定済）
    ''' <summary>
    ''' While this is -1 (set only by Button6), DrawExecute skips writing the history, so replaying
    ''' a stored view does not record itself again.
    ''' </summary>
    Dim Kbackward As Integer                '戻り処理フラグ（0:未実行、-1:実行中）
    Dim KeyShift As Integer                 'Shiftキーの操作フラグ（0:未操作、1:操作中）
    Dim KfileOK As Integer                  'FileDialogののOKフラグ（0:未実行、1:OK終了）
    Dim KindRot As Integer                  '回転を指示する場合の指定モード（0:未実行－鉛直方向軸の回転、1:全方向を対象）
    Dim KmouseDrag As Integer               'マウスドラッグの状態フラグ（0:未動作，1:マウスDown、2:マウスMove中）
    ''' <summary>
    ''' With 1, DrawExecute recomputes the eye height and the whole projection chain; with 2 (after
    ''' a mouse rotation) it recomputes the projection but keeps Eyeh. DrawExecute resets it to 0
    ''' after drawing.
    ''' </summary>
    Dim KparamChange As Integer             '外部パラメータの変更フラグ（0:未実行,1:変更あり,2:回転あり）
    Dim LineWidth As Integer                '線幅
    ''' <summary>
    ''' Index of the current history slot (0 to 8) in the Store arrays; handlers increment it before
    ''' a draw that should take a new slot.
    ''' </summary>
    Dim Nstore As Integer                   '表示項目の保存件数
    Dim Carrow As Single                    '矢印の大きさ係数
    Dim DispFactor As Single                '表示長さ係数
    ''' <summary>
    ''' Taken from the first DispScale2 result only while it is still 0, so the arrow scale stays
    ''' tied to the first view and does not change when a zoom narrows the axis ranges.
    ''' </summary>
    Dim DispmagStd As Single                '表示長さ最大値（係数１.0と対応）
    Dim DispRatio As Single                 '表示比率（座標範囲に対する最大ベクトル長さの比）
    ''' <summary>
    ''' Time value of the last header line passed by CfileInp2SU; it is printed beside the maximum
    ''' speed.
    ''' </summary>
    Dim TimeAnal As Single
    ''' <summary>
    ''' Seconds to wait between slideshow frames, read from TextBox7.
    ''' </summary>
    Dim TimeWait As Single

    Dim Xmb As Single                       'ドラッグ中のマウス座標（X成分）
    Dim Ymb As Single                       'ドラッグ中のマウス座標（Y成分）
    ''' <summary>
    ''' Anchor corner of the zoom rectangle; MouseMove rebuilds the rectangle from this point on
    ''' every move.
    ''' </summary>
    Dim Xmd, Ymd As Single                  'ボタンを押した点（拡大矩形の起点）
    Dim XYfocus As Rectangle                'ドラッグ中の四辺の座標
    ''' <summary>
    ''' The Store arrays, indexed 0 to 8, together hold one history entry per slot; DrawExecute
    ''' writes slot Nstore and Button6 reads the previous slot back.
    ''' </summary>
    Dim KcomStore(8) As Integer             '共通辺処理の選択を保存する配列（0:なし、1:あり）
    Dim KdrawStore(,) As Integer            '要素の選択を保存する２次配列（0:なし、1:あり）
    Dim KE1Store(8) As Integer              '要素Noの最小値を保存する配列
    Dim KE2Store(8) As Integer              '要素Noの最大値を保存する配列
    Dim KMDragStore(8) As Integer           'マウスドラッグのモード（0:なし、1:拡大）
    Dim KrearStore(8) As Integer            '後来判定の有無を保存する配列（0:なし、1:あり）
    Dim LineWStore(8) As Integer            '線幅を保存する配列
    Dim CarrStore(8) As Single              '矢印長さの係数を保存する配列
    Dim DispFStore(8) As Single             '表示長さの係数を保存する配列
    Dim DistFStore(8) As Single             '視点とモデル重心の距離を保存する配列
    Dim HFactStore(8) As Single             '視点高さ（モデル重心を０としてZ方向の高さ）を保存する配列
    ''' <summary>
    ''' Accumulated transform. TmatAcalc(0) resets it to the initial rotation, and each shift-drag
    ''' rotation premultiplies it, so DrawExecute2 can bring freshly built arrow tips into the
    ''' current orientation.
    ''' </summary>
    Dim TransMatA(4, 4) As Single           '変換のための座標変換行列Aの係数
    ''' <summary>
    ''' Arrow-tip coordinates, meaning the centred node position plus the scaled velocity; they are
    ''' indexed 1 to Npoint and index 0 is unused.
    ''' </summary>
    Dim Xmodel2(), Ymodel2(), Zmodel2() As Single   'モデル座標、変換後（ベクトル矢印表示用）
    Dim Xscreen2(), Yscreen2() As Single            'スクリーン座標ベクトル矢印表示用）
    Dim Xview2(), Yview2(), Zview2() As Single      '視点座標系（ベクトル矢印表示用）

    ''' <summary>
    ''' Print raises PrintDocument1.PrintPage, which lays out the titles, the two view factors and
    ''' the current picture.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'コピー印刷
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '中止
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim K As Integer
        '全要素描画
        KE1 = 1
        KE2 = Nelem
        For K = 1 To Nelem
            KdrawElem(K) = 1
        Next K
        ' Incrementing Nstore before the draw makes DrawExecute store this all-element view in a
        ' new history slot instead of overwriting the current one.
        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ' InitFlag 0 together with KmouseDrag 0 recentres the model on the full element range and
        ' reapplies the starting rotation.
        ZRotate = 30.0#
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Redraws without reinitialising; KparamChange is not set here, so the projection is
    ''' recomputed only if ParamInp finds changed text box values.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '再描画
        InitFlag = 2
        ZRotate = 0.0#
        Nstore = Nstore + 1
        KmouseDrag = 0
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Only writes the defaults to the fields and text boxes and does not draw. The next draw reads
    ''' the same values back through TextInputAll and sees no change, so the change detection has to
    ''' happen here, against the values held before the reset.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '外部パラメータを初期値に設定
        Dim K As Integer
        Dim ValueNow As Single
        Dim Pvalue() As Single
        ReDim Pvalue(3)
        ' Before the first draw Pvalue stays all zero, so each nonzero default counts as a change.
        If InitFlag > 0 Then
            Pvalue(1) = DistFactor
            Pvalue(2) = HFactor
            Pvalue(3) = DispFactor
        End If
        DistFactor = 3.0#
        HFactor = 2.0#
        DispFactor = 1.0#
        Carrow = 1.0#
        LineWidth = 2
        TextDispAll()
        For K = 1 To 3
            Select Case K
                Case 1
                    ValueNow = DistFactor
                Case 2
                    ValueNow = HFactor
                Case 3
                    ValueNow = DispFactor
            End Select
            If ValueNow <> Pvalue(K) Then
                KparamChange = 1
                ' A new DispFactor changes the arrow-tip coordinates, which DrawExecute builds
                ' only in its InitFlag 0 branch, so a full reinitialisation is forced.
                If K = 3 Then
                    InitFlag = 0
                    ZRotate = 30.0#
                End If
            End If
        Next K
    End Sub

    ''' <summary>
    ''' Opens a new reader on every call, so any time mesh can be loaded regardless of which one was
    ''' read before.
    ''' </summary>
    Private Sub CfileInp2(ByVal kset As Integer, ByVal fxx As String)
        '時間メッシュ番号ksetに対する流速ファイルを指定された時間メッシュのデータ位置に複写する（全ノード）
        Dim Fh1 As IO.StreamReader = New IO.StreamReader(fxx)
        CfileInp2SU(kset, Fh1)
        Fh1.Close()
    End Sub

    ''' <summary>
    ''' Reads forward from the reader's current position. When one reader is reused, as in the
    ''' slideshow and in Button12, the requested meshes must appear in the file in ascending order.
    ''' </summary>
    Private Sub CfileInp2SU(ByVal kset As Integer, ByVal sr As IO.StreamReader)
        '時間メッシュ番号ksetに対する流速ファイルを指定された時間メッシュのデータ位置に複写する（全ノード）
        Dim K1, L1, Ks As Integer
        Dim Datax() As String
        ' The loop has no end-of-stream exit, so kset must appear at or after the current
        ' position. TimeAnal is overwritten by every header passed and finishes as kset's time.
        Do
            Datax = sr.ReadLine.Split(",")
            If Datax(0) = "＜時間メッシュ番号、時間＞" Then
                Ks = CInt(Datax(1))
                TimeAnal = CSng(Datax(2))
                If Ks = kset Then
                    Exit Do
                End If
            End If
        Loop
        ' The two lines after the matching header are skipped; node rows start on the third line.
        sr.ReadLine()
        sr.ReadLine()
        For K1 = 1 To Npoint
            ' Tfp holds three values per node: node 2 gives L1 = 4 and fills Tfp(4), Tfp(5) and
            ' Tfp(6). Column 0 of each row is not read.
            L1 = 3 * K1 - 2
            Datax = sr.ReadLine.Split(",")
            Tfp(L1) = CSng(Datax(1))              'X成分
            Tfp(L1 + 1) = CSng(Datax(2))              'Y成分
            Tfp(L1 + 2) = CSng(Datax(3))              'Z成分
        Next K1
    End Sub

    ''' <summary>
    ''' Swaps model Y and Z and pushes depth out by Rlenmodel: with Rlenmodel 30, model point (1, 2,
    ''' 3) becomes view point (1, 3, 32).
    ''' </summary>
    Private Sub CoordiChange2(ByVal Rlenmodel As Single)
        'モデル座標系を変換し、視点座標系を作成する
        Dim K2 As Integer
        For K2 = 1 To Npoint
            Xview2(K2) = Xmodel2(K2)
            Yview2(K2) = Zmodel2(K2)
            Zview2(K2) = Ymodel2(K2) + Rlenmodel
        Next K2
    End Sub

    ''' <summary>
    ''' Draws one arrow for each selected point of the current face in KsurfPoint, from the node's
    ''' projected position to its projected arrow tip, then adds two head strokes.
    ''' </summary>
    Private Sub DispDraw(ByVal gr As Graphics)
        'ベクトル矢印表示
        Dim Nmmax, N, Nk, K1 As Integer
        Dim L2 As Single
        Dim C102, Airyoko, Theta1 As Single
        Dim Xx1, Xx2, Xx3, Yy1, Yy2, Yy3, Rz3, Dx As Single
        Dim Alphyoko As Single
        Dim pen1 As Pen = New Pen(Color.Blue)
        pen1.Width = CSng(LineWidth)
        ' Nmmax stays 0 unless KindElem is 0, and then no arrows are drawn.
        If KindElem = 0 Then Nmmax = 8
        '作画
        Alphyoko = 2.618        '2*pai-2*Atan(3)
        Theta1 = 1.570796       '90°
        ' KVecStep thins the arrows: a step of 2 draws points 1, 3, 5 and 7 of the face.
        For N = 1 To Nmmax Step KVecStep
            Nk = KsurfPoint(N)
            Xx1 = Xscreen(Nk)
            Yy1 = Yscreen(Nk)
            XYCalc(Xx1, Yy1)
            Xx2 = Xscreen2(Nk)
            Yy2 = Yscreen2(Nk)
            XYCalc(Xx2, Yy2)
            gr.DrawLine(pen1, Xx1, Yy1, Xx2, Yy2)
            '矢印作画（２本）
            Rz3 = Xx2 - Xx1
            Dx = Yy2 - Yy1
            ' Rz3 holds the screen x difference and Dx the y difference. Atan alone covers only
            ' -90° to 90°, so leftward shafts get π added, and vertical shafts take ±90°. A
            ' zero-length shaft gives L2 = 0, so its heads shrink to a point.
            If Rz3 <> 0.0# Then
                If Rz3 > 0.0# Then
                    C102 = CSng(Math.Atan(Dx / Rz3))
                Else
                    C102 = CSng(3.141593F + Math.Atan(Dx / Rz3))
                End If
            Else
                If Dx >= 0.0# Then
                    C102 = Theta1
                Else
                    C102 = -Theta1
                End If
            End If
            ' Head strokes are 0.3 × shaft length × Carrow: a 100-pixel shaft with Carrow 1 gets
            ' 30-pixel heads.
            L2 = CSng(CSng(Math.Sqrt(Rz3 * Rz3 + Dx * Dx)) * 0.3 * Carrow)
            For K1 = 1 To 2
                If K1 = 1 Then
                    ' 2.618 rad is about 150°, so each stroke points back 30° off the shaft. For a
                    ' rightward shaft ending at (x2, y2) with L2 30, the strokes end near (x2 −
                    ' 26, y2 + 15) and (x2 − 26, y2 − 15).
                    Airyoko = C102 + Alphyoko
                Else
                    Airyoko = C102 - Alphyoko
                End If
                Xx3 = Xx2 + L2 * Math.Cos(Airyoko)
                Yy3 = Yy2 + L2 * Math.Sin(Airyoko)
                gr.DrawLine(pen1, Xx2, Yy2, Xx3, Yy3)
            Next K1
        Next N
        pen1.Dispose()
    End Sub

    ''' <summary>
    ''' Scales velocities so the largest one spans dratio of the model's bounding-box diagonal. For
    ''' a 10 × 10 × 5 box (diagonal 15) with deltamax 2 and dratio 1/19.25, dispmag is about 0.39,
    ''' and 2 × 0.39 ≈ 15/19.25. When deltamax is zero or less it falls back to 1.
    ''' </summary>
    Private Sub DispScale2(ByVal deltamax As Single, ByVal dratio As Single, ByRef dispmag As Single)
        'ベクトルの表示比率（座標系との対比）を求める
        Dim K33 As Integer
        Dim Randelta As Single
        If deltamax > 0.0# Then
            Randelta = 0.0#
            For K33 = 1 To 3
                Randelta = CSng(Randelta + (AxisMax(K33) - AxisMin(K33)) ^ 2)
            Next K33
            Randelta = CSng(Math.Sqrt(Randelta))
            dispmag = dratio / (deltamax / Randelta)
        Else
            dispmag = 1.0#
        End If
    End Sub

    ''' <summary>
    ''' Sets a 40-pixel margin on every side of the picture box; call it after any change to
    ''' PictureBox1's size.
    ''' </summary>
    Private Sub DrawAreaSet()
        Xlower = 40.0#
        Xupper = PictureBox1.Width - 40
        Ylower = 40.0#
        Yupper = PictureBox1.Height - 40
    End Sub

    ''' <summary>
    ''' Runs the full pipeline in order: parameter input, optional reinitialisation, projection and
    ''' visibility, drawing, then history recording. The shared flags select which stages run.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        '作画の実行
        Dim K, Nv, Mk, K5 As Integer
        Dim DispMag, DeltaMax, VecMax, REx, RlenX As Single
        Dim Titlex, LabX As String
        Dim ScalX, ScalY As Single
        Dim DrawWidthX, DrawWidthY As Single
        Dim drawFont2 As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        Dim drawBrush2 As New SolidBrush(Color.Black)
        ScalX = gr.DpiX
        ScalY = gr.DpiY
        DrawWidthX = Xupper - Xlower
        DrawWidthY = Yupper - Ylower
        ' Runs first so that edited text boxes can reset InitFlag or set KparamChange before the
        ' branches below test them.
        ParamInp()
        If InitFlag = 0 Then
            '初期化
            AxisCheck(KE1, KE2, RlenX)
            ' Rlenmax is adopted only once, because Load sets it to 0, so the eye distance stays
            ' constant across zooms.
            If Rlenmax = 0.0# Then
                Rlenmax = RlenX
            End If
            ' A zoom redraw arrives with KmouseDrag 1 and keeps the existing centre and rotated
            ' model coordinates, so only the axis ranges follow the new element range.
            If KmouseDrag = 0 Then
                '重心点計算
                For K = 1 To 3
                    CenterPos(K) = CSng(0.5 * (AxisMin(K) + AxisMax(K)))
                Next K
                '重心を原点としたモデル座標作成
                For Nv = 1 To Npoint
                    Xmodel(Nv) = Xdata(Nv) - CenterPos(1)
                    Ymodel(Nv) = Ydata(Nv) - CenterPos(2)
                    Zmodel(Nv) = Zdata(Nv) - CenterPos(3)
                Next Nv
            End If
            Titlex = "X座標 " & Str(AxisMin(1)) & "～" & Str(AxisMax(1))
            Titlex = Titlex & "    Y座標 " & Str(AxisMin(2)) & "～" & Str(AxisMax(2))
            Label14.Text = Titlex & "    Z座標 " & Str(AxisMin(3)) & "～" & Str(AxisMax(3))
            '全体軸上のVecMax

            DispScale2(VecMaxb, DispRatio, DispMag)
            LabBuf = "速度ベクトル図"
            Label1.Text = Title & Cr & LabBuf

            ' Fixed by the first view only; see the field comment.
            If DispmagStd = 0.0# Then
                DispmagStd = DispMag
            End If
            If KmouseDrag = 0 Then
                ' Arrow tip = position + DeltaMax × velocity: with DispmagStd 0.39 and DispFactor
                ' 2, a unit velocity component moves the tip by 0.78.
                DeltaMax = DispmagStd * DispFactor
                '変換モデル座標を求める
                For Nv = 1 To Npoint
                    Mk = 3 * (Nv - 1)
                    Xmodel2(Nv) = Xmodel(Nv) + DeltaMax * Tfp(Mk + 1)
                    Ymodel2(Nv) = Ymodel(Nv) + DeltaMax * Tfp(Mk + 2)
                    Zmodel2(Nv) = Zmodel(Nv) + DeltaMax * Tfp(Mk + 3)
                Next Nv
                Eyeh = Rlenmax * HFactor
                '初期設定Aの作成・保存
                TmatrixCalD(0.0#, 0.0#, ZRotate, TransMat)
                TmatAcalc(0)
                '移動と回転
                ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
            End If
        End If
        If KparamChange > 0 Then
            '初期設定以降に外部パラメータの変更があるときの設定
            If KparamChange = 1 Then
                ' Value 2 comes from a shift-drag rotation, which keeps the eye height set
                ' earlier.
                Eyeh = Rlenmax * HFactor
            End If
            Rlenmodel = Rlenmax * DistFactor
            CoordiChange(Rlenmodel)
            CoordiChange2(Rlenmodel)
            REx = 0.8 * Rlenmax
            PerspecCalc(KE1, KE2, REx, Xview, Yview, Zview, Xscreen, Yscreen)
            PerspecCalc(KE1, KE2, REx, Xview2, Yview2, Zview2, Xscreen2, Yscreen2)
            AxisCheck2(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            DrawScale(ScalX, ScalY, DrawWidthX, DrawWidthY, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            ' After a rotation, OuterReset is used instead of rebuilding KSelem with InnerCheck2.
            If KindRot = 0 Then
                ReDim KSelem(Nelem, 6)
                InnerCheck2(KE1, KE2)
            Else
                '回転後には再計算
                OuterReset(KE1, KE2)
            End If
            ' The visibility checks and face sorting run only when rear-face handling is selected;
            ' SurfaceDraw2 then draws in the KEorder/KSorder order.
            If KrearTreat > 0 Then
                EyeCheck(KE1, KE2)
                SurfSort(KE1, KE2)
            End If
        End If
        '表示範囲の最大値計算
        VecMaxCalc(KE1, KE2, VecMax)
        LabX = "作画範囲の最大速度＝" & Str(VecMax)
        LabX = LabX & "    時間＝" & Str(TimeAnal)
        gr.DrawString(LabX, drawFont2, drawBrush2, 10, Ylower - 30)
        SurfaceDraw2(gr, KE1, KE2)
        ' Rotations, resizes, Home and Button6 replays do not record history. When Nstore reaches
        ' 9, slots 1 to 8 shift down to 0 to 7, which drops the oldest entry, and the new view
        ' goes into slot 8.
        If KindRot = 0 And Kbackward = 0 Then
            If Nstore > 8 Then
                Nstore = 8
                For K = 1 To Nstore
                    Mk = K - 1
                    For K5 = 1 To Nelem
                        KdrawStore(Mk, K5) = KdrawStore(K, K5)
                    Next K5
                    KE1Store(Mk) = KE1Store(K)
                    KE2Store(Mk) = KE2Store(K)
                    KcomStore(Mk) = KcomStore(K)
                    KMDragStore(Mk) = KMDragStore(K)
                    KrearStore(Mk) = KrearStore(K)
                    CarrStore(Mk) = CarrStore(K)
                    DispFStore(Mk) = DispFStore(K)
                    DistFStore(Mk) = DistFStore(K)
                    HFactStore(Mk) = HFactStore(K)
                    LineWStore(Mk) = LineWStore(K)
                Next K
            End If
            ' Only the flags of the current KE1 to KE2 range are stored; Button6 restores the same
            ' range.
            For K = KE1 To KE2
                KdrawStore(Nstore, K) = KdrawElem(K)
            Next K
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KcomStore(Nstore) = KcomSide
            KMDragStore(Nstore) = KmouseDrag
            KrearStore(Nstore) = KrearTreat
            CarrStore(Nstore) = Carrow
            DispFStore(Nstore) = DispFactor
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
            LineWStore(Nstore) = LineWidth
        End If
        ' Clearing these makes the next plain redraw reuse the current projection unless something
        ' sets them again.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Needs an earlier DrawExecute, because it reuses CenterPos, DispmagStd, Rlenmodel, Rlenmax
    ''' and TransMatA. Only the arrow tips are recomputed; element outlines use the Xscreen values
    ''' from the last DrawExecute.
    ''' </summary>
    Private Sub DrawExecute2(ByRef gr As Graphics)
        '作画の実行（スライドショー用）
        Dim N, Nv As Integer
        Dim VecMax, REx, DeltaMax As Single
        Dim LabX As String
        Dim drawFont2 As New Font("ＭＳ ゴシック", 10, FontStyle.Bold)
        Dim drawBrush2 As New SolidBrush(Color.Black)
        ReDim KSelem(Nelem, 6)
        VecMaxCalc(KE1, KE2, VecMax)
        LabX = "作画範囲の最大速度＝" & Str(VecMax)
        LabX = LabX & "    時間＝" & Str(TimeAnal)
        gr.DrawString(LabX, drawFont2, drawBrush2, 10, Ylower - 30)
        DeltaMax = DispmagStd * DispFactor
        ' Tips are rebuilt from the raw Xdata because Xmodel is already rotated, so ModelTrans2A
        ' then applies the accumulated TransMatA to match the current orientation.
        For N = 1 To Npoint
            Nv = 3 * (N - 1)
            Xmodel2(N) = Xdata(N) - CenterPos(1) + DeltaMax * Tfp(Nv + 1)
            Ymodel2(N) = Ydata(N) - CenterPos(2) + DeltaMax * Tfp(Nv + 2)
            Zmodel2(N) = Zdata(N) - CenterPos(3) + DeltaMax * Tfp(Nv + 3)
        Next N
        ModelTrans2A(Npoint)
        CoordiChange2(Rlenmodel)
        REx = 0.8 * Rlenmax
        PerspecCalc(KE1, KE2, REx, Xview2, Yview2, Zview2, Xscreen2, Yscreen2)
        SurfaceDraw2(gr, KE1, KE2)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' DrawReversibleFrame inverts the pixels, so drawing the same rectangle a second time erases
    ''' it; MouseMove depends on this to erase the previous frame.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim Rpict As Rectangle
        Dim p1, P2 As Point
        If Xmouse(1) <= Xmouse(2) Then
            p1.X = CInt(Xmouse(1))
            P2.X = CInt(Xmouse(2))
        Else
            p1.X = CInt(Xmouse(2))
            P2.X = CInt(Xmouse(1))
        End If
        If Ymouse(1) <= Ymouse(2) Then
            p1.Y = CInt(Ymouse(1))
            P2.Y = CInt(Ymouse(2))
        Else
            p1.Y = CInt(Ymouse(2))
            P2.Y = CInt(Ymouse(1))
        End If
        ' DrawReversibleFrame works in screen coordinates, so the corners are converted from
        ' picture-box coordinates first.
        p1 = PictureBox1.PointToScreen(p1)
        P2 = PictureBox1.PointToScreen(P2)
        Rpict.X = p1.X
        Rpict.Y = p1.Y
        Rpict.Width = P2.X - p1.X
        Rpict.Height = P2.Y - p1.Y
        ControlPaint.DrawReversibleFrame(Rpict, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    ''' <summary>
    ''' Always draws into PicImage through PictureBox1.Image and marks initialisation as done
    ''' afterwards.
    ''' </summary>
    Private Sub InitDrawExe()
        '初期値で描画
        PictureBox1.Image = PicImage
        Dim GR1 As Graphics = Graphics.FromImage(PictureBox1.Image)
        GR1.Clear(Color.White)
        DrawExecute(GR1)
        InitFlag = 2
        GR1.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Applies TransMat in place to the arrow tips. The point is copied into Vect3 first so that
    ''' the Y and Z rows still use the original X after Xmodel2 has been overwritten; column 4 adds
    ''' the translation.
    ''' </summary>
    Private Sub ModelTrans2(ByVal nb As Integer)
        'モデル座標を指定された角度回転
        Dim N, K2, K18 As Integer
        Dim C104 As Single
        Dim Vect3(3) As Single
        For N = 1 To nb
            Vect3(1) = Xmodel2(N)
            Vect3(2) = Ymodel2(N)
            Vect3(3) = Zmodel2(N)
            For K2 = 1 To 3
                C104 = 0.0#
                For K18 = 1 To 3
                    C104 = C104 + TransMat(K2, K18) * Vect3(K18)
                Next K18
                C104 = C104 + TransMat(K2, 4)
                Select Case K2
                    Case 1
                        Xmodel2(N) = C104
                    Case 2
                        Ymodel2(N) = C104
                    Case 3
                        Zmodel2(N) = C104
                End Select
            Next K2
        Next N
    End Sub

    ''' <summary>
    ''' Same as ModelTrans2 but with the accumulated TransMatA, which gives the orientation the
    ''' model has after all rotations.
    ''' </summary>
    Private Sub ModelTrans2A(ByVal nb As Integer)
        '変換を行うモデル座標を指定された角度回転
        Dim N, K2, K18 As Integer
        Dim C104 As Single
        Dim Vect3(3) As Single
        For N = 1 To nb
            Vect3(1) = Xmodel2(N)
            Vect3(2) = Ymodel2(N)
            Vect3(3) = Zmodel2(N)
            For K2 = 1 To 3
                C104 = 0.0#
                For K18 = 1 To 3
                    C104 = C104 + TransMatA(K2, K18) * Vect3(K18)
                Next K18
                C104 = C104 + TransMatA(K2, 4)
                Select Case K2
                    Case 1
                        Xmodel2(N) = C104
                    Case 2
                        Ymodel2(N) = C104
                    Case 3
                        Zmodel2(N) = C104
                End Select
            Next K2
        Next N
    End Sub

    ''' <summary>
    ''' Pushes the current fields into the text boxes and radio buttons.
    ''' </summary>
    Private Sub ParamDisp()
        '外部パラメータの表示
        TextDispAll()
        If KrearTreat = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        If KcomSide = 0 Then
            RadioButton3.Checked = True
        Else
            RadioButton4.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Reads the text boxes and radio buttons back into the fields; TextInputAll may also flag a
    ''' reinitialisation.
    ''' </summary>
    Private Sub ParamInp()
        '外部パラメータの設定
        TextInputAll()
        If RadioButton1.Checked = True Then
            KrearTreat = 0
        Else
            KrearTreat = 1
        End If
        If RadioButton3.Checked = True Then
            KcomSide = 0
        Else
            KcomSide = 1
        End If
    End Sub

    ''' <summary>
    ''' Redraws at the current history slot without incrementing Nstore, so when history is recorded
    ''' the slot is overwritten with the same view.
    ''' </summary>
    Private Sub ReDrawExe()
        '前回までの作画の再表示（マウスDrag中止等の場合）
        Dim GR3 As Graphics
        Dim Ysize, Xsize As Integer
        GR3 = Graphics.FromImage(PictureBox1.Image)
        GR3.Clear(Color.White)
        DrawExecute(GR3)
        GR3.Dispose()
        ' Also paints PicImage straight onto the control surface, which covers a zoom frame left
        ' on screen.
        GR3 = PictureBox1.CreateGraphics()
        Xsize = PicImage.Width
        Ysize = PicImage.Height
        GR3.Clear(Color.White)
        GR3.DrawImage(PicImage, 0, 0, Xsize, Ysize)
        GR3.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' knum 0 gives fb.jpg; 1 to 9999 are padded to four digits, so 7 gives fb_0007.jpg and 123
    ''' gives fb_0123.jpg. From 10000 on, kh is set to -1 and fxb is left unchanged. LTrim removes
    ''' the sign space that Str adds to positive numbers.
    ''' </summary>
    Private Sub SfileName(ByVal fb As String, ByRef fxb As String, ByRef kh As Integer, ByVal knum As Integer)
        '保存ファイル名を作成する
        '入力：fb(ファイル名の主部)       kh(ファイル保存処理のOKNG判定、-1:エラー)       knum(通し番号)
        '出力：fxb(保存ファイル名)
        Dim Nstr As String
        kh = 0
        If knum = 0 Then
            fxb = fb & ".jpg"
        Else
            If knum < 10 Then
                Nstr = "_000" & LTrim(Str(knum))
            ElseIf knum < 100 Then
                Nstr = "_00" & LTrim(Str(knum))
            ElseIf knum < 1000 Then
                Nstr = "_0" & LTrim(Str(knum))
            ElseIf knum < 10000 Then
                Nstr = "_" & LTrim(Str(knum))
            Else
                kh = -1
                Nstr = "画像枚数オーバーのため、出力終了！"
                MsgBox(Nstr, MsgBoxStyle.OkOnly, "画像数エラー")
                Label4.Visible = False
                Exit Sub
            End If
            fxb = fb & Nstr & ".jpg"
        End If
    End Sub

    ''' <summary>
    ''' Only KindElem 0 sets the face, point and side counts. For any other kind they stay 0 and
    ''' nothing is drawn.
    ''' </summary>
    Private Sub SurfaceDraw2(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer)
        '要素の表示
        Dim Nn, K, N, Nm, Nk, Nz, Nse, Nm1, Nm2 As Integer
        Dim Xpoint, Ypoint, XX0, YY0 As Single
        Dim Nsemax As Integer
        Dim Npmax As Integer
        If KindElem = 0 Then
            '要素が四角形の場合
            Nse = 6         '面数、4+2
            Npmax = 8       '節点数、4*2
            Nsemax = 4      '辺数
        End If
        '作画
        If KrearTreat > 0 Then
            For Nk = 1 To NSdraw
                Nn = KEorder(Nk)
                Nz = KSorder(Nk)
                If KindElem = 0 Then
                    SurfaceSet(Nn, Nz, KsurfPoint)
                End If
                For N = 1 To Npmax
                    Nm = KsurfPoint(N)
                    Xpoint = Xscreen(Nm)
                    Ypoint = Yscreen(Nm)
                    XYCalc(Xpoint, Ypoint)
                    Xdraw(N) = Xpoint
                    Ydraw(N) = Ypoint
                Next N
                PaintExe(gr, Npmax, Color.White, 0)
                DispDraw(gr)
                For K = 1 To Nsemax
                    Nm = KSideLine(Nn, Nz, K)
                    ' N is reused as a draw flag. Shared sides are suppressed only in this branch,
                    ' which is why the radio buttons tie KcomSide 0 to KrearTreat 1.
                    N = 1               '0:作画しない、１:作画する
                    If KcomSide = 0 Then
                        If KinnerLine(Nm) <> 0 Then
                            N = 0
                        End If
                    End If
                    If N > 0 Then
                        ' Side K runs through points 2K−1, 2K and 2K+1, wrapping past Npmax: side
                        ' 4 uses points 7, 8 and 1.
                        Nm1 = 2 * K - 1
                        Nm2 = KsurfPoint(Nm1)
                        XX0 = Xscreen(Nm2)
                        YY0 = Yscreen(Nm2)
                        XYCalc(XX0, YY0)
                        For Nm = 1 To 2
                            Nm1 = Nm1 + 1
                            If Nm1 > Npmax Then
                                Nm1 = 1
                            End If
                            Nm2 = KsurfPoint(Nm1)
                            Xpoint = Xscreen(Nm2)
                            Ypoint = Yscreen(Nm2)
                            XYCalc(Xpoint, Ypoint)
                            gr.DrawLine(Pens.Black, XX0, YY0, Xpoint, Ypoint)
                            If Nm = 1 Then
                                XX0 = Xpoint
                                YY0 = Ypoint
                            End If
                        Next Nm
                    End If
                Next K
            Next Nk
        Else
            '後来判定を行わない場合
            For Nn = k1 To k2
                If KdrawElem(Nn) > 0 Then
                    For Nz = 1 To Nse
                        If KindElem = 0 Then
                            SurfaceSet(Nn, Nz, KsurfPoint)
                        End If
                        ' Starting from the last point closes the outline back to point 1.
                        Nm1 = KsurfPoint(Npmax)
                        XX0 = Xscreen(Nm1)
                        YY0 = Yscreen(Nm1)
                        XYCalc(XX0, YY0)
                        For N = 1 To Npmax
                            Nm1 = KsurfPoint(N)
                            Xpoint = Xscreen(Nm1)
                            Ypoint = Yscreen(Nm1)
                            XYCalc(Xpoint, Ypoint)
                            gr.DrawLine(Pens.Black, XX0, YY0, Xpoint, Ypoint)
                            XX0 = Xpoint
                            YY0 = Ypoint
                        Next N
                        ' Arrows are drawn per face, so a node shared by several faces gets its
                        ' arrow redrawn.
                        DispDraw(gr)
                    Next Nz
                End If
            Next Nn
        End If
    End Sub

    Private Sub TextDispAll()
        '外部パラメータの表示(Form)
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox3.Text = LTrim(Str(LineWidth))
        TextBox5.Text = LTrim(Str(DispFactor))
        TextBox6.Text = LTrim(Str(Carrow))
    End Sub

    ''' <summary>
    ''' Val turns non-numeric text into 0. Changes are compared only after the first draw, and only
    ''' a DispFactor change forces reinitialisation; distance and height changes need only the
    ''' projection.
    ''' </summary>
    Private Sub TextInputAll()
        '外部パラメータの読み込み
        Dim K As Integer
        Dim ValueNow As Single
        Dim Pvalue() As Single
        ReDim Pvalue(3)
        If InitFlag > 0 Then
            Pvalue(1) = DistFactor
            Pvalue(2) = HFactor
            Pvalue(3) = DispFactor
        End If
        DistFactor = CSng(Val(TextBox1.Text))
        HFactor = CSng(Val(TextBox2.Text))
        LineWidth = CInt(Val(TextBox3.Text))
        ' Line width is clamped to 1 to 3, so an entry of 5 draws with 3.
        If LineWidth < 1 Then
            LineWidth = 1
        ElseIf LineWidth > 3 Then
            LineWidth = 3
        End If
        DispFactor = CSng(Val(TextBox5.Text))
        Carrow = CSng(Val(TextBox6.Text))
        If InitFlag > 0 Then
            For K = 1 To 3
                Select Case K
                    Case 1
                        ValueNow = DistFactor
                    Case 2
                        ValueNow = HFactor
                    Case 3
                        ValueNow = DispFactor
                End Select
                If ValueNow <> Pvalue(K) Then
                    KparamChange = 1
                    If K = 3 Then
                        InitFlag = 0
                        ZRotate = 30.0#
                    End If
                End If
            Next K
        End If
    End Sub

    ''' <summary>
    ''' Allows for one change of date by adding 86400: from 23:59:59.500 to 00:00:01.000 the next
    ''' day gives 86401.0 − 86399.5 = 1.5 s. Any larger gap in days is not counted.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        'date1からdate2までの時間差[sec]を計算
        Dim TimeLap1, TimeLap2 As Single
        '年月日が異なる場合に対処
        If date1.Date <> date2.Date Then TimeLap1 = 24 * 3600

        TimeLap2 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        TimeLap2 = CSng(TimeLap2 + 0.001 * date1.Millisecond)
        TimeLap1 = TimeLap1 + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        TimeLap1 = CSng(TimeLap1 + 0.001 * date2.Millisecond)
        TimeLap = TimeLap1 - TimeLap2
    End Function

    ''' <summary>
    ''' With kind 1 the newest TransMat is multiplied on the left, so it acts after all earlier
    ''' rotations; the temporary TmatAx keeps TransMatA intact while the product is formed.
    ''' </summary>
    Private Sub TmatAcalc(ByVal kind As Integer)
        '変換Aのための座標変換行列Aを求める
        Dim K1, K2, K8 As Integer
        Dim TmatAx(4, 4), Tmat33 As Single
        If kind = 0 Then
            'kind=0:TransMat→TmatA
            For K1 = 1 To 4
                For K2 = 1 To 4
                    TransMatA(K1, K2) = TransMat(K1, K2)
                Next K2
            Next K1
        Else
            'kind=1:TmatA→TransMat
            '座標変換、２行列の乗算（TmatAx=TransMat*TmatA）
            For K1 = 1 To 4
                For K2 = 1 To 4
                    Tmat33 = 0.0
                    For K8 = 1 To 4
                        Tmat33 = Tmat33 + TransMat(K1, K8) * TransMatA(K8, K2)
                    Next K8
                    TmatAx(K1, K2) = Tmat33
                Next K2
            Next K1
            '変換行列をコピー（TmatA=TmatAx）
            For K1 = 1 To 4
                For K2 = 1 To 4
                    TransMatA(K1, K2) = TmatAx(K1, K2)
                Next K2
            Next K1
        End If
    End Sub

    ''' <summary>
    ''' Steps back one history slot and redraws it; nothing happens at slot 0, which holds the first
    ''' view drawn after Load.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '前の描画
        Dim K, Msd As Integer
        If Nstore > 0 Then
            Kbackward = -1
            ' The drag mode is read from the slot being left, before Nstore is decremented.
            Msd = KMDragStore(Nstore)
            Nstore = Nstore - 1
            KE1 = KE1Store(Nstore)
            KE2 = KE2Store(Nstore)
            KcomSide = KcomStore(Nstore)
            KrearTreat = KrearStore(Nstore)
            Carrow = CarrStore(Nstore)
            DispFactor = DispFStore(Nstore)
            DistFactor = DistFStore(Nstore)
            HFactor = HFactStore(Nstore)
            LineWidth = LineWStore(Nstore)
            ParamDisp()
            For K = KE1 To KE2
                KdrawElem(K) = KdrawStore(Nstore, K)
            Next K
            KmouseDrag = 0
            KindRot = 0
            ' Leaving a zoomed view needs a full reinitialisation so that the centre and axis
            ' ranges follow the restored element range; other views just reproject.
            If Msd > 0 Then
                InitFlag = 0
                ZRotate = 30.0#
            Else
                InitFlag = 2
                ZRotate = 0.0#
            End If
            KparamChange = 1
            InitDrawExe()
            Kbackward = 0
        End If
    End Sub

    ''' <summary>
    ''' Toggles between filling the working area and a fixed 600 × 450 picture, then rebuilds the
    ''' bitmap at the new size. KindRot 1 keeps this redraw out of the history.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        OptFileOut()
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 800, 651)
            PictureBox1.Size = New Size(600, 450)
        End If
        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        ZRotate = 0.0#
        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Plays every time mesh from Kmin to Ntime through one reader, so the meshes must appear in
    ''' ascending order in the file. Button1 is hidden during playback.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        'スライドショー
        Dim K1 As Integer
        Dim AnalDate1, AnalDate2 As Date
        Dim fm1 As IO.StreamReader
        Dim GR6 As Graphics
        TimeWait = CSng(Val(TextBox7.Text))
        Button1.Enabled = False
        Button1.Visible = False
        TextInputAll()
        fm1 = New IO.StreamReader(Fy)
        Dim Kmin As Integer
        ' When a mesh after 0 is loaded, playback starts at mesh 0; otherwise it starts at 1.
        If Ktime > 0 Then
            Kmin = 0
        Else
            Kmin = 1
        End If
        For K1 = Kmin To Ntime
            If TimeWait > 0.0# Then
                AnalDate1 = DateAndTime.Now
            End If
            CfileInp2SU(K1, fm1)
            If TimeWait > 0.0# Then
                ' Spins without yielding until more than TimeWait seconds have passed; timing
                ' starts before the file read, so the read time counts toward the wait.
                Do
                    AnalDate2 = DateAndTime.Now
                Loop Until TimeLap(AnalDate1, AnalDate2) > TimeWait
            End If
            '画像の作成
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            GR6 = Graphics.FromImage(PictureBox1.Image)
            GR6.Clear(Color.White)
            DrawExecute2(GR6)
            GR6.Dispose()
        Next K1
        fm1.Close()
        Button1.Enabled = True
        Button1.Visible = True
        MsgBox("スライドショーが終了しました！", MsgBoxStyle.OkOnly, "動作終了")
        ' Leaves Ktime at the last mesh, so the next-slide button stays put and the previous-slide
        ' button steps back from the end.
        Ktime = Ntime
    End Sub

    ''' <summary>
    ''' K1 defaults to 0 and acts as a flag, so nothing is redrawn when Ktime is already 0.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        '前スライド
        Dim K1 As Integer
        If Ktime > 0 Then
            K1 = 1
            Ktime = Ktime - 1
            CfileInp2(Ktime, Fy)
        End If
        If K1 > 0 Then
            TextInputAll()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim GR5 As Graphics = Graphics.FromImage(PictureBox1.Image)
            GR5.Clear(Color.White)
            DrawExecute2(GR5)
            GR5.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors Button9 with Ntime as the upper bound.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        '次スライド
        Dim K2 As Integer
        If Ktime < Ntime Then
            K2 = 1
            Ktime = Ktime + 1
            CfileInp2(Ktime, Fy)
        End If
        If K2 > 0 Then
            TextInputAll()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim GR4 As Graphics = Graphics.FromImage(PictureBox1.Image)
            GR4.Clear(Color.White)
            DrawExecute2(GR4)
            GR4.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' KfileOK is cleared before ShowDialog, and only the FileOk handler sets it, so a cancelled
    ''' dialog leaves it at 0.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        '保存ファイル設定
        Dim Fbr As String = ""
        FileName(Fm, Fbr)
        Fx = Fbr & ".jpg"
        KfileOK = 0
        SaveFileDialog1.Filter = "Jpegファイル(*.jpg)|*.jpg"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fx
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fx = SaveFileDialog1.FileName
        Else
            MsgBox("保存ファイル設定が未実施です！", MsgBoxStyle.OkOnly, "ファイル設定エラー")
        End If
    End Sub

    ''' <summary>
    ''' Renders each time mesh into the off-screen Pic and saves it as a numbered JPEG. Mesh 0
    ''' becomes name.jpg and later meshes become name_0001.jpg and so on.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        '保存開始
        Dim K8, Kh2, Knum As Integer
        Dim Fao, Fx2 As String
        Fao = ""
        Fx2 = ""
        Dim Pic As Bitmap = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim Gr01 As Graphics = Graphics.FromImage(Pic)
        If Fx = "" Then
            MsgBox("保存ファイルが設定されていませｎ！", MsgBoxStyle.OkOnly, "保存ファイルエラー")
            Gr01.Dispose()
            Pic.Dispose()
            Exit Sub
        End If
        FileName(Fx, Fao)
        Fx = Fao & ".jpg"
        Knum = 0
        TimeWait = CSng(Val(TextBox7.Text))
        Button1.Enabled = False
        Button1.Visible = False
        Label7.Visible = True
        Me.Refresh()
        Gr01.DrawImage(Pic, 0, 0, Pic.Width, Pic.Height)
        Dim fm1 As IO.StreamReader = New IO.StreamReader(Fy)
        ' Every mesh from 0 to Ntime must appear in ascending order, because the loop reads
        ' through a single reader.
        For K8 = 0 To Ntime
            CfileInp2SU(K8, fm1)
            Gr01.Clear(Color.White)
            DrawExecute2(Gr01)
            Application.DoEvents()
            SfileName(Fao, Fx2, Kh2, Knum)
            ' Stops at the 10000th image, when SfileName reports -1.
            If Kh2 < 0 Then
                Exit Sub
            End If
            Fx = Fx2
            ' Saves Pic, which DrawExecute2 drew into through Gr01, not the picture box image.
            Pic.Save(Fx, System.Drawing.Imaging.ImageFormat.Jpeg)
            Knum += 1
        Next K8
        fm1.Close()
        Fx = Fao & ".jpg"                     'ファイル名を初期化
        Label7.Visible = False
        Button1.Enabled = True
        Button1.Visible = True
        MsgBox("スライドのファイル保存が終了しました！", MsgBoxStyle.OkOnly, "動作終了")
        Gr01.Dispose()
        Pic.Dispose()
    End Sub

    ''' <summary>
    ''' Returns to the starting view of the current element range; KindRot 1 keeps this redraw out
    ''' of the history.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        'ホーム（元画面に復帰）
        ZRotate = 30.0#
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Opens the plane-cut form without blocking; its close is routed to the Activated handler,
    ''' which redraws the view.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim FP3Dcut As New E3DPlaneCut()
        AddHandler FP3Dcut.FormClosed, AddressOf FL3DPos7_Activated   'Mono では閉じた後に Activated が起きない
        FP3Dcut.Show()
    End Sub

    ''' <summary>
    ''' Only presses strictly inside the picture box count. Shift starts a rotation drag and leaves
    ''' KmouseDrag unchanged; a plain press sets the zoom anchor and KmouseDrag 1.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        '領域表示
        If e.Button = Windows.Forms.MouseButtons.Left Then      'マウスの左ボタンが押された
            If KeyShift > 0 Then
                If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                End If
            Else
                If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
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
    End Sub

    ''' <summary>
    ''' Shift-drag tracks only the end point. Plain drag keeps the rectangle normalised so that
    ''' Xmouse(1) ≤ Xmouse(2) and Ymouse(1) ≤ Ymouse(2).
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim Kxy As Integer
        If e.Button = Windows.Forms.MouseButtons.Left Then      'マウスの左ボタンが押された
            If KeyShift > 0 Then
                If (e.X <> Xmb Or e.Y <> Ymb) AndAlso e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                End If
            Else
                If (e.X <> Xmb Or e.Y <> Ymb) AndAlso e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    ' A previous frame exists only when the state is 2, and drawing it again
                    ' erases it.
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
                        Kxy = CInt(Xmouse(1))
                        Xmouse(1) = Xmouse(2)
                        Xmouse(2) = Kxy
                    End If
                    If Ymouse(1) > Ymouse(2) Then
                        Kxy = CInt(Ymouse(1))
                        Ymouse(1) = Ymouse(2)
                        Ymouse(2) = Kxy
                    End If
                    XYfocus.X = CInt(Xmouse(1))
                    XYfocus.Y = CInt(Ymouse(1))
                    XYfocus.Width = CInt(Xmouse(2) - Xmouse(1))
                    XYfocus.Height = CInt(Ymouse(2) - Ymouse(1))
                    DrawFocusRect2()
                    KmouseDrag = 2
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shift release rotates the model according to where the drag lay. Plain release may zoom into
    ''' the dragged rectangle or just restore the picture.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim Kxx, Kx, Kx2, Kz, Kz2, Kz3 As Integer
        Dim Xl0, Yl0, Xl1, Yl1 As Single
        Dim Rmove As Single     '回転移動距離
        Dim Rdelta As Single
        Dim Gr2 As Graphics
        Dim Tmatdummy(4, 4) As Single
        Gr2 = PictureBox1.CreateGraphics()
        If e.Button = Windows.Forms.MouseButtons.Left Then      'マウスの左ボタンが押された
            If KeyShift > 0 Then
                KindRot = 1
                InitFlag = 2
                Kxx = CInt(Xmouse(2) - Xmouse(1))
                Kx2 = CInt(Ymouse(2) - Ymouse(1))
                ' Drags of 50 pixels or less on both axes do nothing. The start and end points are
                ' not sorted, so the sign of Kxx or Kx2 gives the direction of rotation.
                If Math.Abs(Kxx) > 50 Or Math.Abs(Kx2) > 50 Then
                    '移動限界に対する50/10（標準は1/5の領域を外枠とする）
                    Xl0 = 0.2 * PictureBox1.Width
                    Xl1 = 0.8 * PictureBox1.Width
                    Yl0 = 0.2 * PictureBox1.Height
                    Yl1 = 0.8 * PictureBox1.Height
                    ' And binds tighter than Or, so this tests both points in the top 20% band or
                    ' both in the bottom 20% band.
                    If Ymouse(1) < Yl0 And Ymouse(2) < Yl0 Or Ymouse(1) > Yl1 And Ymouse(2) > Yl1 Then
                        '視点を回転中心軸とし回転
                        Rmove = CSng(3.0 * Kxx / 50.0)
                        TmatrixCalD(0.0#, 0.0#, Rmove, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                    ElseIf Xmouse(1) < Xl0 And Xmouse(2) < Xl0 Or Xmouse(1) > Xl1 And Xmouse(2) > Xl1 Then
                        TmatrixCalD(CSng(3.0 * Kx2 / 50.0), 0.0#, 0.0#, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                    Else
                        '視点とは正反対の軸を中心に回転
                        Rmove = Xmouse(1) + Xmouse(2)
                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then
                            If Rmove < PictureBox1.Width Then
                                Kz2 = 2         '作画枠の左上
                            Else
                                Kz2 = 1         '作画枠の右上
                            End If
                        Else
                            If Rmove < PictureBox1.Width Then
                                Kz2 = 3         '作画枠の左下
                            Else
                                Kz2 = 4         '作画枠の右下
                            End If
                        End If
                        RotateCalc(Kz2, Rdelta)
                        If Kz2 > 0 Then
                            '視点の角度を鉛直方向から計算
                            EyeAngle = CSng(Math.Atan(Eyeh / Rlenmodel) * 180.0# / 3.141593F)
                            '視点とZ軸を水平に変換
                            TmatrixCalE(90.0# - EyeAngle, 0.0#, 0.0#, TransMat)
                            '視点とは正反対の軸を中心に回転Rdelta回転
                            TmatrixCalD(0.0#, 0.0#, Rdelta, Tmatdummy)
                            '座標の複合
                            TmatMulti(TransMat, Tmatdummy)
                            '水平を鉛直に変換
                            TmatrixCalE(EyeAngle - 90.0#, 0.0#, 0.0#, TransMat)
                            TmatMulti(Tmatdummy, TransMat)
                            '移動と回転
                            ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                            ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                        Else
                            ' RotateCalc can clear Kz2, and then no rotation is applied.
                            Exit Sub
                        End If
                    End If
                    ' The rotation is added to TransMatA so that slides and saved frames keep the
                    ' new orientation, and KparamChange 2 keeps the eye height.
                    TmatAcalc(1)
                    KparamChange = 2
                    InitDrawExe()
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                Kx = 0
                KindRot = 0
                DrawFocusRect(Gr2)
                Xl0 = Xmouse(1)
                Yl0 = Ymouse(1)
                Xl1 = Xmouse(2)
                Yl1 = Ymouse(2)
                ' Only a real drag, which leaves KmouseDrag at 2, offers the zoom; a plain click
                ' falls through to the redraw.
                If e.Button = Windows.Forms.MouseButtons.Left And KmouseDrag > 1 Then      'マウスの左ボタンでドラッグした
                    Kxx = CInt(MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大"))
                    If Kxx = MsgBoxResult.Yes Then
                        'はい
                        Xmouse(1) = Xl0
                        Ymouse(1) = Yl0
                        Xmouse(2) = Xl1
                        Ymouse(2) = Yl1
                        MouseCalc()
                        Kz2 = KE1
                        Kz3 = KE2
                        ' The selection flags are saved first so that they can be restored if
                        ' ElemSearch finds nothing.
                        Dim KdrawX(Nelem) As Integer
                        For Kz = Kz2 To Kz3
                            KdrawX(Kz) = KdrawElem(Kz)
                        Next Kz
                        ElemSearch(KE1, KE2)
                        ' KE1 below 1 means ElemSearch found no element, and the previous range
                        ' and flags are put back.
                        If KE1 < 1 Then
                            MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                            KE1 = Kz2
                            KE2 = Kz3
                            For Kz = Kz2 To Kz3
                                KdrawElem(Kz) = KdrawX(Kz)
                            Next Kz
                        Else
                            Kx = 1
                        End If
                    End If
                End If
                ' With no zoom, ReDrawExe repaints the current view, which covers the frame left
                ' on screen.
                If Kx = 0 Then
                    ReDrawExe()
                Else
                    Nstore = Nstore + 1
                    ' KmouseDrag 1 makes DrawExecute keep the current centre and orientation,
                    ' while InitFlag 0 re-derives the axis ranges from the new element range.
                    KmouseDrag = 1
                    InitFlag = 0
                    KparamChange = 1
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    InitDrawExe()
                End If
                KmouseDrag = 0
            End If
        End If
        Gr2.Dispose()
    End Sub

    ''' <summary>
    ''' Prints the title, the label text, the distance and height factors, and the current picture
    ''' scaled to 600 × 450 at (20, 100).
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        'コピー印刷
        Dim Gr1 As Graphics = e.Graphics
        Dim LabX As String
        Dim printFont As New Font("ＭＳ ゴシック", 12)
        Dim printFont2 As New Font("ＭＳ ゴシック", 10)
        Dim printBrush As New SolidBrush(Color.Black)
        Gr1.DrawString(Title, printFont, printBrush, 20, 20)
        Gr1.DrawString(LabBuf, printFont2, printBrush, 20, 40)
        LabX = "    視点とモデルの距離倍率＝"
        LabX = LabX & Str(DistFactor)
        Gr1.DrawString(LabX, printFont2, printBrush, 20, 60)
        LabX = "    視点の高さ倍率＝"
        LabX = LabX & Str(HFactor)
        Gr1.DrawString(LabX, printFont2, printBrush, 20, 80)
        Gr1.DrawImage(PictureBox1.Image, 20, 100, 600, 450)
    End Sub

    ''' <summary>
    ''' Runs on every activation and after the plane-cut form closes; each run takes a new history
    ''' slot. A nonzero KE3DCut(1) forces a full reinitialisation once and is then cleared.
    ''' </summary>
    Private Sub FL3DPos7_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        '領域表示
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
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' KeyShift selects rotation instead of zoom for the mouse handlers.
    ''' </summary>
    Private Sub FL3DPos7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '「Shift」キーが押された場合の検知
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            KeyShift = 1
        End If
    End Sub

    ''' <summary>
    ''' Any key release clears the flag, not only Shift.
    ''' </summary>
    Private Sub FL3DPos7_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        '操作フラグをリセット
        KeyShift = 0
    End Sub

    Private Sub FL3DPos7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Arrays are sized to Npoint and index 0 is unused. Tfp must be sized before CfileInp2
        ' fills it with the time mesh Ktime chosen in FL3DPos5.
        ReDim Xmodel2(Npoint), Ymodel2(Npoint), Zmodel2(Npoint)
        ReDim Xscreen2(Npoint), Yscreen2(Npoint)
        ReDim Xview2(Npoint), Yview2(Npoint), Zview2(Npoint)
        ReDim Xmouse(2), Ymouse(2)
        ReDim Tfp(3 * Npoint)
        If Kscreen = 0 Then
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 160)
        Else
            SetDesktopBounds(0, 0, 810, 651)
            PictureBox1.Size = New Size(600, 450)
        End If
        ' Str adds a leading space for positive numbers; Val ignores it when TextBox7 is read
        ' back.
        TimeWait = 1.0
        TextBox7.Text = Str(TimeWait)
        CfileInp2(Ktime, Fy)
        Label1.Text = Title
        KrearTreat = 1
        KcomSide = 1
        '標準の視点とモデル領域の距離係数を求める
        DispRatio = 1.0# / 19.25
        Rlenmax = 0.0#
        ' DistFactor and HFactor are defaulted only while DistFactor is 0, so values left from an
        ' earlier opening are kept; DispFactor, Carrow and LineWidth are reset every time.
        If DistFactor = 0.0# Then
            DistFactor = 3.0#
            HFactor = 2.0#
        End If
        DispFactor = 1.0#                   'フォームの変数なので毎回設定（後の表示で0のままにしない）
        Carrow = 1.0#
        LineWidth = 2
        ParamDisp()
        ' Nine history slots, 0 to 8, each with flags for elements 1 to Nelem.
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0#
        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Turning off rear-face handling also turns shared sides back on, because SurfaceDraw2 can
    ''' suppress shared sides only when rear handling is on.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        '要素の重なり処理
        KrearTreat = 0
        KcomSide = 1
        RadioButton4.Checked = True
    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        KrearTreat = 1
    End Sub

    ''' <summary>
    ''' Hiding shared sides needs rear-face handling, so it is switched on as well.
    ''' </summary>
    Private Sub RadioButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        '共通辺表示
        KcomSide = 0
        KrearTreat = 1
        RadioButton2.Checked = True
    End Sub

    Private Sub RadioButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.Click
        KcomSide = 1
    End Sub

    ''' <summary>
    ''' Ignored until the first draw has finished. The form is kept at least 810 × 651, the picture
    ''' box is refitted to the client area, and the view is reprojected without being recorded in
    ''' the history.
    ''' </summary>
    Private Sub FL3DPos7_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        Dim GR8 As Graphics
        If InitFlag > 0 Then
            If Me.Width < 810 Then Me.Width = 810
            If Me.Height < 651 Then Me.Height = 651
            PictureBox1.Size = New Size(ClientSize.Width - 184, ClientSize.Height - 160)
            InitFlag = 2
            KparamChange = 1
            KindRot = 1
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            GR8 = Graphics.FromImage(PictureBox1.Image)
            DrawAreaSet()
            GR8.Clear(Color.White)
            DrawExecute(GR8)
            GR8.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the user confirms the dialog, which is how Button11 tells OK from cancel.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

    ''' <summary>
    ''' Opens the MouseShift form without blocking; unlike Button14, nothing is redrawn when it
    ''' closes.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Dim FP3ms As New MouseShift()
        FP3ms.Show()
    End Sub
End Class
