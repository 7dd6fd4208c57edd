Public Class MenuTests
    Private Shared Function TempDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "fl3d-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub OptionsAreKeptAcrossARestart()
        FL3DCom.DirOpen = TempDir()
        FL3DCom.Koption(1) = 0 : FL3DCom.Koption(2) = 1 : FL3DCom.Koption(3) = 0
        FL3DCom.Kscreen = 1 : FL3DCom.KcomSide = 1
        FL3DCom.OptFileOut()
        For j = 1 To 3
            FL3DCom.Koption(j) = 1
        Next
        FL3DCom.Kscreen = 0 : FL3DCom.KcomSide = 0
        FL3DCom.OptFileIn()
        Assert.Equal({0, 1, 0}, {FL3DCom.Koption(1), FL3DCom.Koption(2), FL3DCom.Koption(3)})
        Assert.Equal(1, FL3DCom.Kscreen)
        Assert.Equal(1, FL3DCom.KcomSide)
    End Sub

    <Fact>
    Public Sub DataCheckFindsANodeThatNoElementUses()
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
End Class
