Imports System.Reflection
Imports System.Xml

Public Class EditTests
    ' Local (s1, s2, s3) of the 20 nodes of an element, in the order of the element table.
    Private Shared ReadOnly S As Integer() = {-1, -1, -1, 0, -1, -1, 1, -1, -1, 1, 0, -1, 1, 1, -1, 0, 1, -1, -1, 1, -1,
        -1, 0, -1, -1, -1, 0, 1, -1, 0, 1, 1, 0, -1, 1, 0, -1, -1, 1, 0, -1, 1, 1, -1, 1, 1, 0, 1, 1, 1, 1, 0, 1, 1,
        -1, 1, 1, -1, 0, 1}

    ' ne unit cubes in a row along X (element e spans x = e-1 to e), shared nodes numbered once,
    ' viscous, no boundary entries.
    Private Shared Sub Mesh(ByVal ne As Integer)
        Dim ids As New Dictionary(Of String, Integer), pts As New List(Of Integer())
        ReDim FL3DCom.NNelem(ne, 20)
        For e = 1 To ne
            For j = 1 To 20
                ' Node j takes S(3j-3) to S(3j-1); adding 1 and the element offset 2(e-1) doubles
                ' each coordinate into an integer from 0 to 2ne, so a node shared by two elements
                ' yields the same string key.
                Dim p = {2 * (e - 1) + S(3 * j - 3) + 1, S(3 * j - 2) + 1, S(3 * j - 1) + 1}
                Dim key = String.Join(",", p)
                ' A new key gets the next number, so numbers follow first appearance: with ne = 1
                ' node j is local node j, and with ne = 2 the eight nodes of the shared face are
                ' reused, giving 20 + 12 = 32 nodes.
                If Not ids.ContainsKey(key) Then pts.Add(p) : ids(key) = pts.Count
                FL3DCom.NNelem(e, j) = ids(key)
            Next
        Next
        FL3DCom.Nelem = ne : FL3DCom.Npoint = pts.Count
        ReDim FL3DCom.Xdata(pts.Count), FL3DCom.Ydata(pts.Count), FL3DCom.Zdata(pts.Count)
        For i = 1 To pts.Count
            ' Halving gives coordinates 0, 0.5 and 1 within each unit cube.
            FL3DCom.Xdata(i) = pts(i - 1)(0) / 2.0F : FL3DCom.Ydata(i) = pts(i - 1)(1) / 2.0F : FL3DCom.Zdata(i) = pts(i - 1)(2) / 2.0F
        Next
        FL3DCom.Ndim = 4 : FL3DCom.KindElem = 0 : FL3DCom.IncVisc = 1 : FL3DCom.Kvisc = 0 : FL3DCom.KBodyForce = 0
        ' Both the counts and their b copies are cleared, leaving no boundary entries from earlier
        ' tests.
        FL3DCom.InitDataV = 0 : FL3DCom.InitDataT = 0 : FL3DCom.KpressP = 0 : FL3DCom.KdataChange = 0
        FL3DCom.NboundP = 0 : FL3DCom.NboundS = 0 : FL3DCom.NBtempP = 0 : FL3DCom.NBtempS = 0 : FL3DCom.Nflux = 0
        FL3DCom.NboundPb = 0 : FL3DCom.NboundSb = 0 : FL3DCom.NBtempPb = 0 : FL3DCom.NBtempSb = 0 : FL3DCom.Nfluxb = 0
    End Sub

    Private Shared Function C(ByVal f As Form, ByVal name As String) As Control
        ' Child controls are searched too and the first match is taken; an absent name throws
        ' because the result array is empty.
        Return f.Controls.Find(name, True)(0)
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        CType(C(f, name), Button).PerformClick()
    End Sub

    Private Shared Function Opened(Of T As Form)() As T
        ' Single fails unless exactly one form of that type is open.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    Private Shared Sub CloseAll()
        ' ToList copies the collection first, since closing a form removes it from OpenForms
        ' during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ' Fills row r of the FL3DDat2 stage table (col, text, col, text, ...), marks it edited as a
    ' mouse edit does, and presses 設定.
    Private Shared Sub GridNext(ByVal f2 As FL3DDat2, ByVal rows As String()())
        Dim dt = CType(GetType(FL3DDat2).GetField("Dtx", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f2), DataTable)
        For r = 0 To rows.Length - 1
            For k = 0 To rows(r).Length - 1 Step 2
                ' Each row is a flat list of pairs: the column index as text, then the value for
                ' that column.
                dt.Rows(r)(CInt(rows(r)(k))) = rows(r)(k + 1)
            Next
        Next
        ' Kchange is private, so it is set through reflection before Button1 is pressed.
        GetType(FL3DDat2).GetField("Kchange", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f2, 1)
        Click(f2, "Button1")
    End Sub

    <Fact>
    Public Sub DataEntryFromEmptyStartStoresCountsPropertiesAndTables()
        ' Every count starts at zero, as for a new model.
        FL3DCom.Title = "" : FL3DCom.Npoint = 0 : FL3DCom.Nelem = 0 : FL3DCom.Ndim = 4 : FL3DCom.KindElem = 0
        FL3DCom.IncVisc = 1 : FL3DCom.Kvisc = 0 : FL3DCom.KdataChange = 0
        FL3DCom.NboundP = 0 : FL3DCom.NboundS = 0 : FL3DCom.NBtempP = 0 : FL3DCom.NBtempS = 0 : FL3DCom.Nflux = 0
        FL3DCom.Koption(2) = 1 : FL3DCom.Koption(3) = 1
        Dim f1 As New FL3DDat1
        f1.Show()
        ' Title first, then counts and options; the checks below show they give 20 nodes, 1
        ' element, 1 fixed node, 1 fixed face and Kvisc 1.
        Dim boxes = {"一要素モデル", "20", "1", "1", "1", "0", "0", "1", "0", "0", "0", "0"}
        For i = 0 To 11
            C(f1, "TextBox" & (i + 1)).Text = boxes(i)
        Next
        Click(f1, "Button1")

        Dim fa = Opened(Of FL3DDat1a)()
        Assert.True(C(fa, "TextBox7").Visible)   ' A2 of formula 1
        Assert.False(C(fa, "TextBox8").Visible)  ' A3 is not used by formula 1
        ' The first value ends up in Rou as 998.2 and the last three become Avisc 0 to 2.
        Dim props = {"998.2", "0.001", "4182", "0.6", "2.5", "-0.02", "0.7"}
        For i = 0 To 6
            C(fa, "TextBox" & (i + 1)).Text = props(i)
        Next
        Click(fa, "Button1")

        Dim f2 = Opened(Of FL3DDat2)()
        Dim elem(39) As String
        ' One element whose local node j is node j.
        For j = 1 To 20
            elem(2 * j - 2) = CStr(j) : elem(2 * j - 1) = CStr(j)
        Next
        GridNext(f2, {elem})
        Dim nodes(19)() As String
        For i = 0 To 19
            ' Each node row fills columns 1 to 3 with (s + 1) / 2, turning -1, 0 and 1 into 0, 0.5
            ' and 1.
            nodes(i) = {"1", Str((S(3 * i) + 1) / 2), "2", Str((S(3 * i + 1) + 1) / 2), "3", Str((S(3 * i + 2) + 1) / 2)}
        Next
        GridNext(f2, nodes)
        ' Fixed node row: node 1, column 2 set to 1 and column 3 to 0.5, giving NrestP(1) = 1,
        ' JfixP(1, 1) = 1 and VfixP(1, 1) = 0.5.
        GridNext(f2, {New String() {"1", "1", "2", "1", "3", "0.5"}})
        ' Fixed face row: element 1, face 6, with columns 9 and 10 set to 1 and 0; the checks read
        ' JfixS(1, 4) = 1.
        GridNext(f2, {New String() {"1", "1", "2", "6", "9", "1", "10", "0"}})
        ' After the last stage FL3DDat2 disposes itself and only FL3DDat1 remains open.
        Assert.True(f2.IsDisposed)
        Opened(Of FL3DDat1)()
        CloseAll()

        Dim d = TempDir()
        ' Pass 1 checks the entered data; pass 2 checks the same values after writing m.dat and
        ' reading it back.
        For pass = 1 To 2
            Assert.Equal("一要素モデル", FL3DCom.Title)
            Assert.Equal({20, 1, 1, 1, 1}, {FL3DCom.Npoint, FL3DCom.Nelem, FL3DCom.NboundP, FL3DCom.NboundS, FL3DCom.Kvisc})
            Assert.Equal(998.2F, FL3DCom.Rou)
            Assert.Equal({2.5F, -0.02F, 0.7F}, {FL3DCom.Avisc(0), FL3DCom.Avisc(1), FL3DCom.Avisc(2)})
            Assert.Equal(20, FL3DCom.NNelem(1, 20))
            ' Node 17 is (1, 1, 1), node 14 is (0.5, 0, 1) and node 20 is (0, 0.5, 1).
            Assert.Equal({1.0F, 0.0F, 1.0F}, {FL3DCom.Xdata(17), FL3DCom.Ydata(14), FL3DCom.Zdata(20)})
            Assert.Equal({1, 1}, {FL3DCom.NrestP(1), FL3DCom.JfixP(1, 1)})
            Assert.Equal(0.5F, FL3DCom.VfixP(1, 1))
            Assert.Equal({1, 6, 1}, {FL3DCom.KsurfRest(1, 1), FL3DCom.KsurfRest(1, 2), FL3DCom.JfixS(1, 4)})
            ' saved and read back
            FL3DCom.DfileOutputU(Path.Combine(d, "m.dat"))
            ' Three values are cleared before reading, so pass 2 passes only if they come back
            ' from the file.
            FL3DCom.Rou = 0 : FL3DCom.Nelem = 0 : FL3DCom.Title = ""
            FL3DCom.DfileInputU(Path.Combine(d, "m.dat"))
        Next
    End Sub

    ' Under Mono a click on the grid does not take the focus from the button last pressed, so
    ' typing after 設定 went nowhere until the grid's MouseUp focused it.
    <Fact>
    Public Sub ClickOnStageGridTakesTheKeyboard()
        Mesh(1)
        FL3DCom.Koption(2) = 1
        Dim f2 As New FL3DDat2
        f2.Show()
        ' Button1 takes the focus first, and DoEvents lets that change settle before the handler
        ' is called.
        C(f2, "Button1").Focus()
        Application.DoEvents()
        ' The MouseUp handler is invoked with Nothing for both sender and event arguments.
        GetType(FL3DDat2).GetMethod("DataGrid1_MouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f2, {Nothing, Nothing})
        Application.DoEvents()
        Assert.True(C(f2, "DataGrid1").Focused)
        CloseAll()
    End Sub

    ' Stage 2 (fixed nodes) with three rows: row 2 marked -1, then three values pasted from row 1.
    ' The store drops row 2 first, so the paste fills the two kept rows and drops the third.
    <Fact>
    Public Sub PasteAfterARowMarkedForDeletionFillsTheKeptRows()
        Mesh(1)
        FL3DCom.Koption(2) = 0 : FL3DCom.Koption(3) = 0
        ' Index 0 is unused; rows 1 to 3 hold nodes 1, 2 and 3.
        FL3DCom.NboundP = 3 : FL3DCom.NrestP = {0, 1, 2, 3}
        FL3DCom.JfixP = New Integer(3, 4) {} : FL3DCom.VfixP = New Single(3, 4) {}
        Dim f2 As New FL3DDat2
        f2.Show()
        Dim dt = CType(GetType(FL3DDat2).GetField("Dtx", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f2), DataTable)
        ' -1 in column 1 of the second row marks that row for deletion.
        dt.Rows(1)(1) = "-1"
        Dim g = CType(C(f2, "DataGrid1"), DataGridView)
        ' The paste starts at column 1 of the first row.
        g.CurrentCell = g(1, 0)
        Clipboard.SetText("5" & vbCrLf & "6" & vbCrLf & "7")
        Click(f2, "Button6")
        Assert.Equal({2, 5, 6}, {FL3DCom.NboundP, FL3DCom.NrestP(1), FL3DCom.NrestP(2)})
        Click(f2, "Button7")                                   ' undo gives back the stored rows
        ' Undo gives back nodes 1 and 3, the rows left once row 2 was dropped, not the original
        ' three.
        Assert.Equal({2, 1, 3}, {FL3DCom.NboundP, FL3DCom.NrestP(1), FL3DCom.NrestP(2)})
        CloseAll()
    End Sub

    ' Without viscosity the fixed node and fixed face rows hold one φ value, and a paste there
    ' sets the value.
    <Fact>
    Public Sub PastedPotentialValuesAreStoredAsValues()
        Mesh(1)
        FL3DCom.IncVisc = 0 : FL3DCom.Koption(2) = 0 : FL3DCom.Koption(3) = 0
        FL3DCom.NboundP = 1 : FL3DCom.NrestP = {0, 1}
        FL3DCom.JfixP = New Integer(1, 4) {} : FL3DCom.VfixP = New Single(1, 4) {}
        ' Row 0 of KsurfRest is padding; row 1 is element 1, face 6.
        FL3DCom.NboundS = 1 : FL3DCom.KsurfRest = New Integer(,) {{0, 0, 0}, {0, 1, 6}}
        FL3DCom.JfixS = New Integer(1, 4) {} : FL3DCom.VfixS = New Single(1, 4) {}
        Dim f2 As New FL3DDat2
        f2.Show()
        Dim g = CType(C(f2, "DataGrid1"), DataGridView)
        ' Column 2 of the first fixed node row holds its single value.
        g.CurrentCell = g(2, 0)
        Clipboard.SetText("2.5")
        Click(f2, "Button6")
        Assert.Equal(2.5F, FL3DCom.VfixP(1, 1))
        ' An empty row list only sets the change flag and presses 設定, moving on to the fixed face
        ' stage.
        GridNext(f2, {})
        g.CurrentCell = g(3, 0)
        Clipboard.SetText("1.5")
        Click(f2, "Button6")
        Assert.Equal(1.5F, FL3DCom.VfixS(1, 1))
        ' Pasting a value leaves the fixed flags at 0.
        Assert.Equal({0, 0}, {FL3DCom.JfixP(1, 1), FL3DCom.JfixS(1, 1)})
        CloseAll()
    End Sub

    ' A result file of two time meshes that holds only the first block: time 2 and a negative
    ' time end at the end of the file with a message.
    <Fact>
    Public Sub InitialVelocitiesFromAMissingTimeEndWithAMessage()
        Mesh(1)
        Dim fy = Path.Combine(TempDir(), "r.rep")
        ' Only one block is written after the header lines, with rows of node number followed by
        ' 1, 2, 3, 4.
        Dim lines As New List(Of String) From {"a", "b", "c", "解析種類（0:定常、1:非定常）, 1", "x,1,x,2", "等温流", "＊＊ 速度・圧力等の出力 ＊＊", "head"}
        For i = 1 To 20
            lines.Add(i & ",1,2,3,4")
        Next
        File.WriteAllLines(fy, lines)
        ReDim FL3DCom.Vinit(20, 4)
        Dim f2 As New FL3DDat2
        f2.Show()
        Dim read = GetType(FL3DDat2).GetMethod("CfileInputU", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each t In {2, -1}
            ' KfileOK is set to 1 before each call, so its return to 0 shows the read was refused.
            FL3DCom.KfileOK = 1
            ' The last argument is the time mesh asked for: 2 lies beyond the data in the file and
            ' -1 is negative.
            Dim seen = ModalAnswer.Run(DialogResult.OK, Sub() read.Invoke(f2, New Object() {fy, 0, 0, 2, t}))
            Assert.Equal({"指定の時間メッシュのデータが解析結果ファイルにありません！"}, seen)
            Assert.Equal(0, FL3DCom.KfileOK)
        Next
        ' Time mesh 0 reads the block that exists; the last column of node 20's row, 4, lands in
        ' Vinit(20, 4).
        read.Invoke(f2, New Object() {fy, 0, 0, 2, 0})
        Assert.Equal(4.0F, FL3DCom.Vinit(20, 4))
        CloseAll()
    End Sub

    <Fact>
    Public Sub MoveTurnsAboutTheOriginThenShifts()
        Mesh(1)
        Dim f As New AnalDat8
        f.Show()
        ' TextBox1 holds the shift and TextBox6 the turn angle, as the asserted positions show.
        C(f, "TextBox1").Text = "10"
        C(f, "TextBox6").Text = "90"
        ' The confirmation is answered No, and the form closes itself.
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() Click(f, "Button1"))
        Assert.Contains("構造モデルを移動しました。", seen.Single())
        ' node 3 at (1, 0, 0) and node 17 at (1, 1, 1), turned 90 degrees about Z then shifted
        Assert.Equal({10.0, 1.0, 0.0}, {Math.Round(FL3DCom.Xdata(3), 4), Math.Round(FL3DCom.Ydata(3), 4), Math.Round(FL3DCom.Zdata(3), 4)})
        Assert.Equal({9.0, 1.0, 1.0}, {Math.Round(FL3DCom.Xdata(17), 4), Math.Round(FL3DCom.Ydata(17), 4), Math.Round(FL3DCom.Zdata(17), 4)})
        Assert.Equal(1, FL3DCom.KdataChange)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub DeleteDropsUnusedNodesAndEntriesOnRemovedItems()
        Mesh(2)
        ' n1 is the corner (0, 0, 0) used only by element 1; nShared at (1, 0, 0) lies on the face
        ' shared with element 2.
        Dim n1 = FL3DCom.NNelem(1, 1), nShared = FL3DCom.NNelem(2, 1)
        FL3DCom.NboundP = 2 : FL3DCom.NrestP = {0, n1, nShared}
        FL3DCom.JfixP = New Integer(2, 4) {} : FL3DCom.VfixP = New Single(2, 4) {}
        FL3DCom.VfixP(1, 1) = 9 : FL3DCom.VfixP(2, 1) = 0.5F
        ' Fixed faces on element 1 face 6 and element 2 face 5, one flux face on element 1, and a
        ' fixed temperature at node 32, which only element 2 uses.
        FL3DCom.NboundS = 2 : FL3DCom.KsurfRest = New Integer(,) {{0, 0, 0}, {0, 1, 6}, {0, 2, 5}}
        FL3DCom.JfixS = New Integer(2, 4) {} : FL3DCom.VfixS = New Single(2, 4) {}
        FL3DCom.Nflux = 1 : FL3DCom.KsurfFlux = New Integer(,) {{0, 0, 0}, {0, 1, 1}} : FL3DCom.Pnorm = {0, 1}
        FL3DCom.NBtempP = 1 : FL3DCom.NTrestP = {0, 32} : FL3DCom.TempFixP = {0, 80}
        Dim f As New FL3DDel1
        f.Show()
        C(f, "TextBox1").Text = "1"
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() Click(f, "Button1"))
        Assert.Contains("1 個の要素を削除しました。", seen.Single())

        ' Deleting element 1 leaves the other element with its 20 nodes renumbered 1 to 20, local
        ' node 1 now at (1, 0, 0).
        Assert.Equal({1, 20}, {FL3DCom.Nelem, FL3DCom.Npoint})
        Assert.Equal(Enumerable.Range(1, 20), Enumerable.Range(1, 20).Select(Function(j) FL3DCom.NNelem(1, j)).OrderBy(Function(n) n))
        Assert.Equal({1.0F, 0.0F, 0.0F}, {FL3DCom.Xdata(FL3DCom.NNelem(1, 1)), FL3DCom.Ydata(FL3DCom.NNelem(1, 1)), FL3DCom.Zdata(FL3DCom.NNelem(1, 1))})
        ' The fixed node n1 goes with its element, while nShared keeps its value 0.5 under its new
        ' number.
        Assert.Equal({1, 1}, {FL3DCom.NboundP, FL3DCom.NboundPb})
        Assert.Equal(FL3DCom.NNelem(1, 1), FL3DCom.NrestP(1))
        Assert.Equal(0.5F, FL3DCom.VfixP(1, 1))
        ' The face on element 1 is dropped, and element 2 face 5 becomes element 1 face 5; the
        ' flux on element 1 is dropped too.
        Assert.Equal({1, 1, 5}, {FL3DCom.NboundS, FL3DCom.KsurfRest(1, 1), FL3DCom.KsurfRest(1, 2)})
        Assert.Equal({0, 0}, {FL3DCom.Nflux, FL3DCom.Nfluxb})
        ' Node 32 is renumbered to 20 in the temperature table.
        Assert.Equal({1, 20}, {FL3DCom.NBtempP, FL3DCom.NTrestP(1)})
        Assert.Equal(1, FL3DCom.KdataChange)
    End Sub

    <Fact>
    Public Sub DeleteRefusesAllElementsAndNumbersOutOfRange()
        Mesh(2)
        Dim f As New FL3DDel1
        f.Show()
        ' 1-2 would remove both elements, 3 lies past Nelem and 2-1 runs backwards; each is
        ' refused with its message.
        For Each entry In {"1-2", "3", "2-1"}
            C(f, "TextBox1").Text = entry
            Dim seen = ModalAnswer.Run(DialogResult.No, Sub() Click(f, "Button1"))
            Assert.Contains(If(entry = "1-2", "すべての要素は削除できません！", "要素番号の入力が間違っています！"), seen.Single())
        Next
        ' Nothing changed and the form is still open, so it is closed here.
        Assert.Equal({2, 32}, {FL3DCom.Nelem, FL3DCom.Npoint})
        Assert.False(f.IsDisposed)
        f.Close()
    End Sub

    <Fact>
    Public Sub BulkSettingPicksOuterFacesInTheRangeAndNewestEntryWins()
        Mesh(2)
        ' An existing entry on element 1 face 6 with value 9 checks that a bulk entry on the same
        ' face replaces it.
        FL3DCom.NboundS = 1 : FL3DCom.KsurfRest = New Integer(,) {{0, 0, 0}, {0, 1, 6}}
        FL3DCom.JfixS = New Integer(1, 4) {} : FL3DCom.VfixS = New Single(1, 4) {}
        FL3DCom.VfixS(1, 1) = 9
        ReDim FL3DCom.BoundSVal(4, 2)
        Dim f As New FL3DDat3
        f.Show()
        ' With 0 and 0 in the range boxes the only outer face picked is face 6 of element 1;
        ' TextBox7 and TextBox8 give flag 1 and value 0.5.
        C(f, "TextBox1").Text = "0" : C(f, "TextBox2").Text = "0"
        C(f, "TextBox7").Text = "1" : C(f, "TextBox8").Text = "0.5"
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() Click(f, "Button1"))
        Assert.Contains("1 面に境界条件を設定しました。", seen.Single())
        ' The new entry replaces the old one on that face: count 1, flag 1 in column 1, value 0.5.
        Assert.Equal({1, 1, 1, 6, 1}, {FL3DCom.NboundS, FL3DCom.NboundSb, FL3DCom.KsurfRest(1, 1), FL3DCom.KsurfRest(1, 2), FL3DCom.JfixS(1, 1)})
        Assert.Equal(0.5F, FL3DCom.VfixS(1, 1))

        ' flux on the top faces (z = 1) of both elements; the shared face x = 1 is inner and a
        ' range with no outer face is refused
        FL3DCom.Nflux = 0
        ' A fresh form is used for the flux case.
        f = New FL3DDat3
        f.Show()
        CType(C(f, "RadioButton3"), RadioButton).Checked = True
        C(f, "TextBox5").Text = "1" : C(f, "TextBox15").Text = "2.5"
        ' The range 1 to 1 holds only the shared inner face, so the form refuses it.
        C(f, "TextBox1").Text = "1" : C(f, "TextBox2").Text = "1"
        seen = ModalAnswer.Run(DialogResult.No, Sub() Click(f, "Button1"))
        Assert.Contains("指定の座標範囲に外表面がありません！", seen.Single())
        ' With both limits blank, face 1 of each element is stored, the second checked with flux
        ' 2.5.
        C(f, "TextBox1").Text = "" : C(f, "TextBox2").Text = ""
        ModalAnswer.Run(DialogResult.No, Sub() Click(f, "Button1"))
        Assert.Equal({2, 1, 1, 2, 1}, {FL3DCom.Nflux, FL3DCom.KsurfFlux(1, 1), FL3DCom.KsurfFlux(1, 2), FL3DCom.KsurfFlux(2, 1), FL3DCom.KsurfFlux(2, 2)})
        Assert.Equal(2.5F, FL3DCom.Pnorm(2))
    End Sub

    <Fact>
    Public Sub X3DFileOfOneElementHoldsSixFacesAndTheNodes()
        Mesh(1)
        ' The title holds <, > and &, which must be escaped for the file to load as XML below.
        FL3DCom.Title = "X3D <試験> & 1"
        Dim d = TempDir()
        FL3DCom.Fm = Path.Combine(d, "model.dat")
        ' Xdata(1) is changed in memory after saving and is back at 0 after the export, so the
        ' export reads the model from model.dat.
        FL3DCom.DfileOutputU(FL3DCom.Fm)
        FL3DCom.Xdata(1) = 99
        Dim f As New X3DoutS
        f.Show()
        ' The form proposes model.x3d beside the data file.
        Assert.Equal(Path.Combine(d, "model.x3d"), C(f, "TextBox2").Text)
        Dim seen = ModalAnswer.Run(DialogResult.OK, Sub() Click(f, "Button1"))
        Assert.Contains("X3Dファイルを出力しました。", seen.Single())

        Dim doc As New XmlDocument()
        doc.Load(Path.Combine(d, "model.x3d"))
        Assert.Equal("X3D", doc.DocumentElement.Name)
        Dim idx = doc.SelectSingleNode("//IndexedFaceSet/@coordIndex").Value.Split(" "c).Select(Function(t) CInt(t)).ToList()
        ' Each of the six faces ends with -1 in coordIndex.
        Assert.Equal(6, idx.Where(Function(i) i = -1).Count())
        ' The indices are 0-based and together use all 20 nodes.
        Assert.Equal(Enumerable.Range(0, 20), idx.Where(Function(i) i >= 0).Distinct().OrderBy(Function(i) i))
        ' point holds one comma-separated triple per node, in node order, parsed here with
        ' invariant culture.
        Dim pts = doc.SelectSingleNode("//Coordinate/@point").Value.Split(","c)
        Assert.Equal(20, pts.Length)
        For i = 1 To 20
            Assert.Equal({FL3DCom.Xdata(i), FL3DCom.Ydata(i), FL3DCom.Zdata(i)}, pts(i - 1).Trim().Split(" "c).Select(Function(t) Single.Parse(t, Globalization.CultureInfo.InvariantCulture)))
        Next
        Assert.Equal(0.0F, FL3DCom.Xdata(1))
    End Sub
End Class
