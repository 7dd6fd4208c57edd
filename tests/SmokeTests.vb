Public Class SmokeTests
    <Fact>
    Public Sub Smoke()
        Dim seen = ModalAnswer.Run(DialogResult.No, Sub() Assert.Equal(MsgBoxResult.No, MsgBox("続けますか？", MsgBoxStyle.YesNo)))
        Assert.Equal("続けますか？", seen.Single())
    End Sub
End Class
