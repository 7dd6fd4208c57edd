Imports System.Reflection
Imports Flow3DLiq

Public Class DrawTests

    ''' <summary>
    ''' The same padded table: row n gives the offsets of local node n from the element centre.
    ''' </summary>
    Private Shared ReadOnly Loc(,) As Integer = {{0, 0, 0},
        {-1, -1, -1}, {0, -1, -1}, {1, -1, -1}, {1, 0, -1}, {1, 1, -1}, {0, 1, -1}, {-1, 1, -1}, {-1, 0, -1},
        {-1, -1, 0}, {1, -1, 0}, {1, 1, 0}, {-1, 1, 0},
        {-1, -1, 1}, {0, -1, 1}, {1, -1, 1}, {1, 0, 1}, {1, 1, 1}, {0, 1, 1}, {-1, 1, 1}, {-1, 0, 1}}

    ' x 方向に nx 個並んだ単位立方体の20節点要素、境界条件なし、作画の準備まで
    Private Shared Sub BuildRow(nx As Integer)
        ' The grid is 2nx+1 by 3 by 3 with spacing 0.5, so element e spans x = e-1 to e; a node's
        ' number is the count of points added so far, which keeps numbering 1-based.
        Dim num(2 * nx, 2, 2) As Integer
        Dim xs As New List(Of Single())
        For k = 0 To 2
            For j = 0 To 2
                For i = 0 To 2 * nx
                    ' Points with two or more odd indices are face or body centres and do not
                    ' become nodes.
                    If (i Mod 2) + (j Mod 2) + (k Mod 2) > 1 Then Continue For
                    xs.Add(New Single() {i / 2.0F, j / 2.0F, k / 2.0F})
                    num(i, j, k) = xs.Count
                Next
            Next
        Next
        FL3DCom.Ndim = 4 : FL3DCom.KindElem = 0 : FL3DCom.IncVisc = 1
        FL3DCom.Npoint = xs.Count : FL3DCom.Nelem = nx
        ReDim FL3DCom.Xdata(xs.Count), FL3DCom.Ydata(xs.Count), FL3DCom.Zdata(xs.Count)
        For n = 1 To xs.Count
            FL3DCom.Xdata(n) = xs(n - 1)(0) : FL3DCom.Ydata(n) = xs(n - 1)(1) : FL3DCom.Zdata(n) = xs(n - 1)(2)
        Next
        ReDim FL3DCom.NNelem(nx, 20)
        For e = 1 To nx
            For n = 1 To 20
                ' Element e has its centre at grid x index 2e-1; with nx = 2, element 2 is centred
                ' at index 3 with its corners at 2 and 4.
                FL3DCom.NNelem(e, n) = num(2 * e - 1 + Loc(n, 0), 1 + Loc(n, 1), 1 + Loc(n, 2))
            Next
        Next
        ' All condition counts are zero and their tables sized 0, so the editors start with no
        ' entries.
        FL3DCom.NboundP = 0 : FL3DCom.NboundS = 0 : FL3DCom.NBtempP = 0 : FL3DCom.NBtempS = 0 : FL3DCom.Nflux = 0
        ReDim FL3DCom.NrestP(0), FL3DCom.JfixP(0, 4), FL3DCom.VfixP(0, 4)
        ReDim FL3DCom.KsurfRest(0, 2), FL3DCom.JfixS(0, 4), FL3DCom.VfixS(0, 4)
        ReDim FL3DCom.NTrestP(0), FL3DCom.TempFixP(0), FL3DCom.KsurfTrest(0, 2), FL3DCom.TempFixS(0)
        ReDim FL3DCom.KsurfFlux(0, 2), FL3DCom.Pnorm(0)
        FL3DCom.Title = "test" : FL3DCom.Kscreen = 1 : FL3DCom.KrearTreat = 1
        FL3DCom.DistFactor = 0 : FL3DCom.KE3DCut(1) = 0
        ' Elem3DPrep runs last, after every array set above has been filled.
        FL3DCom.Elem3DPrep()
    End Sub

    Private Shared Function CallPriv(obj As Object, name As String, ParamArray args() As Object) As Object()
        ' Returning args lets callers read ByRef results, which reflection writes back into the
        ' argument array.
        obj.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, args)
        Return args
    End Function

    Private Shared Function Field(obj As Object, name As String) As Object
        Return obj.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

    <Fact>
    Public Sub PickedFaceThenFlaggedFaceStoresOneEntryWithNewestValue()
        BuildRow(2)
        Dim f As New FL3DDraw()
        f.Show()
        ' RadioButton4 must put the mouse data mode KmouseDset at 2.
        CType(Ctl(f, "RadioButton4"), RadioButton).PerformClick()                 ' 速度・圧力固定の面
        Assert.Equal(2, FL3DCom.KmouseDset)
        ' 一番手前の表示面の中心をクリック
        Dim ke = FL3DCom.KEorder(FL3DCom.NSdraw), ks = FL3DCom.KSorder(FL3DCom.NSdraw)
        Dim x As Single = 0, y As Single = 0
        FL3DCom.SurfaceSet(ke, ks, FL3DCom.KsurfPoint)
        ' The click point is the mean of the screen coordinates of the face's eight nodes.
        For j = 1 To 8
            x += FL3DCom.Xscreen(FL3DCom.KsurfPoint(j)) / 8 : y += FL3DCom.Yscreen(FL3DCom.KsurfPoint(j)) / 8
        Next
        FL3DCom.XYCalc(x, y)
        ' found(0) is the first argument after MouseElemSearch has filled it, and must be the
        ' element whose face was clicked.
        Dim found = CallPriv(f, "MouseElemSearch", 0, 0, x, y)
        Assert.Equal(ke, CInt(found(0)))
        CallPriv(f, "FacePick", x, y)
        ' KDrawDatMod is 0 after a single pick, against 1 after the rectangle flag below.
        Assert.Equal(ke, FL3DCom.KmouseElem) : Assert.Equal(ks, FL3DCom.KmouseSurf) : Assert.Equal(0, FL3DCom.KDrawDatMod)
        ' FL3DDraw2 の追加行に U 固定 2.5 を入力して格納（設定ボタンの格納処理、MsgBox の前まで）
        Dim d2 = CType(Field(f, "hDraw2"), FL3DDraw2)
        Dim dt = CType(Field(d2, "Dtx"), System.Data.DataTable)
        ' Row 0 gets the element, the face, the fixed flag 1 in column 3 and the value 2.5 in
        ' column 4.
        dt.Rows(0).Item(1) = Str(ke) : dt.Rows(0).Item(2) = Str(ks) : dt.Rows(0).Item(3) = "1" : dt.Rows(0).Item(4) = "2.5"
        CallPriv(d2, "BSDatStore")
        ' KmouseDchange is set by hand; the Activated handler called next must clear it, set
        ' KdataChange and leave one stored face.
        FL3DCom.KmouseDchange = 1
        d2.Close()
        CallPriv(f, "FL3DDraw_Activated", f, EventArgs.Empty)
        Assert.Equal(0, FL3DCom.KmouseDchange) : Assert.Equal(1, FL3DCom.KdataChange)
        Assert.Equal(1, FL3DCom.NboundS)
        ' 同じ面を矩形で一括指定して U 固定 4 を格納：重複は新しい方だけ残る
        CallPriv(f, "RectFlag", x - 3, y - 3, x + 3, y + 3)
        Assert.Equal(1, FL3DCom.KAppSide(ke, ks)) : Assert.Equal(1, FL3DCom.KDrawDatMod)
        d2 = CType(Field(f, "hDraw2"), FL3DDraw2)
        dt = CType(Field(d2, "Dtx"), System.Data.DataTable)
        dt.Rows(0).Item(0) = "1" : dt.Rows(0).Item(1) = "4"
        CallPriv(d2, "BSDatStoreS", 0)
        d2.Close()
        ' Storing the same element and face again replaces the old entry: the count stays 1 and
        ' the value becomes 4.
        Assert.Equal(1, FL3DCom.NboundS)
        Assert.Equal(ke, FL3DCom.KsurfRest(1, 1)) : Assert.Equal(ks, FL3DCom.KsurfRest(1, 2))
        Assert.Equal(1, FL3DCom.JfixS(1, 1)) : Assert.Equal(4.0F, FL3DCom.VfixS(1, 1))
        f.Close()
    End Sub

    <Fact>
    Public Sub PlaneCutKeepsElementsOnChosenSide()
        ' Three unit cubes along x; a cut at x = 1.2 keeping the larger side keeps element 2,
        ' which spans x 1 to 2 and crosses the cut, and element 3.
        BuildRow(3)
        Dim c As New E3DPlaneCut()
        c.Show()
        Ctl(c, "TextBox1").Text = "1.2"
        CType(Ctl(c, "Button1"), Button).PerformClick()                       ' X軸、大きい側
        ' Index 0 of KdrawElem is unused; 1 marks each element kept.
        Assert.Equal(New Integer() {0, 0, 1, 1}, FL3DCom.KdrawElem)
        Assert.Equal(2, FL3DCom.KE1) : Assert.Equal(3, FL3DCom.KE2) : Assert.Equal(1, FL3DCom.KE3DCut(1))
        ' The cut flag is shared state, so it is cleared for the tests that follow.
        FL3DCom.KE3DCut(1) = 0
    End Sub

    <Fact>
    Public Sub PlaneCutAndFlaggedValueTakeEffectWhenTheirWindowsClose()
        ' Mono では Activated が起きないので、子画面を閉じた時点で作画が作り直されること
        BuildRow(3)
        Dim f As New FL3DDraw()
        f.Show()
        CType(Ctl(f, "Button9"), Button).PerformClick()                       ' 面切断設定
        ' The window opened by Button9 is the last E3DPlaneCut in the open forms.
        Dim c = Application.OpenForms.OfType(Of E3DPlaneCut)().Last()
        Ctl(c, "TextBox1").Text = "1.2"
        CType(Ctl(c, "Button1"), Button).PerformClick()
        ' Closing the cut window has already rebuilt the drawing: the cut flag is back to 0 and
        ' every drawn face belongs to element 2 or 3.
        Assert.Equal(0, FL3DCom.KE3DCut(1))
        Assert.All(FL3DCom.KEorder.Skip(1).Take(FL3DCom.NSdraw), Sub(k) Assert.True(k >= 2))
        ' 温度固定の節点：編集中のセルの値も「設定」で格納される
        CType(Ctl(f, "RadioButton5"), RadioButton).PerformClick()
        FL3DCom.KAppPoint(1) = 1 : FL3DCom.KDrawDatMod = 1
        CallPriv(f, "Draw2Open")
        Dim d2 = CType(Field(f, "hDraw2"), FL3DDraw2)
        Dim g = CType(Ctl(d2, "DataGrid1"), DataGridView)
        ' Focus and BeginEdit put the grid's editing control in place so its Text can be set
        ' without leaving the edit.
        g.Focus() : g.CurrentCell = g.Rows(0).Cells(0) : g.BeginEdit(True)
        g.EditingControl.Text = "80"
        ModalAnswer.Run(DialogResult.OK, Sub() CType(Ctl(d2, "Button1"), Button).PerformClick())
        Assert.Equal(1, FL3DCom.NBtempP) : Assert.Equal(80.0F, FL3DCom.TempFixP(1))
        Assert.Equal(0, FL3DCom.KmouseDchange)
        f.Close()
    End Sub

    <Fact>
    Public Sub DuplicateNodesKeepNewestInOrder()
        ' Node 5 appears twice, first with value 1 and last with value 3; node 7 between them has
        ' value 2.
        FL3DCom.Ndim = 4 : FL3DCom.NboundP = 3
        ReDim FL3DCom.NrestP(3), FL3DCom.JfixP(3, 4), FL3DCom.VfixP(3, 4)
        FL3DCom.NrestP(1) = 5 : FL3DCom.NrestP(2) = 7 : FL3DCom.NrestP(3) = 5
        For k = 1 To 3
            FL3DCom.VfixP(k, 1) = k
        Next
        Dim ndup As Integer
        FL3DCom.BDatDupCheck(ndup)
        ' The earlier duplicate is dropped and the rest keep their order, (7, 2) then (5, 3), with
        ' both counts at 2.
        Assert.Equal(1, ndup) : Assert.Equal(2, FL3DCom.NboundP) : Assert.Equal(2, FL3DCom.NboundPb)
        Assert.Equal(7, FL3DCom.NrestP(1)) : Assert.Equal(2.0F, FL3DCom.VfixP(1, 1))
        Assert.Equal(5, FL3DCom.NrestP(2)) : Assert.Equal(3.0F, FL3DCom.VfixP(2, 1))
    End Sub

    <Fact>
    Public Sub RotationAboutLineOfSightKeepsSightAndProjectionCentres()
        ' Z軸回り90°で (1,0,0) → (0,1,0)
        Dim x() As Single = {0, 1}, y() As Single = {0, 0}, z() As Single = {0, 0}
        ' Index 0 of each array is unused; ModelTrans with count 1 moves point 1 only.
        FL3DCom.TmatrixCalD(0, 0, 90, FL3DCom.TransMat)
        FL3DCom.ModelTrans(1, x, y, z)
        Assert.Equal(0.0F, x(1), 5) : Assert.Equal(1.0F, y(1), 5)
        ' 視線方向 (0, cos a, -sin a) は視線回りの回転で動かない
        FL3DCom.Eyeh = 2 : FL3DCom.Rlenmodel = 3
        ' Eyeh = 2 and Rlenmodel = 3 give the angle a = atan(2/3), and the sight direction is (0,
        ' cos a, -sin a).
        Dim a = Math.Atan(2.0 / 3.0), dm(4, 4) As Single
        FL3DCom.EyeAngle = a * 180 / Math.PI
        FL3DCom.TmatrixCalE(90 - FL3DCom.EyeAngle, 0, 0, FL3DCom.TransMat)
        FL3DCom.TmatrixCalD(0, 0, 40, dm)
        ' The 40-degree turn about Z is placed between the tilt by 90 - a and the tilt back, so
        ' the product turns about the sight line and that vector must come out unchanged to 4
        ' places.
        FL3DCom.TmatMulti(FL3DCom.TransMat, dm)
        FL3DCom.TmatrixCalE(FL3DCom.EyeAngle - 90, 0, 0, FL3DCom.TransMat)
        FL3DCom.TmatMulti(dm, FL3DCom.TransMat)
        x = {0, 0} : y = {0, CSng(Math.Cos(a))} : z = {0, CSng(-Math.Sin(a))}
        FL3DCom.ModelTrans(1, x, y, z)
        Assert.Equal(0.0F, x(1), 4) : Assert.Equal(CSng(Math.Cos(a)), y(1), 4) : Assert.Equal(CSng(-Math.Sin(a)), z(1), 4)
        ' 単一立方体: 見える面は3面（上面を含む）
        BuildRow(1)
        For i = 1 To FL3DCom.Npoint
            ' Coordinates are shifted by 0.5 so the cube is centred on the origin before it is
            ' turned 30 degrees about Z.
            FL3DCom.Xmodel(i) = FL3DCom.Xdata(i) - 0.5F : FL3DCom.Ymodel(i) = FL3DCom.Ydata(i) - 0.5F : FL3DCom.Zmodel(i) = FL3DCom.Zdata(i) - 0.5F
        Next
        FL3DCom.TmatrixCalD(0, 0, 30, FL3DCom.TransMat)
        FL3DCom.ModelTrans(FL3DCom.Npoint, FL3DCom.Xmodel, FL3DCom.Ymodel, FL3DCom.Zmodel)
        FL3DCom.CoordiChange(3)
        FL3DCom.PerspecCalc(1, 1, 0.8F, FL3DCom.Xview, FL3DCom.Yview, FL3DCom.Zview, FL3DCom.Xscreen, FL3DCom.Yscreen)
        ' KSelem is sized for one element with six faces before the visibility check and the sort.
        ReDim FL3DCom.KSelem(1, 6)
        FL3DCom.EyeCheck(1, 1) : FL3DCom.SurfSort(1, 1)
        Assert.Equal(3, FL3DCom.NSdraw)
        Assert.Contains(1, FL3DCom.KSorder)                 ' 面1 = 上面 (z = 1)
        ' 局所節点1 (z=0) と13 (z=1) は同じ縦の辺の両端で、13 の方が上に写る
        Assert.True(FL3DCom.Yscreen(FL3DCom.NNelem(1, 13)) > FL3DCom.Yscreen(FL3DCom.NNelem(1, 1)))
    End Sub

End Class
