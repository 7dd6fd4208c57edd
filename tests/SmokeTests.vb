Public Class SmokeTests
    <Fact>
    Public Sub Smoke()
        Assert.Equal(0, FL3DCom.KindElem)
    End Sub
End Class
