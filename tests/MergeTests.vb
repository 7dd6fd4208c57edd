''' <summary>
''' Tests two data-building forms that take their input from files: FL3DDat9 merges two meshes, and
''' FL3DDat4 sets inlet values from a steady result. Inputs come from CalcTests' duct builder and
''' solver. Each test presses the form's Button1 with ModalAnswer answering No, then inspects
''' FL3DCom. InletRun expects a rejected file to leave NboundP and KdataChange at zero.
''' </summary>
Public Class MergeTests
    <Fact>
    Public Sub TwoMeshesSharingAFaceMergeWithTheSharedNodesOnce()
        Dim dir = TempDir()
        Dim fbase = Path.Combine(dir, "a.dat"), fadd = Path.Combine(dir, "b.dat")
        CalcTests.BuildDuct(1, 1, 1, 1, 1, 1)
        FL3DCom.InitDataV = 1
        FL3DCom.Vinit(1, 4) = 0.5F
        FL3DCom.DfileOutputU(fbase)
        ' The second mesh is the same element shifted by 1 in z, so its bottom face coincides with
        ' the first mesh's top face.
        For n = 1 To FL3DCom.Npoint
            FL3DCom.Zdata(n) += 1
        Next
        FL3DCom.NboundS = 0 : FL3DCom.NboundSb = 0
        FL3DCom.DfileOutputU(fadd)

        Dim f As New FL3DDat9()
        f.Show()
        f.TextBox1.Text = fbase
        f.TextBox2.Text = fadd
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() f.Button1.PerformClick())
        Assert.Equal("合成構造を解析用データファイルへ出力しますか？", seen.Single())
        Assert.Equal(2, FL3DCom.Nelem)
        Assert.Equal(32, FL3DCom.Npoint)
        ' Nodes 13 to 20 of element 1 and nodes 1 to 8 of element 2 must be the same set of node
        ' numbers. That gives 20 + 20 − 8 = 32 nodes.
        Dim shared13 = Enumerable.Range(13, 8).Select(Function(j) FL3DCom.NNelem(1, j))
        Dim shared1 = Enumerable.Range(1, 8).Select(Function(j) FL3DCom.NNelem(2, j))
        Assert.Equal(shared13.OrderBy(Function(n) n), shared1.OrderBy(Function(n) n))
        Assert.Equal(2, FL3DCom.NboundS)
        Assert.Equal({1, 2}, {FL3DCom.KsurfRest(1, 1), FL3DCom.KsurfRest(1, 2)})
        Assert.Equal(1.0F, FL3DCom.VfixS(1, 3))
        ' The initial value set in the base file must survive the merge.
        Assert.Equal(0.5F, FL3DCom.Vinit(1, 4))
        Assert.Equal(1, FL3DCom.KdataChange)
    End Sub

    <Fact>
    Public Sub InletNodesTakeTheValuesOfASteadyResult()
        CalcTests.BuildDuct(1, 1, 2, 1, 1, 2, 10)
        Dim lines = CalcTests.RunCalc(0, 0, New Dictionary(Of String, String))
        ' Node values are parsed from the velocity and pressure block of the steady result. They
        ' are compared to 4 decimals with the values FL3DDat4 fixes.
        Dim v = CalcTests.Nodes(lines, Array.IndexOf(lines, "＊＊ 速度・圧力等の出力 ＊＊"))
        Dim f As New FL3DDat4()
        f.Show()
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() f.Button1.PerformClick())
        Assert.Equal("新しい構造データをファイルへ出力しますか？", seen.Single())
        ' The eight nodes at z = 0 must each get all four of their fixed values.
        Assert.Equal(8, FL3DCom.NboundP)
        For i = 1 To 8
            Dim n = FL3DCom.NrestP(i)
            Assert.Equal(0.0F, FL3DCom.Zdata(n))
            For k = 1 To 4
                Assert.Equal(1, FL3DCom.JfixP(i, k))
                Assert.Equal(CSng(v(n - 1)(k)), FL3DCom.VfixP(i, k), 4)
            Next
        Next
        Assert.Equal(1, FL3DCom.NboundS)
        Assert.Equal(1, FL3DCom.KsurfRest(1, 2))
    End Sub
    ''' 入口速度・圧力の読み込み（FL3DDat4）をファイル一つ差し替えて実行し、出たメッセージを返す。
    ''' 拒否されたときは固定も変更フラグも変わらない
    Private Shared Function InletRun(box As String, fname As String) As List(Of String)
        ' The flag is cleared so the assertion below catches any change made by a rejected run.
        FL3DCom.KdataChange = 0
        Dim f As New FL3DDat4()
        f.Show()
        Ctl(f, box).Text = fname
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() f.Button1.PerformClick())
        Assert.Equal({0, 0}, {FL3DCom.NboundP, FL3DCom.KdataChange})
        ' The form may already have closed itself after its message, so it is closed only while
        ' still open.
        If Not f.IsDisposed Then f.Close()
        Return seen
    End Function

    ' A data file of another format, another element kind or no viscosity stops the job at its
    ' message: no save is offered and the current fixes stay.
    <Fact>
    Public Sub InletValuesStopAtARejectedDataFile()
        CalcTests.BuildDuct(1, 1, 2, 1, 1, 2, 10)
        CalcTests.RunCalc(0, 0, New Dictionary(Of String, String))
        Dim lines = File.ReadAllLines(FL3DCom.Fm), fbad = FL3DCom.Fm & ".bad.dat"
        ' Each case reads "line index | replacement text | expected message": one line of a valid
        ' data file is replaced before the run.
        For Each c In {"0|foo,bar|本ソフトのUTF-8データファイルとは違います！", "1|要素種類（0:20節点六面体）,1|要素種類が異なります！",
                       "3|粘性の有無（0:なし、1:有り）,0|粘性なしの結果ファイルは使用できません！"}
            Dim p = c.Split("|"c), bad = CType(lines.Clone(), String())
            bad(CInt(p(0))) = p(1)
            File.WriteAllLines(fbad, bad)
            Assert.Equal({p(2)}, InletRun("TextBox1", fbad))
        Next
    End Sub

    ' A result file without the velocity and pressure block, or with fewer node lines than the
    ' data file has nodes, ends the job with a message.
    <Fact>
    Public Sub InletValuesStopAtAResultWithoutTheBlock()
        CalcTests.BuildDuct(1, 1, 2, 1, 1, 2, 10)
        Dim lines = CalcTests.RunCalc(0, 0, New Dictionary(Of String, String))
        Dim fy = FL3DCom.Fm & ".head.rep"
        Dim at = Array.IndexOf(lines, "＊＊ 速度・圧力等の出力 ＊＊")
        ' Take(at) drops the block header itself. Take(at + 3) keeps the header, the column line
        ' and one node line, which is fewer than the nodes.
        For Each c In {"0|解析結果ファイルに速度・圧力等の出力がありません！", "3|解析結果ファイルの節点数が足りません！"}
            Dim p = c.Split("|"c)
            File.WriteAllLines(fy, lines.Take(at + CInt(p(0))))
            Assert.Equal({p(1)}, InletRun("TextBox2", fy))
        Next
    End Sub
End Class
