''' <summary>
''' Checks that a model in the shared FL3DCom state survives a round trip through its data file.
''' MakeModel fills every table with values that need many digits, ModelValues flattens the whole
''' model into one list, and RunAnalDat6 drives the AnalDat6 form as a user would. The first test
''' saves, overwrites the state, reads the file back and compares the lists. The second checks the
''' backup kept on a second save. The third feeds DfileInputU a header of another format and a
''' truncated file, and expects an exception with the model left as it was.
''' </summary>
Public Class FileTests
    ' One 20-node hexahedron with an entry in every table and values that a short text would not
    ' keep exactly.
    Private Shared Sub MakeModel()
        FL3DCom.Ndim = 4 : FL3DCom.KindElem = 0 : FL3DCom.IncVisc = 1
        FL3DCom.Title = "試験モデル, 1要素"
        FL3DCom.Npoint = 20 : FL3DCom.Nelem = 1
        ReDim FL3DCom.NNelem(1, 20), FL3DCom.Xdata(20), FL3DCom.Ydata(20), FL3DCom.Zdata(20)
        ReDim FL3DCom.Vinit(20, 4), FL3DCom.TempInit(20)
        For j = 1 To 20
            ' Connectivity runs backwards (node 20 first), so a reader that refilled the table in
            ' index order would produce a different list.
            FL3DCom.NNelem(1, j) = 21 - j
            ' Thirds, tenths and 1E-7 have no short decimal form (j = 1 gives X ≈ 0.33333334), so
            ' the written text must carry enough digits to read back bit-equal.
            FL3DCom.Xdata(j) = j / 3.0F : FL3DCom.Ydata(j) = -j * 0.1F : FL3DCom.Zdata(j) = j * 1.0E-7F
            For k = 1 To 4
                FL3DCom.Vinit(j, k) = j + k / 7.0F
            Next
            FL3DCom.TempInit(j) = 20 + j / 9.0F
        Next
        FL3DCom.NboundP = 2 : FL3DCom.NboundS = 1 : FL3DCom.NBtempP = 1 : FL3DCom.NBtempS = 1 : FL3DCom.Nflux = 1
        ' Index 0 of every table is padding. The data rows start at 1, so NrestP lists two nodes,
        ' 3 and 5, to match NboundP = 2.
        FL3DCom.NrestP = {0, 3, 5}
        FL3DCom.JfixP = New Integer(,) {{0, 0, 0, 0, 0}, {0, 1, 1, 0, -1}, {0, 0, 0, 1, 1}}
        FL3DCom.VfixP = New Single(,) {{0, 0, 0, 0, 0}, {0, 0.1F, 0.2F, 0, 0}, {0, 0, 0, 1.5F, 100}}
        ' Each surface and temperature table gets exactly one data row, matching its count of 1
        ' set above.
        FL3DCom.KsurfRest = New Integer(,) {{0, 0, 0}, {0, 1, 6}}
        FL3DCom.JfixS = New Integer(,) {{0, 0, 0, 0, 0}, {0, 1, 1, 1, 0}}
        FL3DCom.VfixS = New Single(,) {{0, 0, 0, 0, 0}, {0, 0, 0, -0.3F, 0}}
        FL3DCom.NTrestP = {0, 7} : FL3DCom.TempFixP = {0, 80.5F}
        FL3DCom.KsurfTrest = New Integer(,) {{0, 0, 0}, {0, 1, 2}} : FL3DCom.TempFixS = {0, 30}
        FL3DCom.KsurfFlux = New Integer(,) {{0, 0, 0}, {0, 1, 3}} : FL3DCom.Pnorm = {0, 2.5E-3F}
        FL3DCom.Kvisc = 2 : FL3DCom.KBodyForce = 1 : FL3DCom.InitDataV = 1 : FL3DCom.InitDataT = 1
        FL3DCom.KpressP = 4 : FL3DCom.PressStd = 1.25F
        FL3DCom.Rou = 998.2F : FL3DCom.Rmyu = 0.001002F : FL3DCom.Ctherm = 4182 : FL3DCom.Rlamda = 0.6F
        For j = 0 To 5
            FL3DCom.Avisc(j) = (j + 1) / 11.0F
        Next
        FL3DCom.Accel(1) = 0 : FL3DCom.Accel(2) = 0 : FL3DCom.Accel(3) = -9.80665F
    End Sub

    ' Every model value in one list, so two models compare with a single Assert.Equal.
    Private Shared Function ModelValues() As List(Of Object)
        ' Scalars come first and each array follows. Enumerating an Array yields every element in
        ' row-major order, so 2-D tables are compared cell by cell.
        Dim v As New List(Of Object) From {FL3DCom.Title, FL3DCom.IncVisc, FL3DCom.Npoint, FL3DCom.Nelem,
            FL3DCom.NboundP, FL3DCom.NboundS, FL3DCom.NBtempP, FL3DCom.NBtempS, FL3DCom.Nflux, FL3DCom.Kvisc,
            FL3DCom.KBodyForce, FL3DCom.InitDataV, FL3DCom.InitDataT, FL3DCom.KpressP, FL3DCom.PressStd,
            FL3DCom.Rou, FL3DCom.Rmyu, FL3DCom.Ctherm, FL3DCom.Rlamda}
        For Each a As Array In {FL3DCom.Avisc, FL3DCom.Accel, FL3DCom.NNelem, FL3DCom.Xdata, FL3DCom.Ydata,
                FL3DCom.Zdata, FL3DCom.NrestP, FL3DCom.JfixP, FL3DCom.VfixP, FL3DCom.KsurfRest, FL3DCom.JfixS,
                FL3DCom.VfixS, FL3DCom.NTrestP, FL3DCom.TempFixP, FL3DCom.KsurfTrest, FL3DCom.TempFixS,
                FL3DCom.KsurfFlux, FL3DCom.Pnorm, FL3DCom.Vinit, FL3DCom.TempInit}
            ' The rank and first upper bound come before each array's elements, so a reader that
            ' left an array at a smaller size changes the list even when the leading values match.
            v.Add(a.Rank & ":" & a.GetUpperBound(0))
            v.AddRange(a.Cast(Of Object)())
        Next
        Return v
    End Function

    ' AnalDat6 as the menu opens it, its 設定 pressed; returns the messages it showed.
    Private Shared Function RunAnalDat6(ByVal inout As Integer) As List(Of String)
        ' The save tests pass 1 and the read-back passes 0.
        FL3DCom.InOut = inout
        ' Modal messages are answered No and collected, so an empty result means the run finished
        ' without showing one.
        Return ModalAnswer.Run(DialogResult.No,
            Sub()
                Dim f As New AnalDat6
                f.Show()
                Assert.Equal(FL3DCom.Fm, f.Controls("TextBox1").Text)
                CType(f.Controls("Button1"), Button).PerformClick()
                ' A successful press is expected to close the form.
                Assert.True(f.IsDisposed)
            End Sub)
    End Function

    <Fact>
    Public Sub SavedModelReadsBackAsTheSameModel()
        Dim d As String = TempDir()
        Dim fx As String = Path.Combine(d, "model.dat")
        FL3DCom.DirOpen = Directory.CreateDirectory(Path.Combine(d, "prog")).FullName
        ' fx sits in slot 3. After the read it must move to slot 1, with the others shifted down
        ' once and no duplicate.
        FL3DCom.UFileA = {"", "a.dat", "b.dat", fx, "c.dat", "d.dat", "e.dat"}
        MakeModel()
        Dim saved = ModelValues()
        FL3DCom.Fm = fx : FL3DCom.KdataChange = 1 : FL3DCom.Koption(1) = 1
        Assert.Empty(RunAnalDat6(1))
        ' A first save has no earlier file, so no .bak may appear.
        Assert.False(File.Exists(Path.Combine(d, "model.bak")))

        ' Scalars are changed and arrays resized, so only a complete read can restore the saved
        ' list.
        FL3DCom.Title = "別" : FL3DCom.Npoint = 3 : FL3DCom.Rou = 1 : FL3DCom.Accel(3) = 0
        ReDim FL3DCom.Xdata(3), FL3DCom.VfixP(0, 4), FL3DCom.TempInit(0)
        ' The recent list is blanked and reloaded with UseFileAIn. Finding fx in slot 1 shows the
        ' save recorded it at the top.
        FL3DCom.UFileA = {"", "", "", "", "", "", ""}
        FL3DCom.UseFileAIn()
        Assert.Equal(fx, FL3DCom.UFileA(1))
        ' Fy is cleared, so the expected model.rep path has to come from the read itself.
        FL3DCom.Fy = "" : FL3DCom.KdataChange = 1
        Assert.Empty(RunAnalDat6(0))

        Assert.Equal(saved, ModelValues())
        Assert.Equal(fx, FL3DCom.Fm)
        Assert.Equal(Path.Combine(d, "model.rep"), FL3DCom.Fy)
        Assert.Equal(0, FL3DCom.KdataChange)
        Assert.Equal(1, FL3DCom.KnewUFileA)
        Assert.Equal({fx, "a.dat", "b.dat", "c.dat", "d.dat", "e.dat"}, FL3DCom.UFileA.Skip(1))
        Assert.Equal({2, 1, 1, 1, 1}, {FL3DCom.NboundPb, FL3DCom.NboundSb, FL3DCom.NBtempPb, FL3DCom.NBtempSb, FL3DCom.Nfluxb})
    End Sub

    <Fact>
    Public Sub SecondSaveWithBackupOptionKeepsTheOldFile()
        Dim d As String = TempDir()
        Dim fx As String = Path.Combine(d, "model.dat")
        FL3DCom.DirOpen = Directory.CreateDirectory(Path.Combine(d, "prog")).FullName
        MakeModel()
        FL3DCom.Fm = fx : FL3DCom.Koption(1) = 1
        Assert.Empty(RunAnalDat6(1))
        ' The text of the first save is kept so the .bak written by the second save can be
        ' compared with it exactly.
        Dim first As String = File.ReadAllText(fx)
        FL3DCom.Title = "変更後"
        Assert.Empty(RunAnalDat6(1))
        Assert.Equal(first, File.ReadAllText(Path.Combine(d, "model.bak")))
        Assert.Contains("変更後", File.ReadAllText(fx))
    End Sub

    <Fact>
    Public Sub FileOfAnotherProgramOrCutShortIsRefusedAndModelKept()
        Dim d As String = TempDir()
        Dim fx As String = Path.Combine(d, "model.dat")
        MakeModel()
        FL3DCom.DfileOutputU(fx)
        Dim lines = File.ReadAllLines(fx)
        ' Two values are changed after writing, so the kept state differs from the file and any
        ' partial assignment by a failing read would show.
        FL3DCom.Npoint = 0 : FL3DCom.Rou = 0
        Dim kept = ModelValues()

        ' Three header lines of the result format have to be refused as a data file.
        File.WriteAllLines(fx, {"＜＜３次元流れ解析の計算結果＞＞", "題名", "解析種類（0:定常、1:非定常）, 0"})
        Assert.ThrowsAny(Of Exception)(Sub() FL3DCom.DfileInputU(fx))
        Assert.Equal(kept, ModelValues())

        ' Dropping the last 15 lines ends the file inside the tables. The reader must throw
        ' without touching the shared values.
        File.WriteAllLines(fx, lines.Take(lines.Length - 15))
        Assert.ThrowsAny(Of Exception)(Sub() FL3DCom.DfileInputU(fx))
        Assert.Equal(kept, ModelValues())
    End Sub
End Class
