Imports System.Reflection

Public Class MenuTests
    ''' <summary>
    ''' The four settings files in the startup folder. The first-start test deletes them all.
    ''' </summary>
    Private Shared ReadOnly Settings() As String = {"FL3DPara.tmp", "FL3DParaT.tmp", "FL3DOpt.tmp", "FL3DUseFile.tmp"}

    ' The menu keeps its settings beside the program, as it does at a user's first start.
    Private Shared Function StartMenu() As FL3DMenu
        Dim menu As New FL3DMenu()
        menu.Show()
        Return menu
    End Function

    ' FL3DCal4.ParaInp, the solver's reader of an AI parameter file: kh = -1 means no usable sets.
    Private Shared Function ParaInp(ByVal f As String) As Integer
        ' The second parameter is ByRef, and reflection's Invoke copies the changed value back
        ' into args, which is how args(1) returns kh.
        Dim args() As Object = {f, 0}
        GetType(FL3DCal4).GetMethod("ParaInp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New FL3DCal4(), args)
        Return CInt(args(1))
    End Function

    <Fact>
    Public Sub FirstStartInAnEmptyFolderWritesTheAIFilesAndEmptyRecentList()
        ' With every settings file deleted, the menu must rebuild defaults: three options checked,
        ' an empty recent list and both AI files readable.
        For Each f In Settings
            File.Delete(Path.Combine(Application.StartupPath, f))
        Next
        Dim menu = StartMenu()
        Assert.True(menu.MenuOpt1.Checked And menu.MenuOpt2.Checked And menu.MenuOpt3.Checked)
        Assert.False(menu.UseFileA1.Enabled)
        Assert.Equal(0, ParaInp(FL3DCom.Fpara(1)))
        Assert.Equal(7, FL3DCom.NparaSet)
        Assert.Equal(0.07046015F, FL3DCom.ParaSet(1, 1))
        Assert.Equal(0, ParaInp(FL3DCom.Fpara(2)))
        Assert.Equal(1897.941F, FL3DCom.ParaSet(7, 3))
        menu.Close()
    End Sub

    <Fact>
    Public Sub AIInitialisationWithAndWithoutPresetSets()
        Dim menu = StartMenu()
        ' As the test expects, MenuItem5 leaves both AI files without usable sets (kh = -1), and
        ' MenuItem6 restores the preset sets.
        menu.MenuItem5.PerformClick()
        Assert.Equal(-1, ParaInp(FL3DCom.Fpara(1)))
        Assert.Equal(-1, ParaInp(FL3DCom.Fpara(2)))
        menu.MenuItem6.PerformClick()
        Assert.Equal(0, ParaInp(FL3DCom.Fpara(1)))
        Assert.Equal(6.501607F, FL3DCom.ParaSet(1, 6))
        menu.Close()
    End Sub

    <Fact>
    Public Sub OptionsAreKeptAcrossARestart()
        Dim menu = StartMenu()
        Dim before As Boolean = menu.MenuOpt1.Checked
        ' The option is toggled, then the menu is closed and restarted. A checked option maps to
        ' Koption(1) = 1, so before = True expects Koption(1) = 0 after the restart. The last
        ' click restores the original option for the other tests.
        menu.MenuOpt1.PerformClick()
        menu.Close()
        menu = StartMenu()
        Assert.Equal(Not before, menu.MenuOpt1.Checked)
        Assert.Equal(If(before, 0, 1), FL3DCom.Koption(1))
        menu.MenuOpt1.PerformClick()
        menu.Close()
    End Sub

    <Fact>
    Public Sub DataCheckFindsANodeThatNoElementUses()
        ' With Npoint = 21 and an element using only nodes 1 to 20, node 21 is unused. Zero
        ' boundary counts and no viscosity leave that as the only finding, which gives Kstore = 7.
        ' With 20 nodes, no message and Kstore = 0 are expected.
        FL3DCom.Nelem = 1 : FL3DCom.Npoint = 21
        ReDim FL3DCom.NNelem(1, 20)
        For j = 1 To 20
            FL3DCom.NNelem(1, j) = j
        Next
        FL3DCom.NboundP = 0 : FL3DCom.NBtempP = 0 : FL3DCom.NboundS = 0 : FL3DCom.NBtempS = 0 : FL3DCom.Nflux = 0
        FL3DCom.IncVisc = 0
        Dim Kstore As Integer
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() FL3DCom.DataCheck(0, Kstore))
        Assert.Contains("節点 21 はどの要素にも使われていません。", seen.Single())
        Assert.Equal(7, Kstore)

        FL3DCom.Npoint = 20
        seen = ModalAnswer.Run(DialogResult.No, Sub() FL3DCom.DataCheck(0, Kstore))
        Assert.Empty(seen)
        Assert.Equal(0, Kstore)
    End Sub
    <Fact>
    Public Sub RecentFileAndMergeAskBeforeUnsavedDataIsDropped()
        Dim menu = StartMenu()
        ' Unsaved changes are flagged. Answering No to the prompt must leave Fm unchanged and open
        ' neither AnalDat6 nor FL3DDat9.
        FL3DCom.KdataChange = 1 : FL3DCom.Fm = "a.dat" : FL3DCom.UFileA(1) = "b.dat"
        Dim open = GetType(FL3DMenu).GetMethod("UFileAOpen", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() open.Invoke(menu, New Object() {1}))
        Assert.Contains("保存しないで続けますか？", seen.Single())
        Assert.Equal("a.dat", FL3DCom.Fm)
        Assert.Empty(Application.OpenForms.OfType(Of AnalDat6)())
        seen = ModalAnswer.Run(DialogResult.No, Sub() menu.MenuFile7.PerformClick())  ' 構造の合成
        Assert.Contains("保存しないで続けますか？", seen.Single())
        Assert.Empty(Application.OpenForms.OfType(Of FL3DDat9)())
        ' The flag is cleared so the menu closes and later tests start without unsaved changes.
        FL3DCom.KdataChange = 0
        menu.Close()
    End Sub
End Class
