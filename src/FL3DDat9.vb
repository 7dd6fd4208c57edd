' Reads two element-model data files, a base and an added one, into the shared FL3DCom state,
' previews both, and joins them into one model held in FL3DCom. Each DfileInputU call overwrites
' FL3DCom, so Button1_Click first snapshots the base model with DataStore1 and the added model
' with DataStore2. It then runs ReNumPoint, Assemble and DfilePrep in that order to rebuild the
' node coordinates, the element connectivity, and the base boundary and material data. With the
' second radio option, NewData2 first shifts the added model so that a chosen node lands on a
' chosen base node. Button5_Click computes one shared center and scale over both files before
' Picture1Draw and Picture2Draw draw each file, so both previews use the same view.
Imports System.Math


Public Class FL3DDat9
    ''' <summary>
    ''' Fields ending in 1 hold the base model copied by DataStore1 and are written back into
    ''' FL3DCom by ReNumPoint and DfilePrep. Fields ending in 2 hold only the added model's element
    ''' node lists, coordinates and counts from DataStore2.
    ''' </summary>
    Private Title1 As String
    Private IncVisc1 As Integer
    Private InitDataT1 As Integer
    Private InitDataV1 As Integer
    Private KBodyForce1 As Integer
    ''' <summary>
    ''' 0 joins the models by coordinates alone. 1 (the second radio button) also takes a joining
    ''' node number in each model: KP3base in the base and KP3add in the added model, both counted
    ''' from 1.
    ''' </summary>
    Private KindAssem3 As Integer
    Private KP3add As Integer
    Private KP3base As Integer
    Private Kvisc1 As Integer
    Private NboundP1 As Integer
    Private NboundS1 As Integer
    Private NBtempP1 As Integer
    Private NBtempS1 As Integer
    Private Nelem1 As Integer
    Private Nelem2 As Integer
    Private Nflux1 As Integer
    Private Npoint1 As Integer
    Private Npoint2 As Integer
    Private Ctherm1 As Single
    Private Rou1 As Single
    Private Rmyu1 As Single
    Private Rlamda1 As Single
    ''' <summary>
    ''' Largest span over both files, computed in Button5_Click. DrawExecute restores it into
    ''' FL3DCom.Rlenmax so both previews use the same scale.
    ''' </summary>
    Private Rlenmaxb As Single
    Private JfixP1(,) As Integer
    Private JfixS1(,) As Integer
    Private KsurfFlux1(,) As Integer
    Private KsurfRest1(,) As Integer
    Private KsurfTrest1(,) As Integer
    Private NNelem1(,) As Integer
    Private NNelem2(,) As Integer
    Private NrestP1() As Integer
    Private NTrestP1() As Integer
    ''' <summary>
    ''' Filled by ReNumPoint: for each added-model node number, the number that node gets in the
    ''' combined model.
    ''' </summary>
    Private NumPoint2() As Integer
    Private Accel1(3) As Single
    Private Avisc1(5) As Single
    Private Pnorm1() As Single
    Private TempFixP1() As Single
    Private TempFixS1() As Single
    Private TempInit1() As Single
    Private VfixP1(,) As Single
    Private VfixS1(,) As Single
    Private Vinit1(,) As Single
    Private Xdata1() As Single
    Private Ydata1() As Single
    Private Zdata1() As Single
    Private Xdata2() As Single
    Private Ydata2() As Single
    Private Zdata2() As Single
    ''' <summary>
    ''' Builds the combined connectivity. Base elements keep their numbers and node numbers. Added
    ''' elements follow as Nelem1+1 to Nelem1+Nelem2, with each node number mapped through
    ''' NumPoint2, so ReNumPoint must have run first. Example: with Nelem1 = 10, the added model's
    ''' element 1 becomes element 11.
    ''' </summary>
    Private Sub Assemble()
        Dim i, j As Integer
        '
        '  合成要素数と構造節点属性データを設定する
        '
        '  ベース構造の要素をコピー
        FL3DCom.Nelem = Nelem1 + Nelem2
        ' ReDim without Preserve drops the added model's connectivity still held in FL3DCom;
        ' NNelem2 keeps its copy.
        ReDim FL3DCom.NNelem(FL3DCom.Nelem, 20)
        For i = 1 To Nelem1
            For j = 1 To 20
                FL3DCom.NNelem(i, j) = NNelem1(i, j)
            Next
        Next
        '  追加構造の要素をコピー
        FL3DCom.Nelem = Nelem1
        For i = 1 To Nelem2
            FL3DCom.Nelem = FL3DCom.Nelem + 1
            For j = 1 To 20
                FL3DCom.NNelem(FL3DCom.Nelem, j) = NumPoint2(NNelem2(i, j))
            Next
        Next
        '
    End Sub

    ''' <summary>
    ''' Copies the base model just read into FL3DCom into the fields ending in 1, because the next
    ''' DfileInputU call replaces FL3DCom. Arrays are sized from FL3DCom's counts first, so a zero
    ''' count leaves an array with only index 0 and its copy loop is skipped.
    ''' </summary>
    Private Sub DataStore1()
        Dim i, j, k As Integer
        ReDim NNelem1(FL3DCom.Nelem, 20)
        ReDim Xdata1(FL3DCom.Npoint)
        ReDim Ydata1(FL3DCom.Npoint)
        ReDim Zdata1(FL3DCom.Npoint)
        ReDim NrestP1(FL3DCom.NboundP)
        ReDim JfixP1(FL3DCom.NboundP, 4)
        ReDim VfixP1(FL3DCom.NboundP, 4)
        ReDim KsurfRest1(FL3DCom.NboundS, 2)
        ReDim JfixS1(FL3DCom.NboundS, 4)
        ReDim VfixS1(FL3DCom.NboundS, 4)
        ReDim NTrestP1(FL3DCom.NBtempP)
        ReDim TempFixP1(FL3DCom.NBtempP)
        ReDim KsurfTrest1(FL3DCom.NBtempS, 2)
        ReDim TempFixS1(FL3DCom.NBtempS)
        ReDim KsurfFlux1(FL3DCom.Nflux, 2)
        ReDim Pnorm1(FL3DCom.Nflux)
        ReDim TempInit1(FL3DCom.Npoint)
        ' Sized with 4 columns, but only columns 1 to Ndim are filled below.
        ReDim Vinit1(FL3DCom.Npoint, 4)
        '
        '  計算タイトル
        Title1 = FL3DCom.Title
        '
        '  要素構造データと節点座標データをストアする
        '
        '   要素の節点配列データ（KUCAVITY 用）
        For j = 1 To FL3DCom.Nelem
            For k = 1 To 20
                NNelem1(j, k) = FL3DCom.NNelem(j, k)
            Next
        Next
        '   節点座標データ
        For i = 1 To FL3DCom.Npoint
            Xdata1(i) = FL3DCom.Xdata(i)
            Ydata1(i) = FL3DCom.Ydata(i)
            Zdata1(i) = FL3DCom.Zdata(i)
        Next
        '
        '  固定点データをストアする
        '
        If FL3DCom.NboundP > 0 Then
            For i = 1 To FL3DCom.NboundP
                NrestP1(i) = FL3DCom.NrestP(i)
                For j = 1 To 4
                    JfixP1(i, j) = FL3DCom.JfixP(i, j)
                    VfixP1(i, j) = FL3DCom.VfixP(i, j)
                Next
            Next
        End If
        If FL3DCom.NboundS > 0 Then
            For i = 1 To FL3DCom.NboundS
                KsurfRest1(i, 1) = FL3DCom.KsurfRest(i, 1)
                KsurfRest1(i, 2) = FL3DCom.KsurfRest(i, 2)
                For j = 1 To 4
                    JfixS1(i, j) = FL3DCom.JfixS(i, j)
                    VfixS1(i, j) = FL3DCom.VfixS(i, j)
                Next
            Next
        End If
        '
        '  温度固定境界属性データをストアする
        '
        If FL3DCom.IncVisc = 1 Then
            If FL3DCom.NBtempP > 0 Then
                For i = 1 To FL3DCom.NBtempP
                    NTrestP1(i) = FL3DCom.NTrestP(i)
                    TempFixP1(i) = FL3DCom.TempFixP(i)
                Next
            End If
            If FL3DCom.NBtempS > 0 Then
                For i = 1 To FL3DCom.NBtempS
                    KsurfTrest1(i, 1) = FL3DCom.KsurfTrest(i, 1)
                    KsurfTrest1(i, 2) = FL3DCom.KsurfTrest(i, 2)
                    TempFixS1(i) = FL3DCom.TempFixS(i)
                Next
            End If
        End If
        '
        '  流入境界属性データをストアする
        '
        If FL3DCom.Nflux > 0 Then
            For i = 1 To FL3DCom.Nflux
                KsurfFlux1(i, 1) = FL3DCom.KsurfFlux(i, 1)
                KsurfFlux1(i, 2) = FL3DCom.KsurfFlux(i, 2)
                Pnorm1(i) = FL3DCom.Pnorm(i)
            Next
        End If
        '
        '  流体の物理量データデータをストアする
        '
        Rou1 = FL3DCom.Rou
        Ctherm1 = FL3DCom.Ctherm
        Rlamda1 = FL3DCom.Rlamda
        Rmyu1 = FL3DCom.Rmyu
        If FL3DCom.IncVisc = 1 Then
            If FL3DCom.Kvisc > 0 Then
                ' Avisc is indexed from 0, unlike the other arrays here, which are used from 1.
                For i = 0 To 5
                    Avisc1(i) = FL3DCom.Avisc(i)
                Next
            End If
        End If
        '
        '  体積力（加速度）データデータをストアする
        '
        If FL3DCom.KBodyForce > 0 Then
            For i = 1 To 3
                Accel1(i) = FL3DCom.Accel(i)
            Next
        End If
        '
        '  初期条件データをストアする
        '
        If FL3DCom.IncVisc = 1 Then
            If FL3DCom.InitDataV > 0 Then
                For i = 1 To FL3DCom.Npoint
                    For j = 1 To FL3DCom.Ndim
                        Vinit1(i, j) = FL3DCom.Vinit(i, j)
                    Next
                Next
            End If
            If FL3DCom.InitDataT > 0 Then
                For i = 1 To FL3DCom.Npoint
                    TempInit1(i) = FL3DCom.TempInit(i)
                Next
            End If
        End If
        '
        '   解放要素のデータをストアする
        '
        IncVisc1 = FL3DCom.IncVisc
        Nelem1 = FL3DCom.Nelem
        Npoint1 = FL3DCom.Npoint
        NboundP1 = FL3DCom.NboundP
        NboundS1 = FL3DCom.NboundS
        NBtempP1 = FL3DCom.NBtempP
        NBtempS1 = FL3DCom.NBtempS
        Nflux1 = FL3DCom.Nflux
        Kvisc1 = FL3DCom.Kvisc
        KBodyForce1 = FL3DCom.KBodyForce
        InitDataV1 = FL3DCom.InitDataV
        InitDataT1 = FL3DCom.InitDataT
        '
    End Sub
    ''' <summary>
    ''' Keeps only the added model's element node lists, coordinates and counts. Its boundary,
    ''' material and initial data are not stored, so the combined model takes all of those from the
    ''' base.
    ''' </summary>
    Private Sub DataStore2()
        Dim i, j As Integer
        ReDim NNelem2(FL3DCom.Nelem, 20)
        ReDim Xdata2(FL3DCom.Npoint)
        ReDim Ydata2(FL3DCom.Npoint)
        ReDim Zdata2(FL3DCom.Npoint)
        '
        '  要素構造データと節点座標データをストアする
        '
        '   要素の節点配列データ（KUCAVITY 用）
        For i = 1 To FL3DCom.Nelem
            For j = 1 To 20
                NNelem2(i, j) = FL3DCom.NNelem(i, j)
            Next
        Next
        '   節点座標データ
        For i = 1 To FL3DCom.Npoint
            Xdata2(i) = FL3DCom.Xdata(i)
            Ydata2(i) = FL3DCom.Ydata(i)
            Zdata2(i) = FL3DCom.Zdata(i)
        Next
        '
        '   解放要素のデータをストアする
        '
        Nelem2 = FL3DCom.Nelem
        Npoint2 = FL3DCom.Npoint
        '
    End Sub

    ''' <summary>
    ''' Writes the base model's title, counts, boundary conditions, material data and initial values
    ''' back into FL3DCom after ReNumPoint and Assemble. kh returns 0 on success. It returns -1,
    ''' with nothing changed, when the stored viscosity flag differs from FL3DCom.IncVisc, which at
    ''' this point holds the added file's flag.
    ''' </summary>
    Private Sub DfilePrep(ByRef kh As Integer)
        Dim i, j As Integer
        '
        '  合成構造の解析用データをデータへと変換する
        '
        kh = 0
        If IncVisc1 <> FL3DCom.IncVisc Then
            kh = -1
            Exit Sub
        End If
        '
        '  データの作成
        '
        FL3DCom.IncVisc = IncVisc1
        FL3DCom.Title = Title1
        FL3DCom.IncVisc = IncVisc1
        '
        '  境界属性データをコピーする
        '
        FL3DCom.NboundP = NboundP1
        FL3DCom.NboundS = NboundS1
        FL3DCom.NBtempP = NBtempP1
        FL3DCom.NBtempS = NBtempS1
        FL3DCom.Nflux = Nflux1
        '
        '  流体の物理量データデータをコピーする
        '
        FL3DCom.Rou = Rou1
        FL3DCom.Ctherm = Ctherm1
        FL3DCom.Rlamda = Rlamda1
        FL3DCom.Rmyu = Rmyu1
        FL3DCom.Kvisc = Kvisc1
        FL3DCom.KBodyForce = KBodyForce1
        FL3DCom.InitDataV = InitDataV1
        FL3DCom.InitDataT = InitDataT1
        '
        '  境界属性データの設定
        '
        '  ステアーデータのコピー
        FL3DCom.Ngaus = 3
        ' Boundary arrays are resized to the base counts, so any added-model boundary entries left
        ' by the last read are discarded.
        ReDim FL3DCom.NrestP(FL3DCom.NboundP)
        ReDim FL3DCom.JfixP(FL3DCom.NboundP, 4)
        ReDim FL3DCom.VfixP(FL3DCom.NboundP, 4)
        ReDim FL3DCom.KsurfRest(FL3DCom.NboundS, 2)
        ReDim FL3DCom.JfixS(FL3DCom.NboundS, 4)
        ReDim FL3DCom.VfixS(FL3DCom.NboundS, 4)
        ReDim FL3DCom.NTrestP(FL3DCom.NBtempP)
        ReDim FL3DCom.TempFixP(FL3DCom.NBtempP)
        ReDim FL3DCom.KsurfTrest(FL3DCom.NBtempS, 2)
        ReDim FL3DCom.TempFixS(FL3DCom.NBtempS)
        ReDim FL3DCom.KsurfFlux(FL3DCom.Nflux, 2)
        ReDim FL3DCom.Pnorm(FL3DCom.Nflux)
        ' Sized to the combined node count, while the copies below fill only the first Npoint1
        ' nodes. Nodes appended by ReNumPoint therefore start with zero initial values, since
        ' ReDim without Preserve zeroes the array.
        ReDim FL3DCom.TempInit(FL3DCom.Npoint)
        ReDim FL3DCom.Vinit(FL3DCom.Npoint, FL3DCom.Ndim)
        '
        '  固定点データをコピーする
        '
        If FL3DCom.NboundP > 0 Then
            For i = 1 To FL3DCom.NboundP
                FL3DCom.NrestP(i) = NrestP1(i)
                For j = 1 To 4
                    FL3DCom.JfixP(i, j) = JfixP1(i, j)
                    FL3DCom.VfixP(i, j) = VfixP1(i, j)
                Next
            Next
        End If
        If FL3DCom.NboundS > 0 Then
            For i = 1 To FL3DCom.NboundS
                FL3DCom.KsurfRest(i, 1) = KsurfRest1(i, 1)
                FL3DCom.KsurfRest(i, 2) = KsurfRest1(i, 2)
                For j = 1 To 4
                    FL3DCom.JfixS(i, j) = JfixS1(i, j)
                    FL3DCom.VfixS(i, j) = VfixS1(i, j)
                Next
            Next
        End If
        '
        '  流入境界属性データをコピーする
        '
        If FL3DCom.Nflux > 0 Then
            For i = 1 To FL3DCom.Nflux
                FL3DCom.KsurfFlux(i, 1) = KsurfFlux1(i, 1)
                FL3DCom.KsurfFlux(i, 2) = KsurfFlux1(i, 2)
                FL3DCom.Pnorm(i) = Pnorm1(i)
            Next
        End If
        '
        '  温度固定境界属性データをコピーする
        '
        If FL3DCom.IncVisc = 1 Then
            If FL3DCom.NBtempP > 0 Then
                For i = 1 To FL3DCom.NBtempP
                    FL3DCom.NTrestP(i) = NTrestP1(i)
                    FL3DCom.TempFixP(i) = TempFixP1(i)
                Next
            End If
            If FL3DCom.NBtempS > 0 Then
                For i = 1 To FL3DCom.NBtempS
                    FL3DCom.KsurfTrest(i, 1) = KsurfTrest1(i, 1)
                    FL3DCom.KsurfTrest(i, 2) = KsurfTrest1(i, 2)
                    FL3DCom.TempFixS(i) = TempFixS1(i)
                Next
            End If
            '
            '  流体の物理量データデータをコピーする
            '
            If FL3DCom.Kvisc > 0 Then
                ' Avisc and Accel are written in place without a ReDim, so they reuse the arrays
                ' left by the last DfileInputU.
                For i = 0 To 5
                    FL3DCom.Avisc(i) = Avisc1(i)
                Next
            End If
        End If
        '
        '  体積力（加速度）データデータをコピーする
        '
        If FL3DCom.KBodyForce > 0 Then
            For i = 1 To 3
                FL3DCom.Accel(i) = Accel1(i)
            Next
        End If
        '
        '  初期条件データをコピーする
        '
        If FL3DCom.IncVisc = 1 Then
            If FL3DCom.InitDataV > 0 Then
                For i = 1 To Npoint1
                    For j = 1 To FL3DCom.Ndim
                        FL3DCom.Vinit(i, j) = Vinit1(i, j)
                    Next
                Next
            End If
            If FL3DCom.InitDataT > 0 Then
                For i = 1 To Npoint1
                    FL3DCom.TempInit(i) = TempInit1(i)
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Draws the model currently in FL3DCom into gr and circles node n1 when n1 is positive. It
    ''' relies on CenterPos and Rlenmaxb set by Button5_Click, so both previews share one origin and
    ''' scale. The steps run in order: centering, rotation, scaling, perspective projection,
    ''' inner-edge check, optional depth sorting, then surface drawing.
    ''' </summary>
    Private Sub DrawExecute(ByVal n1 As Integer, ByRef gr As Graphics)
        Dim i As Integer
        Dim r1 As Single
        Dim b2 As Brush
        '
        '   要素辺の数のチェック
        '
        ReDim FL3DCom.KSelem(FL3DCom.Nelem, 6)
        '
        Dim fn1 As New Font("ＭＳ ゴシック", 8.0F)
        b2 = New SolidBrush(Color.Black)
        '

        FL3DCom.Elem3DPrep()
        '
        '   図面の大きさを設定する
        '
        FL3DCom.DistFactor = 3.0F
        FL3DCom.HFactor = 2.0F
        FL3DCom.ZRotate = 30.0F
        ' Using the combined span instead of this model's own keeps both previews at the same
        ' scale.
        FL3DCom.Rlenmax = Rlenmaxb
        '
        '   新たに原点を設定する
        '
        For i = 1 To FL3DCom.Npoint
            FL3DCom.Xmodel(i) = FL3DCom.Xdata(i) - FL3DCom.CenterPos(1)
            FL3DCom.Ymodel(i) = FL3DCom.Ydata(i) - FL3DCom.CenterPos(2)
            FL3DCom.Zmodel(i) = FL3DCom.Zdata(i) - FL3DCom.CenterPos(3)
        Next
        '
        '   視点関連の設定
        '
        FL3DCom.Eyeh = FL3DCom.Rlenmax * FL3DCom.HFactor
        '
        '  モデル変換
        '
        FL3DCom.TmatrixCalD(0!, 0!, FL3DCom.ZRotate, FL3DCom.TransMat)
        FL3DCom.ModelTrans(FL3DCom.Npoint, FL3DCom.Xmodel, FL3DCom.Ymodel, FL3DCom.Zmodel)
        Application.DoEvents()
        '
        '   図のための改めての拡大率Aと平行移動data3を計算する
        '
        FL3DCom.Rlenmodel = FL3DCom.Rlenmax * FL3DCom.DistFactor
        FL3DCom.CoordiChange(FL3DCom.Rlenmodel)
        Application.DoEvents()
        '
        '   カメラ座標変換と透視変換
        '
        r1 = 0.8 * FL3DCom.Rlenmax
        FL3DCom.PerspecCalc(FL3DCom.KE1, FL3DCom.KE2, r1, FL3DCom.Xview, FL3DCom.Yview, FL3DCom.Zview, FL3DCom.Xscreen, FL3DCom.Yscreen)
        Application.DoEvents()
        '
        '   ２辺が共通でない要素辺はインナー辺とする
        '
        FL3DCom.InnerCheck2(FL3DCom.KE1, FL3DCom.KE2)
        Application.DoEvents()
        '   手前判定
        If FL3DCom.KrearTreat > 0 Then
            FL3DCom.EyeCheck(FL3DCom.KE1, FL3DCom.KE2)
            '   面のソーティング
            FL3DCom.SurfSort(FL3DCom.KE1, FL3DCom.KE2)
            Application.DoEvents()
        End If

        gr.DrawString(FL3DCom.Title, fn1, b2, 4, 4)
        fn1.Dispose()
        b2.Dispose()
        '
        '   陰線消去しながら面を描く
        '
        Call SurfaceDraw1(gr, FL3DCom.KE1, FL3DCom.KE2, 1, n1)
        Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Shifts every added-model node by the vector from added node KP3add to base node KP3base.
    ''' That node then lands exactly on the base node, and ReNumPoint later merges the two. Example:
    ''' base node at (1, 2, 0) and added node at (0, 0, 0) move every added node by (1, 2, 0). Needs
    ''' the coordinates stored by DataStore1 and DataStore2.
    ''' </summary>
    Private Sub NewData2()
        Dim i As Integer
        Dim dx, dy, dz As Single
        dx = Xdata1(KP3base) - Xdata2(KP3add)
        dy = Ydata1(KP3base) - Ydata2(KP3add)
        dz = Zdata1(KP3base) - Zdata2(KP3add)
        For i = 1 To Npoint2
            Xdata2(i) = Xdata2(i) + dx
            Ydata2(i) = Ydata2(i) + dy
            Zdata2(i) = Zdata2(i) + dz
        Next
    End Sub

    ''' <summary>
    ''' Rereads the base file into FL3DCom and draws it in PictureBox1, marking KP3base when joining
    ''' by node. A read error or an out-of-range node number shows a message and stops before
    ''' anything is drawn.
    ''' </summary>
    Private Sub Picture1Draw()
        Dim kh As Integer
        Dim np As Integer
        '
        Dim gr1 As Graphics = PictureBox1.CreateGraphics()
        '
        '  ベース構造データファイルが存在していれば描画する
        '
        If IO.File.Exists(FL3DCom.Fm) = True Then
            kh = 0
            Try
                FL3DCom.DfileInputU(FL3DCom.Fm)
            Catch ex As Exception
                kh = -1
            End Try
            If kh < 0 Then
                MsgBox("ベース構造ファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
                gr1.Dispose()
                Exit Sub
            End If
            ' np stays 0 when no joining node is requested, since VB starts local Integers at 0,
            ' and DrawExecute then draws no marker.
            If KindAssem3 > 0 Then
                np = KP3base
                ' The range check uses the node count of the file just read.
                If np < 1 Or np > FL3DCom.Npoint Then
                    MsgBox("結合点の節点番号にエラーがあります！", MsgBoxStyle.OkOnly, "結合点設定エラー")
                    gr1.Dispose()
                    Exit Sub
                End If
            End If
            Application.DoEvents()
            gr1.Clear(Color.White)
            DrawExecute(np, gr1)
        Else
            MsgBox("ベースファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
        End If
        gr1.Dispose()
    End Sub

    ''' <summary>
    ''' Same steps as Picture1Draw, using the added file, PictureBox2 and KP3add.
    ''' </summary>
    Private Sub Picture2Draw()
        Dim kh As Integer
        Dim np As Integer
        '
        Dim gr1 As Graphics = PictureBox2.CreateGraphics()
        '
        '  追加構造データファイルが存在していれば描画する
        '
        If IO.File.Exists(FL3DCom.Fadd) = True Then
            kh = 0
            Try
                FL3DCom.DfileInputU(FL3DCom.Fadd)
            Catch ex As Exception
                kh = -1
            End Try
            If kh < 0 Then
                MsgBox("追加構造ファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
                gr1.Dispose()
                Exit Sub
            End If
            If KindAssem3 > 0 Then
                np = KP3add
                If np < 1 Or np > FL3DCom.Npoint Then
                    MsgBox("結合点の節点番号にエラーがあります！", MsgBoxStyle.OkOnly, "結合点設定エラー")
                    gr1.Dispose()
                    Exit Sub
                End If
            End If
            Application.DoEvents()
            gr1.Clear(Color.White)
            DrawExecute(np, gr1)
        Else
            MsgBox("追加ファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
        End If
        gr1.Dispose()
    End Sub


    ''' <summary>
    ''' Builds the combined node list. Base nodes keep numbers 1 to Npoint1. Each added node either
    ''' reuses the first base node whose x, y and z each differ from it by less than dr, or is
    ''' appended after the last kept node. Only base nodes are searched, not added nodes appended
    ''' earlier. NumPoint2 records each outcome for Assemble.
    ''' </summary>
    Private Sub ReNumPoint(ByVal rlenb As Single)
        Dim i, m, npadd, nd As Integer
        Dim dx, dy, dz, dxx, dyy, dzz, dr As Single
        '
        '  追加構造内の重複節点を統合し節点を再番号付けする
        '
        dr = rlenb * 0.1
        '   節点数と座標データの計算
        FL3DCom.Npoint = Npoint1 + Npoint2
        ' Arrays are sized for the case of no shared nodes. Npoint then counts only the nodes
        ' actually kept, so entries above it stay unused.
        ReDim NumPoint2(Npoint2)
        ReDim FL3DCom.Xdata(FL3DCom.Npoint)
        ReDim FL3DCom.Ydata(FL3DCom.Npoint)
        ReDim FL3DCom.Zdata(FL3DCom.Npoint)
        For i = 1 To Npoint1
            FL3DCom.Xdata(i) = Xdata1(i)
            FL3DCom.Ydata(i) = Ydata1(i)
            FL3DCom.Zdata(i) = Zdata1(i)
        Next
        FL3DCom.Npoint = Npoint1
        For i = 1 To Npoint2
            dx = Xdata2(i)
            dy = Ydata2(i)
            dz = Zdata2(i)
            npadd = 0
            For m = 1 To Npoint1
                dxx = Abs(dx - FL3DCom.Xdata(m))
                dyy = Abs(dy - FL3DCom.Ydata(m))
                dzz = Abs(dz - FL3DCom.Zdata(m))
                ' Each axis is tested separately, so the match region is a cube of half-width dr
                ' rather than a sphere.
                If dxx < dr And dyy < dr And dzz < dr Then
                    nd = m
                    npadd = 1
                    Exit For
                End If
            Next
            If npadd = 0 Then
                FL3DCom.Npoint = FL3DCom.Npoint + 1
                FL3DCom.Xdata(FL3DCom.Npoint) = dx
                FL3DCom.Ydata(FL3DCom.Npoint) = dy
                FL3DCom.Zdata(FL3DCom.Npoint) = dz
                nd = FL3DCom.Npoint
            End If
            NumPoint2(i) = nd
        Next
    End Sub

    ''' <summary>
    ''' Finds the smallest squared edge length over every element in FL3DCom. It uses twelve edges
    ''' per element, built from positions 1, 3, 5, 7 and 13, 15, 17, 19 of each 20-entry node list.
    ''' ik = 0 on entry means no value yet, so the first edge sets rlenmin. Afterwards ik stays 1,
    ''' which lets Button1_Click call this once per model and keep the minimum over both. The caller
    ''' takes the square root.
    ''' </summary>
    Private Sub SLengthCalc(ByRef ik As Integer, ByRef rlenmin As Single)
        Dim i, j, k, n1, np1, [is], ie As Integer
        Dim dx, dy, dz, r As Single

        For j = 1 To FL3DCom.Nelem
            For k = 1 To 2
                Select Case k
                    Case 1
                        [is] = 1
                        ie = 8
                    Case 2
                        [is] = 13
                        ie = 20
                End Select
                For i = [is] To ie Step 2
                    n1 = FL3DCom.NNelem(j, i)
                    ' Past the last position the next node wraps to the first of its ring, giving
                    ' edges 1-3, 3-5, 5-7, 7-1 and 13-15, 15-17, 17-19, 19-13.
                    np1 = i + 2
                    If np1 > ie Then
                        Select Case k
                            Case 1
                                np1 = 1
                            Case 2
                                np1 = 13
                        End Select
                    End If
                    np1 = FL3DCom.NNelem(j, np1)
                    dx = FL3DCom.Xdata(n1) - FL3DCom.Xdata(np1)
                    dy = FL3DCom.Ydata(n1) - FL3DCom.Ydata(np1)
                    dz = FL3DCom.Zdata(n1) - FL3DCom.Zdata(np1)
                    r = dx * dx + dy * dy + dz * dz
                    If ik = 0 Then
                        ik = 1
                        rlenmin = r
                    Else
                        If r < rlenmin Then rlenmin = r
                    End If
                Next
            Next
            ' Pairs position i with position i + 12, joining 1, 3, 5, 7 to 13, 15, 17, 19.
            For i = 1 To 7 Step 2
                n1 = FL3DCom.NNelem(j, i)
                np1 = FL3DCom.NNelem(j, i + 12)
                dx = FL3DCom.Xdata(n1) - FL3DCom.Xdata(np1)
                dy = FL3DCom.Ydata(n1) - FL3DCom.Ydata(np1)
                dz = FL3DCom.Zdata(n1) - FL3DCom.Zdata(np1)
                r = dx * dx + dy * dy + dz * dz
                If r < rlenmin Then rlenmin = r
            Next
        Next

    End Sub
    ''' <summary>
    ''' Draws the NSdraw surfaces in the order given by KEorder (element) and KSorder (face). Each
    ''' 8-point outline is filled in white through PaintExe with the given kind. Afterwards node n1,
    ''' if positive, is circled in red with a radius of 4.
    ''' </summary>
    Sub SurfaceDraw1(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, ByVal kind As Integer, ByVal n1 As Integer)
        '
        '   このサブは1個の面を描く
        '   k1: 描く最初の面番号
        '  k2: 描く最後の面番号
        '  kind:  0  面の番号を示す
        '      1   面を描く
        Dim i4, n2, j2 As Integer
        Dim x0, y0 As Single
        Dim r1, r2 As Single
        Dim nn As Integer
        '
        '  対象となる面の座標変換
        '
        For n2 = 1 To FL3DCom.NSdraw
            j2 = FL3DCom.KEorder(n2)
            i4 = FL3DCom.KSorder(n2)
            Call FL3DCom.SurfaceSet(j2, i4, FL3DCom.KsurfPoint)
            ' j2 is reused as the point counter only after SurfaceSet has taken it as the element
            ' number.
            For j2 = 1 To 8
                nn = FL3DCom.KsurfPoint(j2)
                x0 = FL3DCom.Xscreen(nn)
                y0 = FL3DCom.Yscreen(nn)
                Call FL3DCom.XYCalc(x0, y0)
                FL3DCom.Xdraw(j2) = x0
                FL3DCom.Ydraw(j2) = y0
            Next
            Call FL3DCom.PaintExe(gr, 8, Color.White, kind)
        Next
        '
        '  ベース構造の結合点を指定する
        '
        If n1 > 0 Then
            x0 = FL3DCom.Xscreen(n1)
            y0 = FL3DCom.Yscreen(n1)
            Call FL3DCom.XYCalc(x0, y0)
            r1 = 4.0F
            r2 = 2.0F * r1
            gr.DrawEllipse(Pens.Red, x0 - r1, y0 - r1, r2, r2)
        End If


    End Sub

    ''' <summary>
    ''' Runs the merge. It checks that both files open, reads and snapshots the base, reads and
    ''' snapshots the added file, then optionally aligns the joining nodes. It then merges the
    ''' nodes, assembles the elements and restores the base data into FL3DCom. Any failure before
    ''' the merge shows a message and leaves the form open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim kh, ik As Integer
        Dim dd As Single

        '
        FL3DCom.Fm = TextBox1.Text
        FL3DCom.Fadd = TextBox2.Text
        Try
            Dim sr As New IO.StreamReader(FL3DCom.Fm)
            sr.Close()
        Catch ex As Exception
            FL3DCom.KfileOK = 0
            MsgBox("ベース構造ファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
            Exit Sub
        End Try
        Try
            Dim sr As New IO.StreamReader(FL3DCom.Fadd)
            sr.Close()
        Catch ex As Exception
            FL3DCom.KfileOK = 0
            MsgBox("追加構造ファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
            Exit Sub
        End Try
        '
        '
        kh = 0
        Try
            FL3DCom.DfileInputU(FL3DCom.Fm)
        Catch ex As Exception
            kh = -1
        End Try
        If kh < 0 Then
            FL3DCom.KfileOK = 0
            MsgBox("ベース構造ファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        Application.DoEvents()

        '   近接面の探索
        ik = 0
        Call SLengthCalc(ik, dd)

        Call DataStore1()

        kh = 0
        Try
            FL3DCom.DfileInputU(FL3DCom.Fadd)
        Catch ex As Exception
            kh = -1
        End Try
        If kh < 0 Then
            FL3DCom.KfileOK = 0
            MsgBox("追加構造ファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        Application.DoEvents()

        ' IncVisc1 was saved by DataStore1, while FL3DCom.IncVisc now holds the added file's flag.
        If IncVisc1 <> FL3DCom.IncVisc Then
            MsgBox("２つの構造ファイルで粘性の有無が異なります！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If

        '   近接面の探索
        Call SLengthCalc(ik, dd)
        ' dd was a squared length until here.
        dd = Sqrt(dd)
        ' Must follow the added file's read and precede NewData2, which shifts the stored
        ' coordinates.
        Call DataStore2()
        '
        If KindAssem3 > 0 Then
            ' Val gives 0 for non-numeric text, which then fails the range check.
            KP3base = Val(TextBox3.Text)
            KP3add = Val(TextBox4.Text)
            kh = 0
            If KP3base < 1 Or KP3base > Npoint1 Then kh = 1
            If KP3add < 1 Or KP3add > Npoint2 Then kh = 1
            If kh > 0 Then
                MsgBox("結合点の節点番号にエラーがあります！", MsgBoxStyle.OkOnly, "結合点設定エラー")
                Exit Sub
            End If
            Call NewData2()
        End If
        '

        Call ReNumPoint(dd)
        Call Assemble()
        Call DfilePrep(kh)
        '
        FL3DCom.KdataChange = 1
        If MsgBox("合成構造を解析用データファイルへ出力しますか？", MsgBoxStyle.YesNo, "計算終了確認") = MsgBoxResult.Yes Then
            FL3DCom.InOut = 1
            Dim fl As New AnalDat6
            fl.Show()
        End If
        ' The form closes whichever answer is given; the combined model stays in FL3DCom.
        Me.Close()


    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' KfileOK is cleared before the dialog and set only by OpenFileDialog1_FileOk, so cancelling
    ''' leaves Fm and TextBox1 unchanged.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        '
        FL3DCom.KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        '
        '初期表示するファイルの種類の選択(1が最初）
        OpenFileDialog1.FilterIndex = 2

        OpenFileDialog1.FileName = FL3DCom.Fm
        OpenFileDialog1.ShowDialog()
        If FL3DCom.KfileOK > 0 Then
            FL3DCom.Fm = OpenFileDialog1.FileName
            TextBox1.Text = FL3DCom.Fm
        End If
    End Sub

    ''' <summary>
    ''' Same steps as Button3_Click, for the added file and TextBox2.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        '
        FL3DCom.KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        '
        '初期表示するファイルの種類の選択(1が最初）
        OpenFileDialog1.FilterIndex = 2

        OpenFileDialog1.FileName = FL3DCom.Fadd
        OpenFileDialog1.ShowDialog()
        If FL3DCom.KfileOK > 0 Then
            FL3DCom.Fadd = OpenFileDialog1.FileName
            TextBox2.Text = FL3DCom.Fadd
        End If

    End Sub

    ''' <summary>
    ''' Calls TmpFileIn when no base path is set, shows both paths, and starts in coordinate-only
    ''' joining mode with the joining-node inputs hidden.
    ''' </summary>
    Private Sub FL3DDat9_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If FL3DCom.Fm = "" Then
            FL3DCom.TmpFileIn()
        End If
        TextBox1.Text = FL3DCom.Fm
        TextBox2.Text = FL3DCom.Fadd
        KindAssem3 = 0
        RadioButton1.Checked = True
        Label5.Visible = False
        Label6.Visible = False
        TextBox3.Visible = False
        TextBox4.Visible = False
    End Sub

    ''' <summary>
    ''' Previews both files. The first pass reads each file and checks that their viscosity flags
    ''' match. It merges the extents AxisCheckM returns into one span, saved in Rlenmaxb. CenterPos
    ''' ends as the center of the added file's range, because the second file overwrites it. The
    ''' second pass rereads each file, projects it with that center and span, and merges the screen
    ''' bounds from AxisCheck2, so DrawScale gets one set of bounds for both pictures.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        Dim msg, fname As String
        Dim i, inc As Integer
        Dim rlenmz As Single
        Dim pmaxB(3), pminB(3), pmaxS(3), pminS(3) As Single
        Dim k, m As Integer
        Dim x1max As Single
        Dim x1min As Single
        Dim x2max As Single
        Dim x2min As Single
        Dim xmax As Single
        Dim ymax As Single
        Dim dr As Single

        FL3DCom.Fm = TextBox1.Text
        FL3DCom.Fadd = TextBox2.Text
        For i = 1 To 2
            If i = 1 Then
                fname = FL3DCom.Fm
                msg = "ベース構造ファイルが開けません！"
            Else
                fname = FL3DCom.Fadd
                msg = "追加構造ファイルが開けません！"
            End If
            If IO.File.Exists(fname) = True Then
                Try
                    FL3DCom.DfileInputU(fname)
                Catch ex As Exception
                    MsgBox(msg, MsgBoxStyle.OkOnly, "ファイルエラー")
                    Exit Sub
                End Try
                Application.DoEvents()
                If i = 1 Then
                    inc = FL3DCom.IncVisc
                Else
                    If inc <> FL3DCom.IncVisc Then
                        msg = "２つの構造ファイルで粘性の有無が異なります！"
                        MsgBox(msg, MsgBoxStyle.OkOnly, "データエラー")
                        Exit Sub
                    End If
                End If
                FL3DCom.Elem3DPrep()
                '   要素の辺の長さの最大値を求める
                FL3DCom.AxisCheck(FL3DCom.KE1, FL3DCom.KE2, FL3DCom.Rlenmax)
                For k = 1 To 3
                    ' The midpoint of this file's range on each axis becomes the origin for the
                    ' model coordinates below.
                    FL3DCom.CenterPos(k) = 0.5 * (FL3DCom.AxisMin(k) + FL3DCom.AxisMax(k))
                Next

                For m = 1 To FL3DCom.Npoint
                    FL3DCom.Xmodel(m) = FL3DCom.Xdata(m) - FL3DCom.CenterPos(1)
                    FL3DCom.Ymodel(m) = FL3DCom.Ydata(m) - FL3DCom.CenterPos(2)
                    FL3DCom.Zmodel(m) = FL3DCom.Zdata(m) - FL3DCom.CenterPos(3)
                Next

                FL3DCom.AxisCheckM(FL3DCom.KE1, FL3DCom.KE2, FL3DCom.Rlenmax, pmaxS, pminS)
                If i = 1 Then
                    For k = 1 To 3
                        pminB(k) = pminS(k)
                        pmaxB(k) = pmaxS(k)
                    Next
                Else
                    For k = 1 To 3
                        ' The merged minimum and maximum are kept in pminS and pmaxS. Rlenmax then
                        ' becomes the widest of the three merged spans; e.g. spans of 4, 6 and 2
                        ' give 6.
                        If pminB(k) < pminS(k) Then pminS(k) = pminB(k)
                        If pmaxB(k) > pmaxS(k) Then pmaxS(k) = pmaxB(k)
                    Next

                    FL3DCom.Rlenmax = pmaxS(1) - pminS(1)
                    For k = 2 To 3
                        dr = pmaxS(k) - pminS(k)
                        If dr > FL3DCom.Rlenmax Then FL3DCom.Rlenmax = dr
                    Next

                End If
            Else
                MsgBox(msg, MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End If
        Next

        Rlenmaxb = FL3DCom.Rlenmax

        If KindAssem3 > 0 Then
            KP3base = Val(TextBox3.Text)
            KP3add = Val(TextBox4.Text)
        End If

        For i = 1 To 2
            If i = 1 Then
                fname = FL3DCom.Fm
            Else
                fname = FL3DCom.Fadd
            End If
            ' This pass reads without a Try; both files were read once in the first pass.
            FL3DCom.DfileInputU(fname)
            Application.DoEvents()

            FL3DCom.Elem3DPrep()
            For m = 1 To FL3DCom.Npoint
                FL3DCom.Xmodel(m) = FL3DCom.Xdata(m) - FL3DCom.CenterPos(1)
                FL3DCom.Ymodel(m) = FL3DCom.Ydata(m) - FL3DCom.CenterPos(2)
                FL3DCom.Zmodel(m) = FL3DCom.Zdata(m) - FL3DCom.CenterPos(3)
            Next
            FL3DCom.DistFactor = 3.0F
            FL3DCom.HFactor = 2.0F
            FL3DCom.ZRotate = 30.0F
            FL3DCom.Rlenmax = Rlenmaxb
            FL3DCom.Eyeh = FL3DCom.Rlenmax * FL3DCom.HFactor
            FL3DCom.Rlenmodel = FL3DCom.Rlenmax * FL3DCom.DistFactor
            rlenmz = 0.8 * FL3DCom.Rlenmax

            FL3DCom.TmatrixCalD(0.0F, 0.0F, FL3DCom.ZRotate, FL3DCom.TransMat)
            FL3DCom.ModelTrans(FL3DCom.Npoint, FL3DCom.Xmodel, FL3DCom.Ymodel, FL3DCom.Zmodel)
            Application.DoEvents()
            FL3DCom.CoordiChange(FL3DCom.Rlenmodel)
            Application.DoEvents()
            FL3DCom.PerspecCalc(FL3DCom.KE1, FL3DCom.KE2, rlenmz, FL3DCom.Xview, FL3DCom.Yview, FL3DCom.Zview, FL3DCom.Xscreen, FL3DCom.Yscreen)
            Application.DoEvents()
            FL3DCom.AxisCheck2(FL3DCom.KE1, FL3DCom.KE2, FL3DCom.XaxisMin, xmax, FL3DCom.YaxisMin, ymax)

            If i = 1 Then
                x1min = FL3DCom.XaxisMin
                x1max = xmax
                x2min = FL3DCom.YaxisMin
                x2max = ymax
            Else
                ' x2min and x2max hold the first file's y range. The merged range ends in
                ' XaxisMin, xmax, YaxisMin and ymax.
                If x1min < FL3DCom.XaxisMin Then FL3DCom.XaxisMin = x1min
                If x1max > xmax Then xmax = x1max
                If x2min < FL3DCom.YaxisMin Then FL3DCom.YaxisMin = x2min
                If x2max > ymax Then ymax = x2max
            End If
        Next

        Dim g2 As Graphics = PictureBox1.CreateGraphics()
        ' The bounds come from the Paint handlers. Both boxes are 360 by 270, so the drawing area
        ' is 320 by 230 whichever box painted last.
        Call FL3DCom.DrawScale(g2.DpiX, g2.DpiY, FL3DCom.Xupper - FL3DCom.Xlower, FL3DCom.Yupper - FL3DCom.Ylower, FL3DCom.XaxisMin, xmax, FL3DCom.YaxisMin, ymax)
        g2.Dispose()
        '
        Try
            ' Each drawing has its own Try, so a failure in one still lets the other draw.
            Call Picture1Draw()
        Catch ex As Exception
            msg = "ﾍﾞｰｽﾌｧｲﾙの構造図は作画できません！"
            MsgBox(msg, MsgBoxStyle.OkOnly, "作画エラー")
        End Try

        Try
            Call Picture2Draw()
        Catch ex As Exception
            msg = "追加ﾌｧｲﾙの構造図は作画できません！"
            MsgBox(msg, MsgBoxStyle.OkOnly, "作画エラー")
        End Try

    End Sub

    ''' <summary>
    ''' Sets the shared drawing bounds to a 20-pixel margin inside PictureBox1 and clears it.
    ''' Drawings made through CreateGraphics are not kept, so any repaint erases the preview until
    ''' Button5 is pressed again.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim gr1 As Graphics = e.Graphics
        FL3DCom.Xlower = 20.0F
        FL3DCom.Xupper = PictureBox1.Width - 20
        FL3DCom.Ylower = 20.0F
        FL3DCom.Yupper = PictureBox1.Height - 20
        gr1.Clear(Color.White)
    End Sub

    ''' <summary>
    ''' Same as PictureBox1_Paint for PictureBox2, writing the same shared bounds.
    ''' </summary>
    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        Dim gr2 As Graphics = e.Graphics
        FL3DCom.Xlower = 20.0F
        FL3DCom.Xupper = PictureBox2.Width - 20
        FL3DCom.Ylower = 20.0F
        FL3DCom.Yupper = PictureBox2.Height - 20
        gr2.Clear(Color.White)

    End Sub

    ''' <summary>
    ''' Switches to coordinate-only joining and hides the node inputs. KindAssem3 is read by
    ''' Button1_Click, Button5_Click and both draw routines.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        If KindAssem3 > 0 Then
            KindAssem3 = 0
            Label5.Visible = False
            Label6.Visible = False
            TextBox3.Visible = False
            TextBox4.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Switches to joining by chosen nodes and shows the inputs that Button1_Click and
    ''' Button5_Click read into KP3base and KP3add.
    ''' </summary>
    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        If KindAssem3 = 0 Then
            KindAssem3 = 1
            Label5.Visible = True
            Label6.Visible = True
            TextBox3.Visible = True
            TextBox4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only a confirmed selection raises this event, so KfileOK = 1 tells Button3_Click and
    ''' Button4_Click to take the chosen file name.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        FL3DCom.KfileOK = 1
    End Sub
End Class
