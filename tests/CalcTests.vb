Imports System.Reflection
Imports Flow3DLiq

Public Class CalcTests

    ' 20節点要素の局所座標（FL3DCom.Calc.vb の節点表と同じ）
    Private Shared ReadOnly Loc(,) As Integer = {{0, 0, 0},
        {-1, -1, -1}, {0, -1, -1}, {1, -1, -1}, {1, 0, -1}, {1, 1, -1}, {0, 1, -1}, {-1, 1, -1}, {-1, 0, -1},
        {-1, -1, 0}, {1, -1, 0}, {1, 1, 0}, {-1, 1, 0},
        {-1, -1, 1}, {0, -1, 1}, {1, -1, 1}, {1, 0, 1}, {1, 1, 1}, {0, 1, 1}, {-1, 1, 1}, {-1, 0, 1}}

    ''' 断面 nx×ny 要素、z 方向 nz 要素の直管（面2=入口 z=0、面1=出口 z=lz）
    ''' pin > 0 なら入口は圧力 pin 固定、それ以外は入口速度 W=1 固定。戻り値は管軸上（z=lz/2）の節点番号
    Public Shared Function BuildDuct(nx As Integer, ny As Integer, nz As Integer, lx As Single, ly As Single, lz As Single, Optional pin As Single = 0) As Integer
        ' Each axis gets two grid points per element plus one, so even grid indices lie on element
        ' boundaries and odd indices lie halfway inside an element.
        Dim gi = 2 * nx, gj = 2 * ny, gk = 2 * nz
        Dim num(gi, gj, gk) As Integer
        Dim np = 0
        Dim xs As New List(Of Single()), axisNode = 0
        For k = 0 To gk
            For j = 0 To gj
                For i = 0 To gi
                    ' Points with two or more odd indices are face or body centres, which no row
                    ' of Loc reaches; for a 1x1x1 duct this leaves 27 - 6 - 1 = 20 nodes, numbered
                    ' with i fastest, then j, then k.
                    If (i Mod 2) + (j Mod 2) + (k Mod 2) > 1 Then Continue For
                    np += 1
                    num(i, j, k) = np
                    xs.Add(New Single() {lx * i / gi, ly * j / gj, lz * k / gk})
                    ' The axis node is grid point (nx, ny, nz), and it survives the skip above
                    ' only when at most one of nx, ny, nz is odd; otherwise the function returns
                    ' 0. With 4, 4, 3 the point (4, 4, 3) has one odd index and is kept.
                    If i = nx AndAlso j = ny AndAlso k = nz Then axisNode = np
                Next
            Next
        Next
        FL3DCom.Ndim = 4 : FL3DCom.KindElem = 0 : FL3DCom.IncVisc = 1 : FL3DCom.Kvisc = 0
        FL3DCom.KBodyForce = 0 : FL3DCom.InitDataV = 0 : FL3DCom.InitDataT = 0
        FL3DCom.Npoint = np : FL3DCom.Nelem = nx * ny * nz
        ' The shared arrays are used 1-based, with index 0 left unused so that node n sits at
        ' index n.
        ReDim FL3DCom.Xdata(np), FL3DCom.Ydata(np), FL3DCom.Zdata(np)
        For n = 1 To np
            FL3DCom.Xdata(n) = xs(n - 1)(0) : FL3DCom.Ydata(n) = xs(n - 1)(1) : FL3DCom.Zdata(n) = xs(n - 1)(2)
        Next
        ReDim FL3DCom.NNelem(FL3DCom.Nelem, 20)
        Dim ns = 2 * nx * ny
        ReDim FL3DCom.KsurfRest(ns, 2), FL3DCom.JfixS(ns, 4), FL3DCom.VfixS(ns, 4)
        Dim ke = 0, s = 0
        For k = 0 To nz - 1
            For j = 0 To ny - 1
                For i = 0 To nx - 1
                    ke += 1
                    For n = 1 To 20
                        ' Element (i, j, k) has its centre at odd grid index (2i+1, 2j+1, 2k+1),
                        ' and the Loc offsets reach its corners and edge midpoints; for i = j = k
                        ' = 0, local node 1 maps to grid (0, 0, 0), which is node 1.
                        FL3DCom.NNelem(ke, n) = num(2 * i + 1 + Loc(n, 0), 2 * j + 1 + Loc(n, 1), 2 * k + 1 + Loc(n, 2))
                    Next
                    ' Each element of the first and last layers adds one face entry, so s ends at
                    ' exactly ns; when nz is 1 the same element gets both an inlet and an outlet
                    ' entry.
                    If k = 0 Then
                        s += 1 : FL3DCom.KsurfRest(s, 1) = ke : FL3DCom.KsurfRest(s, 2) = 2
                        If pin > 0 Then
                            FL3DCom.JfixS(s, 4) = 1 : FL3DCom.VfixS(s, 4) = pin
                        Else
                            ' The velocity case sets columns 1 to 3 together, while the pressure
                            ' case uses column 4 alone.
                            For c = 1 To 3
                                FL3DCom.JfixS(s, c) = -1
                            Next
                            FL3DCom.VfixS(s, 3) = 1
                        End If
                    End If
                    If k = nz - 1 Then
                        s += 1 : FL3DCom.KsurfRest(s, 1) = ke : FL3DCom.KsurfRest(s, 2) = 1
                        FL3DCom.JfixS(s, 4) = 1 : FL3DCom.VfixS(s, 4) = 0
                    End If
                Next
            Next
        Next
        ' The counts and their b copies are set equal; the point, temperature and flux tables
        ' below are sized 0, so later code finds arrays with no entries rather than Nothing.
        FL3DCom.NboundS = ns : FL3DCom.NboundSb = ns
        FL3DCom.NboundP = 0 : FL3DCom.NBtempP = 0 : FL3DCom.NBtempS = 0 : FL3DCom.Nflux = 0
        ReDim FL3DCom.NrestP(0), FL3DCom.JfixP(0, 4), FL3DCom.VfixP(0, 4), FL3DCom.NTrestP(0), FL3DCom.TempFixP(0)
        ReDim FL3DCom.KsurfTrest(0, 2), FL3DCom.TempFixS(0), FL3DCom.KsurfFlux(0, 2), FL3DCom.Pnorm(0)
        ' These arrays are sized to the new node count because np changes with the duct size; all
        ' their values start at zero.
        ReDim FL3DCom.Vinit(np, 4), FL3DCom.TempInit(np)
        FL3DCom.Rou = 1 : FL3DCom.Rmyu = 1 : FL3DCom.Rlamda = 1 : FL3DCom.Ctherm = 1
        FL3DCom.Title = "duct"
        Return axisNode
    End Function

    ''' データファイルを書き、メニューと同じく Mstat/Kreverse を設定して FL3DCalc の「設定」で計算する
    ''' 結果ファイルの行（結果ファイルがなければ Nothing）、msgs に表示されたメッセージ
    Private Shared msgs As List(Of String)
    Friend Shared Function RunCalc(mstat As Integer, krev As Integer, conds As Dictionary(Of String, String)) As String()
        ' Each run works in its own temporary directory, so data, parameter and result files from
        ' different tests do not mix.
        Dim dir = TempDir()
        FL3DCom.DirOpen = dir : FL3DCom.Cr = vbCrLf
        FL3DCom.Fpara(1) = Path.Combine(dir, "FL3DPara.tmp") : FL3DCom.Fpara(2) = Path.Combine(dir, "FL3DParaT.tmp")
        FL3DCom.Fm = Path.Combine(dir, "duct.dat")
        ' The model is written to Fm before the form is created; the assert below shows the form
        ' derives its result file name, duct.rep, from it.
        FL3DCom.DfileOutputU(FL3DCom.Fm)
        FL3DCom.NparaSet = 0 : FL3DCom.KAICalc = 0 : FL3DCom.Cratio = 0.05
        ' Mstat is 0 in the steady tests and 1 in the unsteady ones, and Kreverse is 1 only in the
        ' inverse test.
        FL3DCom.Kreverse = krev : FL3DCom.Mstat = mstat
        Dim fc As New FL3DCalc()
        fc.Show()
        Dim fy = Path.Combine(dir, "duct.rep")
        Assert.Equal(fy, Ctl(fc, "TextBox2").Text)
        ' The four check boxes are put in a fixed state so that each run goes through the same
        ' options.
        CType(Ctl(fc, "CheckBox1"), CheckBox).Checked = False
        CType(Ctl(fc, "CheckBox2"), CheckBox).Checked = False
        CType(Ctl(fc, "CheckBox3"), CheckBox).Checked = True
        CType(Ctl(fc, "CheckBox4"), CheckBox).Checked = False
        ' Keys are control names on the form, so a test can fill any field before the run starts.
        For Each kv In conds
            Ctl(fc, kv.Key).Text = kv.Value
        Next
        ' The click runs inside ModalAnswer.Run, which answers message boxes with OK; the messages
        ' it collects go to msgs for the test to check.
        msgs = ModalAnswer.Run(DialogResult.OK, Sub() CType(Ctl(fc, "Button1"), Button).PerformClick())
        ' A refused run writes no result file, so the refusal tests receive Nothing.
        If Not File.Exists(fy) Then Return Nothing
        Return File.ReadAllLines(fy)
    End Function

    Friend Shared Function Nodes(lines() As String, start As Integer) As List(Of Double())
        Dim res As New List(Of Double())
        ' start is the index of the block heading; the line after it is skipped too, and rows are
        ' read until a line starting with ＊ or - or the end of the file. Each row becomes an array
        ' of Val values, and the tests read node n from row n-1.
        Dim i = start + 2
        Do While i < lines.Length AndAlso Not lines(i).StartsWith("＊") AndAlso Not lines(i).StartsWith("-")
            res.Add(lines(i).Split(","c).Select(Function(t) Val(t)).ToArray())
            i += 1
        Loop
        Return res
    End Function

    Private Shared Function Total(lines() As String, head As String, row As Integer) As Double
        ' LastIndexOf takes the last occurrence, so with several time blocks the totals of the
        ' final one are read; the value is the second comma field of the line row lines below the
        ' heading.
        Dim i = Array.LastIndexOf(lines, head)
        Return Val(lines(i + row).Split(","c)(1))
    End Function

    <Fact>
    Public Sub SteadyDuct()
        ' A 1 by 1 by 3 duct of 4x4x3 elements; its axis node lies at (0.5, 0.5, 1.5).
        Dim axisNode = BuildDuct(4, 4, 3, 1, 1, 3)
        Dim lines = RunCalc(0, 0, New Dictionary(Of String, String))
        ' Single also checks that exactly one message was shown.
        Assert.StartsWith("計算が終了しました。", msgs.Single())
        Dim v = Nodes(lines, Array.IndexOf(lines, "＊＊ 速度・圧力等の出力 ＊＊"))
        Assert.Equal(FL3DCom.Npoint, v.Count)
        Dim fin = Total(lines, "［流入側合計］", 2), fout = Total(lines, "［流出側合計］", 2)
        ' Inflow is reported as a negative total, and the outflow must match its magnitude within
        ' 2 percent.
        Assert.True(fin < 0)
        Assert.InRange(fout / -fin, 0.98, 1.02)
        ' 管の中央断面では速度が管軸上で最大
        Dim z = FL3DCom.Zdata(axisNode)
        ' Only nodes in the same z plane as the axis node are compared, taking column 3 of each
        ' row.
        Dim wmax = Enumerable.Range(1, v.Count).Where(Function(n) FL3DCom.Zdata(n) = z).Max(Function(n) v(n - 1)(3))
        Assert.Equal(wmax, v(axisNode - 1)(3), 5)
        ' Column 4 at the axis node must also be positive.
        Assert.True(v(axisNode - 1)(4) > 0)
    End Sub

    <Fact>
    Public Sub UnsteadyWritesEveryTime()
        BuildDuct(2, 2, 2, 1, 1, 2)
        Dim lines = RunCalc(1, 0, New Dictionary(Of String, String) From {
            {"TextBox7", "0.2"}, {"TextBox8", "4"}, {"TextBox9", "0.05"}, {"TextBox10", "0.01"}})
        Dim times = lines.Where(Function(t) t.StartsWith("＜時間メッシュ番号、時間＞")).ToList()
        ' With the four values entered, five time block headers are expected, the last one at time
        ' 0.2 in its third comma field.
        Assert.Equal(5, times.Count)
        Assert.Equal(0.2, Val(times(4).Split(","c)(2)), 4)
        Assert.Contains(lines, Function(t) t.StartsWith("最終前の計算時間間隔"))
        ' 剪断速度の最大値の時間は、その値を持つ時間メッシュの時間
        Dim smax = lines.First(Function(t) t.StartsWith("剪断速度,")).Split(","c).Select(Function(t) Val(t)).ToArray()
        ' Skips to the block header whose time equals that of the maximum, drops the header and
        ' takes lines up to the next header, giving that time block alone.
        Dim blk = lines.SkipWhile(Function(t) Not t.StartsWith("＜時間メッシュ番号、時間＞") OrElse Val(t.Split(","c)(2)) <> smax(3)).Skip(1).TakeWhile(Function(t) Not t.StartsWith("＜時間メッシュ番号")).ToArray()
        Dim shear = Nodes(blk, Array.IndexOf(blk, "＊＊ 剪断速度等の出力 ＊＊"))
        ' The node's value in that block must equal the reported maximum to 5 places.
        Assert.Equal(smax(1), shear(CInt(smax(2)) - 1)(1), 5)
        ' No FL3DCal4 window may remain open once the run returns.
        Assert.Empty(Application.OpenForms.OfType(Of FL3DCal4)())
    End Sub

    <Fact>
    Public Sub RunConditionsItsSolverCannotUseStartNoRun()
        BuildDuct(1, 1, 1, 1, 1, 1)
        ' Non-numeric text in TextBox7 is refused before any calculation, so no result file
        ' exists.
        Assert.Null(RunCalc(1, 0, New Dictionary(Of String, String) From {{"TextBox7", "abc"}}))
        Assert.Equal("計算打切り時間、出力時間メッシュ数、計算時間間隔は正の値としてください！", msgs.Single())
    End Sub

    <Fact>
    Public Sub InverseReachesMeanInletVelocity()
        ' pin = 10 fixes the inlet pressure rather than the inlet velocity, so the inverse run has
        ' a pressure to correct.
        BuildDuct(2, 2, 2, 1, 1, 2, 10)
        Dim lines = RunCalc(0, 1, New Dictionary(Of String, String) From {{"TextBox10", "0.01"}, {"TextBox11", "0.4"}})
        Assert.Equal("＜＜３次元流れ解析の計算結果＞＞（入口速度対応の逆解析）", lines(0))
        ' Row 3 of the last inflow totals, negated, must land within 0.01 of the 0.4 entered in
        ' TextBox11.
        Assert.InRange(-Total(lines, "［流入側合計］", 3), 0.39, 0.41)
        Assert.Contains(lines, Function(t) t.StartsWith("入口圧力の修正比"))
    End Sub

    <Fact>
    Public Sub InviscidDataStartsNothing()
        BuildDuct(1, 1, 1, 1, 1, 1)
        ' BuildDuct sets IncVisc to 1, so it is cleared afterwards to make the data inviscid.
        FL3DCom.IncVisc = 0
        Assert.Null(RunCalc(0, 0, New Dictionary(Of String, String)))
        Assert.Equal("粘性なしでは、流れ解析の計算はありません！", msgs.Single())
    End Sub

    <Fact>
    Public Sub BoxVolumeIsExact()
        ' A 2 by 3 by 4 box gives volume 24, mass 24 x 1000 = 24000 once Rou = 1000, and centroid
        ' (1, 1.5, 2) at half of each side.
        BuildDuct(2, 1, 1, 2, 3, 4)
        FL3DCom.Rou = 1000
        Dim dir = TempDir()
        FL3DCom.Fm = Path.Combine(dir, "box.dat")
        FL3DCom.DfileOutputU(FL3DCom.Fm)
        Dim fv As New FL3DVol()
        fv.Show()
        ModalAnswer.Run(DialogResult.OK, Sub() CType(Ctl(fv, "Button1"), Button).PerformClick())
        ' The report name follows the data file name: box.dat gives box-Vol.rep in the same
        ' directory.
        Dim lines = File.ReadAllLines(Path.Combine(dir, "box-Vol.rep"))
        Dim vm = lines(Array.IndexOf(lines, "体積、質量") + 1).Split(","c).Select(Function(t) Val(t)).ToArray()
        Dim gc = lines(Array.IndexOf(lines, "重心のX座標、Y座標、Z座標") + 1).Split(","c).Select(Function(t) Val(t)).ToArray()
        Assert.Equal(24.0, vm(0), 4)
        Assert.Equal(24000.0, vm(1), 1)
        Assert.Equal(1.0, gc(0), 4) : Assert.Equal(1.5, gc(1), 4) : Assert.Equal(2.0, gc(2), 4)
    End Sub

    <Fact>
    Public Sub VolumeWithoutOutputFileTellsAndGoesOn()
        BuildDuct(1, 1, 1, 1, 1, 1)
        FL3DCom.Fm = Path.Combine(TempDir(), "box.dat")
        FL3DCom.DfileOutputU(FL3DCom.Fm)
        Dim fv As New FL3DVol()
        fv.Show()
        ' With the output file name cleared the file cannot be opened; the form stays open, so the
        ' test closes it.
        Ctl(fv, "TextBox2").Text = ""
        Dim seen = ModalAnswer.Run(DialogResult.OK, Sub() CType(Ctl(fv, "Button1"), Button).PerformClick())
        Assert.StartsWith("出力ファイルが開けません！", seen.Single())
        Assert.False(Ctl(fv, "Label2").Visible)
        fv.Close()
    End Sub

    <Fact>
    Public Sub ScaledCubeJacobian()
        ' Element nodes span 0 to 2 in x, 0 to 3 in y and 0 to 4 in z, so each natural length of 2
        ' maps to 2, 3 and 4 and the Jacobian determinant is 1 x 1.5 x 2 = 3.
        For n = 1 To 20
            FL3DCom.XE(n) = 1 + Loc(n, 0) : FL3DCom.YE(n) = 1.5 * (1 + Loc(n, 1)) : FL3DCom.ZE(n) = 2 * (1 + Loc(n, 2))
            FL3DCom.UE(n) = 0 : FL3DCom.VE(n) = 0 : FL3DCom.WE(n) = 0 : FL3DCom.TE(n) = 0
        Next
        Dim detJ As Double
        FL3DCom.ShapeFunc(1, 0.3, -0.7, 0.5)
        FL3DCom.JacobElem(1, 1, 0, detJ)
        Assert.Equal(3.0, detJ, 12)
        ' The twenty shape function values must sum to 1.
        Assert.Equal(1.0, FL3DCom.Shape.Sum(), 12)
        ' At natural point (0.3, -0.7, 0.5) the mapping gives x = 1 + 0.3 = 1.3, y = 1.5 x 0.3 =
        ' 0.45 and z = 2 x 1.5 = 3.
        Assert.Equal(1.3, FL3DCom.XG(0), 12) : Assert.Equal(0.45, FL3DCom.YG(0), 12) : Assert.Equal(3.0, FL3DCom.ZG(0), 12)
        ' 面5（s1=+1）の節点は x=2 の面、SurfaceCond の固定軸 s1 は +1
        Dim nd(8) As Integer, pg(3) As Double, kind As Integer
        FL3DCom.SurfaceCond(5, kind, nd, pg)
        Assert.Equal(3, kind) : Assert.Equal(1.0, pg(1))
        ' Index 0 of nd is unused, so only entries 1 to 8 are checked.
        Assert.All(nd.Skip(1), Sub(k) Assert.Equal(2.0, FL3DCom.XE(k)))
    End Sub

    <Fact>
    Public Sub ViscosityFormulaFourDependsOnTemperatureOnly()
        FL3DCom.Kvisc = 4
        ' Kvisc = 4 selects the formula under test; with these three coefficients and the
        ' arguments 5 and 10 the result must be 4 to 5 places.
        FL3DCom.Avisc(0) = 2 : FL3DCom.Avisc(1) = 0.1 : FL3DCom.Avisc(2) = 0.01
        Dim eta As Double = 1
        FL3DCom.ViscEqua(eta, 5, 10)
        Assert.Equal(4.0, eta, 5)
    End Sub

End Class
