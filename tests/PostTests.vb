Imports System.Reflection
Imports Flow3DLiq

Public Class PostTests

    ''' <summary>
    ''' The cast lets callers use PerformClick on a control found by name.
    ''' </summary>
    Private Shared Function Btn(f As Form, name As String) As Button
        Return CType(Ctl(f, name), Button)
    End Function

    ''' 直管（1×1断面、2要素）、データファイルと結果ファイル（計算部の書式）を作業フォルダへ
    Private Shared Sub Prepare(mstat As Integer, Optional p0 As Single = -1)
        CalcTests.BuildDuct(1, 1, 2, 1, 1, 2)
        Dim dir = TempDir()
        ' Display and drawing globals are set to fixed values so every view starts from the same
        ' state.
        FL3DCom.DirOpen = dir : FL3DCom.Cr = vbCrLf : FL3DCom.Kscreen = 1 : FL3DCom.DistFactor = 0
        FL3DCom.KE3DCut(1) = 0 : FL3DCom.KmouseDchange = 0 : FL3DCom.KDrawDatMod = 0
        FL3DCom.Fm = Path.Combine(dir, "duct.dat") : FL3DCom.Fy = Path.Combine(dir, "duct.rep")
        FL3DCom.DfileOutputU(FL3DCom.Fm)
        WriteRep(mstat, p0)
    End Sub

    ''' 節点値: p0 >= 0 なら静止・圧力一定 p0、それ以外は桁の多い値。非定常は時間メッシュ 0..2
    Private Shared Sub WriteRep(mstat As Integer, p0 As Single)
        Dim sw As New StreamWriter(FL3DCom.Fy)
        ' A steady run writes one block (k = 0). An unsteady run writes meshes 0, 1 and 2.
        Dim np = FL3DCom.Npoint, nt = If(mstat > 0, 2, 0)
        ' Indices 1 to 8 follow the lab table. Index 5 is never filled and is skipped in the
        ' maximum table.
        Dim vmax(8) As Single, kmax(8) As Integer, tmax(8) As Single
        sw.WriteLine("＜＜３次元流れ解析の計算結果＞＞") : sw.WriteLine("duct")
        sw.WriteLine("［入力データファイル］," & FL3DCom.Fm)
        sw.WriteLine("解析種類（0:定常、1:非定常）," & Str(mstat))
        If mstat > 0 Then
            sw.WriteLine("計算打切り時間," & Str(2) & ",出力時間メッシュ数," & Str(nt))
            sw.WriteLine("計算時間間隔の初期値, .01") : sw.WriteLine("計算1回の速度変化許容値, .1")
        End If
        For Each s In {"ニュートン流", "等温流", "壁面の自動設定有", "対流項有り"} : sw.WriteLine(s) : Next
        If mstat = 0 Then sw.WriteLine("最大繰り返し計算回数, 10") : sw.WriteLine("収束基準誤差率, .001")
        sw.WriteLine("ＦＥＭ行列分割数, 1") : sw.WriteLine("安定化τpの追加係数, .05")
        sw.WriteLine(New String("-"c, 47)) : sw.WriteLine("＊＊＊ 計算結果（バンドマトリックス法） ＊＊＊")
        sw.WriteLine("流れ計算マトリックスの変数個数、バンド幅、保存インデックス数") : sw.WriteLine("   100,   10,   1000")
        If mstat = 0 Then sw.WriteLine("計算繰り返し回数, 1")
        For k = 0 To nt
            ' f makes every time mesh differ, e.g. k = 2 gives f = 1.2.
            Dim f = 1 + 0.1F * k
            If mstat > 0 Then sw.WriteLine(New String("-"c, 47)) : sw.WriteLine("＜時間メッシュ番号、時間＞," & Str(k) & "," & Str(k))
            sw.WriteLine("＊＊ 速度・圧力等の出力 ＊＊") : sw.WriteLine("＜節点番号、速度Ｕ、速度Ｖ、速度Ｗ、圧力＞")
            For i = 1 To np
                Dim x = FL3DCom.Xdata(i), y = FL3DCom.Ydata(i), z = FL3DCom.Zdata(i)
                ' U peaks at x = 0.5 with 123.45678 × 0.25 ≈ 30.86 for k = 0. The rounding test's
                ' 5-decimal bound relies on that size.
                Dim v() As Single = {0, 123.45678F * x * (1 - x) * f, -0.0765432F * y, 1.2345678F + 0.3141593F * x * y * f, 9.876543F * (2 - z) + 0.1F}
                ' p0 >= 0 gives fluid at rest with uniform pressure, which the outlet force test
                ' uses.
                If p0 >= 0 Then v = {0, 0, 0, 0, p0}
                ' Str puts a leading space before non-negative numbers, so node rows start with a
                ' space, which the rounding test checks.
                sw.WriteLine(Str(i) & String.Concat(v.Skip(1).Select(Function(a) ",  " & Str(a))))
                For j = 1 To 4
                    If Math.Abs(v(j)) > Math.Abs(vmax(j)) Then vmax(j) = v(j) : kmax(j) = i : tmax(j) = k
                Next
            Next
            ' In unsteady files mesh 0 has no shear block, so the shear output starts at mesh 1.
            If k = 0 And mstat > 0 Then Continue For
            sw.WriteLine("＊＊ 剪断速度等の出力 ＊＊") : sw.WriteLine("＜節点番号、剪断速度、粘度、剪断応力＞")
            For i = 1 To np
                Dim g = If(p0 >= 0, 0, 0.5432109F * (FL3DCom.Xdata(i) + FL3DCom.Ydata(i) + 0.1F) * f)
                sw.WriteLine(Str(i) & ",  " & Str(g) & ",  " & Str(1) & ",  " & Str(g))
                ' Viscosity is written as 1, so shear stress equals shear rate and index 8 copies
                ' index 6.
                If g > vmax(6) Then vmax(6) = g : kmax(6) = i : tmax(6) = k : vmax(8) = g : kmax(8) = i : tmax(8) = k
            Next
            vmax(7) = 1 : kmax(7) = 1
            ' Unsteady files carry side rows after each mesh. Steady files carry them once, after
            ' the maximum table.
            If mstat > 0 Then SideRows(sw)
        Next
        sw.WriteLine(New String("-"c, 55)) : sw.WriteLine("＜最大値データ＞") : sw.WriteLine("注）絶対値の最大。")
        sw.WriteLine("変数項目、   最大値、         節点番号" & If(mstat > 0, "、   時間", ""))
        Dim lab() = {"", "速度Ｕ", "速度Ｖ", "速度Ｗ", "圧力", "", "剪断速度", "粘度", "剪断応力"}
        For j = 1 To 8
            If j = 5 Then Continue For
            Dim s = lab(j) & ",  "
            ' Columns are padded to characters 10, 30 and 40. "速度Ｕ,  " is 6 characters, so 4
            ' spaces follow.
            s = s & Space(10 - Len(s)) & Str(vmax(j)) & ",  "
            s = s & Space(30 - Len(s)) & Str(kmax(j))
            If mstat > 0 Then s = s & ",  " & Space(40 - Len(s)) & Str(tmax(j))
            sw.WriteLine(s)
        Next
        If mstat = 0 Then SideRows(sw)
        sw.WriteLine("END   00:00:01   100MB free")
        If mstat > 0 Then sw.WriteLine("最終前の計算時間間隔, .01")
        sw.Close()
    End Sub

    ''' 要素面の流出入量（定常は最大値の後、非定常は各時間メッシュ）
    Private Shared Sub SideRows(sw As StreamWriter)
        sw.WriteLine("＊＊ 要素面の流出入量の出力 ＊＊") : sw.WriteLine("＜要素番号、面番号、面積、流出量、平均流速＞")
        ' Two fixed side rows, inflow negative and outflow positive, with totals to match.
        sw.WriteLine(" 1,   2,   1,  -1.234568,  -1.234568") : sw.WriteLine(" 2,   1,   1,   1.234568,   1.234568")
        For Each s In {"［流入側合計］", "  面積, 1", "  流量,-1.234568", "  平均流速,-1.234568", "［流出側合計］", "  面積, 1", "  流量, 1.234568", "  平均流速, 1.234568"} : sw.WriteLine(s) : Next
    End Sub

    ''' 後処理の窓を開き設定を押す（モーダルな画面は answer で閉じ、KfileOK を立てる）。表示の文と開いた画面を返す
    Private Shared Function RunPost(kind As Integer, answer As DialogResult, ByRef opened As List(Of Form)) As List(Of String)
        FL3DCom.KindPost = kind
        ' The forms open before the job are recorded so the new ones can be found afterwards.
        Dim before = Application.OpenForms.Cast(Of Form)().ToList()
        Dim post As New FL3DPost()
        post.Show()
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                   Dim fi = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   seen.Add(If(fi Is Nothing, f.Text, CStr(fi.GetValue(f))))
                                   ' KfileOK is set from the answer before each modal form is
                                   ' closed: 1 for OK and 0 otherwise.
                                   FL3DCom.KfileOK = If(answer = DialogResult.OK, 1, 0)
                                   f.DialogResult = answer
                               Next
                           End Sub
        t.Start()
        Btn(post, "Button1").PerformClick()
        t.Stop()
        ' The returned forms include the FL3DPost window itself, so CloseAll closes it too.
        opened = Application.OpenForms.Cast(Of Form)().Except(before).ToList()
        Return seen
    End Function

    ''' 図の上端（ラベルの行）の画素
    Private Shared Function LabelStrip(pic As PictureBox) As List(Of Color)
        Dim bm = CType(pic.Image, Bitmap)
        ' The top 30 pixel rows over the full width.
        Return (From y In Enumerable.Range(0, 30) From x In Enumerable.Range(0, bm.Width) Select bm.GetPixel(x, y)).ToList()
    End Function

    Private Shared Sub CloseAll(forms As List(Of Form))
        For Each f In forms : f.Close() : Next
    End Sub

    ''' 図の上のマウス操作（PictureBox1 のイベント）
    Private Shared Sub Mouse(f As Form, ev As String, x As Integer, y As Integer)
        ' The private handler is called by name with a left-button event and a Nothing sender.
        f.GetType().GetMethod("PictureBox1_" & ev, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Nothing, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ''' 左上へのドラッグの枠は押した点から、ドラッグなしのクリックでは拡大を尋ねない
    Private Shared Sub DragAndClick(view As Form)
        Mouse(view, "MouseDown", 300, 300) : Mouse(view, "MouseMove", 200, 200) : Mouse(view, "MouseMove", 220, 210)
        ' Index 0 stays 0, index 1 holds the latest point and index 2 the press point: X 220 and
        ' 300, Y 210 and 300.
        Assert.Equal({0, 220, 300, 0, 210, 300}, FL3DCom.Xmouse.Concat(FL3DCom.Ymouse).Select(Function(v) CInt(v)))
        ' Releasing after a drag must ask exactly one question, while a press and release at one
        ' point asks none.
        Assert.Single(ModalAnswer.Run(DialogResult.No, Sub() Mouse(view, "MouseUp", 220, 210)))
        Mouse(view, "MouseDown", 250, 250)
        Assert.Empty(ModalAnswer.Run(DialogResult.No, Sub() Mouse(view, "MouseUp", 250, 250)))
    End Sub

    <Fact>
    Public Sub HeaderWrittenBySolverIsReadBack()
        For Each unsteady In {True, False}
            FL3DCom.Fy = Path.GetTempFileName() : FL3DCom.Title = "t" : FL3DCom.Fm = "a.dat"
            FL3DCom.Mstat = If(unsteady, 1, 0) : FL3DCom.Kreverse = If(unsteady, 0, 1)
            FL3DCom.TimeMax = 2.5 : FL3DCom.Ntime = 4 : FL3DCom.DtimeInit = 0.01 : FL3DCom.DvelMax = 0.2
            FL3DCom.KindFlow = If(unsteady, 1, 0) : FL3DCom.KindTherm = If(unsteady, 1, 0) : FL3DCom.Tempi = 30
            FL3DCom.KindWall = 0 : FL3DCom.TempWall = 50 : FL3DCom.Kconv = 1 : FL3DCom.VelAve = 1.5
            FL3DCom.NKmax = 25 : FL3DCom.EpsCalc = 0.001
            Dim cal As New FL3DCal4()
            ' The header is written by the solver's private ResFile1U. The SwK writer has to be
            ' closed so the file is complete before CfileIn1U reads it.
            cal.GetType().GetMethod("ResFile1U", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cal, Nothing)
            CType(cal.GetType().GetField("SwK", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).GetValue(cal), StreamWriter).Close()
            ' Every field the reader sets is overwritten first, so each assertion can only pass if
            ' CfileIn1U restored it.
            FL3DCom.Mstat = 9 : FL3DCom.Kreverse = 9 : FL3DCom.KindFlow = 9 : FL3DCom.KindTherm = 9 : FL3DCom.KindWall = 9
            FL3DCom.Kconv = 9 : FL3DCom.TimeMax = 0 : FL3DCom.Ntime = 0 : FL3DCom.DvelMax = 0 : FL3DCom.Tempi = 0
            FL3DCom.TempWall = 0 : FL3DCom.VelAve = 0 : FL3DCom.NKmax = 0 : FL3DCom.EpsCalc = 0 : FL3DCom.DtimeInit = 0
            FL3DCom.CfileIn1U(FL3DCom.Fy)
            Assert.Equal(If(unsteady, 1, 0), FL3DCom.Mstat)
            Assert.Equal(If(unsteady, 0, 1), FL3DCom.Kreverse)
            Assert.Equal(If(unsteady, 1, 0), FL3DCom.KindFlow)
            Assert.Equal(If(unsteady, 1, 0), FL3DCom.KindTherm)
            Assert.Equal(0, FL3DCom.KindWall) : Assert.Equal(1, FL3DCom.Kconv)
            Assert.Equal(0.2F, FL3DCom.DvelMax)
            If unsteady Then
                Assert.Equal(2.5F, FL3DCom.TimeMax) : Assert.Equal(4, FL3DCom.Ntime) : Assert.Equal(0.01F, FL3DCom.DtimeInit)
                Assert.Equal(30.0F, FL3DCom.Tempi) : Assert.Equal(50.0F, FL3DCom.TempWall)
            Else
                Assert.Equal(1.5F, FL3DCom.VelAve) : Assert.Equal(25, FL3DCom.NKmax) : Assert.Equal(0.001F, FL3DCom.EpsCalc)
                Assert.Equal(0, FL3DCom.Ntime)
            End If
        Next
    End Sub

    <Fact>
    Public Sub RoundingKeepsLayoutAndRoundsValues()
        Prepare(0)
        Dim old = File.ReadAllLines(FL3DCom.Fy)
        Dim opened As List(Of Form) = Nothing
        Dim seen = RunPost(4, DialogResult.OK, opened)
        Assert.Contains("端数処理した解析結果のファイル出力が終了しました。", seen)
        Dim now = File.ReadAllLines(FL3DCom.Fy)
        Assert.Equal(old.Length, now.Length)
        Dim changed = 0
        For i = 0 To old.Length - 1
            Dim a = old(i).Split(","c), b = now(i).Split(","c)
            Assert.Equal(a.Length, b.Length)
            ' Only node rows of the velocity block are rounded. The index bound leaves out shear
            ' rows and the 5-field side rows, which also start with a space.
            If a.Length = 5 AndAlso Val(a(0)) > 0 AndAlso old(i).StartsWith(" ") AndAlso i < Array.IndexOf(old, "＊＊ 剪断速度等の出力 ＊＊") Then
                ' U,V の最大 30.86（×1E-6 → 小数5桁）
                For j = 1 To 3
                    ' Rounding to 5 decimals moves a value by at most 5E-6, and the bound allows
                    ' float error on top.
                    Assert.InRange(Val(b(j)) - Val(a(j)), -0.000006, 0.000006)
                    Assert.Equal(Math.Round(Val(b(j)), 5), Val(b(j)), 9)
                    If b(j) <> a(j) Then changed += 1
                Next
            Else
                Assert.Equal(a(0), b(0))
            End If
        Next
        ' At least one value must change, or the rounding checks above would prove nothing.
        Assert.True(changed > 0)
        CloseAll(opened)
    End Sub

    <Fact>
    Public Sub KeyValuesOfSteadyResultShowItsMaximumTable()
        Prepare(0)
        Dim lines = File.ReadAllLines(FL3DCom.Fy)
        Dim opened As List(Of Form) = Nothing
        Dim seen = RunPost(5, DialogResult.No, opened)
        ' One message must hold the ten lines from the maximum-table title on (title, note, column
        ' line, seven value rows) and the flow total.
        Dim text = Assert.Single(seen)
        Dim i0 = Array.IndexOf(lines, "＜最大値データ＞")
        For i = i0 To i0 + 9
            Assert.Contains(lines(i), text)
        Next
        Assert.Contains("  流量,-1.234568", text)
        CloseAll(opened)
    End Sub

    <Fact>
    Public Sub ForceOnOutletOfDuctAtRestIsPressureTimesArea()
        ' At rest with pressure 2.5 on a 1×1 face, the force is 2.5 along z and 0 along x and y.
        ' Only its size is checked.
        Prepare(0, 2.5F)
        Dim opened As List(Of Form) = Nothing
        RunPost(6, DialogResult.OK, opened)
        Dim f8 = Assert.Single(opened.OfType(Of FL3DPos8)())
        ReDim FL3DCom.KAppSide(FL3DCom.Nelem, 6)
        FL3DCom.KAppSide(2, 1) = 1                     ' 出口 z=2 の面（1×1）
        ' args(0) receives a count, expected 1. args(1) receives a 4-element array, of which
        ' indices 1 to 3 are checked.
        Dim args() As Object = {0, New Single(3) {}}
        f8.GetType().GetMethod("OutForceCalc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f8, args)
        Dim force = CType(args(1), Single())
        Assert.Equal(1, CInt(args(0)))
        Assert.True(Math.Abs(Math.Abs(force(3)) - 2.5) < 0.0001, String.Join(" ", force))
        Assert.Equal(0.0, force(1), 4) : Assert.Equal(0.0, force(2), 4)
        CloseAll(opened)
    End Sub

    <Fact>
    Public Sub EachPostJobReachesItsView()
        Dim opened As List(Of Form) = Nothing
        Prepare(0)
        ' In a steady file kinds 0 and 1 reach their views, and kind 2 must be refused with its
        ' message.
        RunPost(0, DialogResult.OK, opened) : Assert.Single(opened.OfType(Of FL3DPos6)()) : CloseAll(opened)
        RunPost(1, DialogResult.OK, opened)
        Dim f1 = Assert.Single(opened.OfType(Of FL3DPos1)())
        Btn(f1, "Button1").PerformClick()
        Dim f2 = Application.OpenForms.OfType(Of FL3DPos2)().Single()
        Btn(f2, "Button1").PerformClick()
        Dim f3 = Application.OpenForms.OfType(Of FL3DPos3)().Single()
        f3.Close() : f2.Close()
        Assert.Contains("定常解析ではスライドショーを実行できません！", RunPost(2, DialogResult.OK, opened))
        Prepare(1)
        ' Unsteady kinds go through FL3DPos5. Ktime is expected to end at the last mesh, 2, except
        ' for kind 2, which expects 0.
        For Each kind In {0, 2, 6}
            RunPost(kind, DialogResult.OK, opened)
            Btn(Assert.Single(opened.OfType(Of FL3DPos5)()), "Button1").PerformClick()
            Dim view As Form = If(kind = 6, CType(Application.OpenForms.OfType(Of FL3DPos8)().Single(), Form), Application.OpenForms.OfType(Of FL3DPos7)().Single())
            Assert.Equal(If(kind = 2, 0, 2), FL3DCom.Ktime)
            If kind <> 6 Then
                Assert.Equal("1", view.Controls.Find("TextBox5", True)(0).Text)   ' 前の表示の後でもベクトルの長さ係数は1
                ' 再描画の後も図の上の「作画範囲の最大速度＝」の行は同じ
                Dim pic = CType(Ctl(view, "PictureBox1"), PictureBox), head = LabelStrip(pic)
                Btn(view, "Button4").PerformClick()
                Assert.Equal(head, LabelStrip(pic))
            End If
            view.Close()
        Next
        RunPost(3, DialogResult.OK, opened)
        Dim f1s = Assert.Single(opened.OfType(Of FL3DPos1)())
        CType(Ctl(f1s, "RadioButton3"), RadioButton).Checked = True            ' 剪断速度は時間メッシュ1から
        Btn(f1s, "Button1").PerformClick()
        Dim f4 = Application.OpenForms.OfType(Of FL3DPos2)().Single()
        Btn(f4, "Button1").PerformClick()
        Dim p4 = Application.OpenForms.OfType(Of FL3DPos4)().Single()
        Dim jpg = Path.Combine(FL3DCom.DirOpen, "shear")
        p4.GetType().GetField("Fx", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(p4, jpg & ".jpg")
        ModalAnswer.Run(DialogResult.OK, Sub() Btn(p4, "Button12").PerformClick())
        ' Shear exists only at meshes 1 and 2, so exactly two images are expected: shear.jpg and
        ' shear_0001.jpg.
        Assert.True(File.Exists(jpg & ".jpg") And File.Exists(jpg & "_0001.jpg"))
        Assert.False(File.Exists(jpg & "_0002.jpg"))
        p4.Close()
        f4.Close()
    End Sub

    <Fact>
    Public Sub ZoomFrameStartsAtThePressPointInEveryView()
        Dim opened As List(Of Form) = Nothing
        Prepare(1)
        For Each kind In {0, 6}
            RunPost(kind, DialogResult.OK, opened)
            Btn(Assert.Single(opened.OfType(Of FL3DPos5)()), "Button1").PerformClick()
            Dim view As Form = If(kind = 6, CType(Application.OpenForms.OfType(Of FL3DPos8)().Single(), Form), Application.OpenForms.OfType(Of FL3DPos7)().Single())
            DragAndClick(view)
            view.Close()
        Next
        RunPost(3, DialogResult.OK, opened)
        Btn(Assert.Single(opened.OfType(Of FL3DPos1)()), "Button1").PerformClick()
        Dim f2 = Application.OpenForms.OfType(Of FL3DPos2)().Single()
        Btn(f2, "Button1").PerformClick()
        Dim p4 = Application.OpenForms.OfType(Of FL3DPos4)().Single()
        DragAndClick(p4)
        ' 拡大してから「前の描画」で全要素の図に戻る
        Mouse(p4, "MouseDown", 10, 10) : Mouse(p4, "MouseMove", 700, 440)
        ModalAnswer.Run(DialogResult.Yes, Sub() Mouse(p4, "MouseUp", 700, 440))
        Btn(p4, "Button6").PerformClick()
        Assert.Equal({1, FL3DCom.Nelem}, {FL3DCom.KE1, FL3DCom.KE2})
        p4.Close() : f2.Close()
        Prepare(0)                                  ' 定常の図（FL3DPos6、FL3DPos3）もクリックだけでは尋ねない
        For Each kind In {0, 1}
            RunPost(kind, DialogResult.OK, opened)
            ' Kind 0 opens FL3DPos6 directly. Kind 1 reaches FL3DPos3 through FL3DPos1 and
            ' FL3DPos2.
            Dim v As Form = opened.OfType(Of FL3DPos6)().SingleOrDefault()
            If kind = 1 Then
                Btn(Assert.Single(opened.OfType(Of FL3DPos1)()), "Button1").PerformClick()
                f2 = Application.OpenForms.OfType(Of FL3DPos2)().Single()
                Btn(f2, "Button1").PerformClick()
                v = Application.OpenForms.OfType(Of FL3DPos3)().Single()
            End If
            Mouse(v, "MouseDown", 250, 250)
            Assert.Empty(ModalAnswer.Run(DialogResult.No, Sub() Mouse(v, "MouseUp", 250, 250)))
            v.Close()
        Next
        f2.Close()
    End Sub

    <Fact>
    Public Sub ForceOnInletTakesNoViscousPartAlongTheNormal()
        Prepare(0)
        Dim opened As List(Of Form) = Nothing
        RunPost(6, DialogResult.OK, opened)
        Dim f8 = Assert.Single(opened.OfType(Of FL3DPos8)())
        ReDim FL3DCom.KAppSide(FL3DCom.Nelem, 6)
        FL3DCom.KAppSide(1, 2) = 1                     ' 入口 z=0 の面（1×1、圧力 9.876543×2+0.1）、流れは面の内側へ
        Dim args() As Object = {0, New Single(3) {}}
        f8.GetType().GetMethod("OutForceCalc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f8, args)
        Dim force = CType(args(1), Single())
        ' At z = 0 the pressure is 19.853086. The force along z must equal that pressure times the
        ' area of 1, with no viscous part added.
        Assert.True(Math.Abs(Math.Abs(force(3)) - 19.853086) < 0.001, String.Join(" ", force))
        CloseAll(opened)
    End Sub

    <Fact>
    Public Sub ResultFileLackingItsMarkersIsReportedNotReadForever()
        ' If a read never ends, the process is ended after 60 seconds. The timer is disposed at
        ' the end.
        Dim dog As New Threading.Timer(Sub(o) Environment.FailFast("結果ファイルの読み込みが終わらない"), Nothing, 60000, -1)
        Const msg = "結果データファイルを読み込めません！"
        Dim opened As List(Of Form) = Nothing
        Prepare(0)
        FL3DCom.IncVisc = 0 : FL3DCom.DfileOutputU(FL3DCom.Fm)     ' 非粘性のデータに粘性流の書式の結果ファイル
        Assert.Contains(msg, RunPost(5, DialogResult.OK, opened))
        Assert.Contains(msg, RunPost(4, DialogResult.OK, opened))
        For Each unsteady In {False, True}
            If unsteady Then
                Prepare(1)                                             ' 出力時間メッシュ数 2、時間メッシュ 2 の結果なし
                Dim lines = File.ReadAllLines(FL3DCom.Fy)
                ' Taking up to the line before the mesh-2 header also drops its dashed separator,
                ' leaving mesh 2 announced but absent.
                File.WriteAllLines(FL3DCom.Fy, lines.Take(Array.FindIndex(lines, Function(l) l.StartsWith("＜時間メッシュ番号、時間＞, 2")) - 1))
            End If
            RunPost(1, DialogResult.OK, opened)
            Dim f1 = Assert.Single(opened.OfType(Of FL3DPos1)())
            Assert.Contains(msg, ModalAnswer.Run(DialogResult.OK, Sub() Btn(f1, "Button1").PerformClick()))
            ' DoEvents lets pending closes run before checking that no FL3DPos2 opened.
            Application.DoEvents()
            Assert.Empty(Application.OpenForms.OfType(Of FL3DPos2)())
        Next
        RunPost(6, DialogResult.OK, opened)
        Assert.Contains(msg, ModalAnswer.Run(DialogResult.OK, Sub() Btn(Assert.Single(opened.OfType(Of FL3DPos5)()), "Button1").PerformClick()))
        Application.DoEvents()
        Dim f8 = Application.OpenForms.OfType(Of FL3DPos8)().Single()
        Assert.True(f8.IsDisposed)
        ' Mono は Load の途中で閉じた画面を OpenForms に残す
        Application.OpenForms.GetType().GetMethod("Remove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Application.OpenForms, {f8})
        dog.Dispose()
    End Sub

End Class
