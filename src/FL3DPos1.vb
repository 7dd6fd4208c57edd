''' <summary>
''' Chooses the contour variable Kvalue (1 pressure, 2 temperature, 3 shear rate, 4 shear stress,
''' 5 speed) for the contour plot and the contour slide show, then opens FL3DPos2.
''' </summary>
Public Class FL3DPos1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '対象変数の設定
        If RadioButton1.Checked Then
            Kvalue = 1
        ElseIf RadioButton2.Checked Then
            Kvalue = 2
        ElseIf RadioButton3.Checked Then
            Kvalue = 3
        ElseIf RadioButton4.Checked Then
            Kvalue = 4
        Else
            Kvalue = 5
        End If

        Dim fp2 As New FL3DPos2
        fp2.Show()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FL3DPos1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If KindPost = 3 Then
            Label1.Text = "等高線図スライドショー"
        Else
            Label1.Text = "等高線図の作画"
        End If
        ' Temperature exists only in non-isothermal results, and shear values only in viscous ones.
        RadioButton2.Enabled = (KindTherm > 0)
        RadioButton3.Enabled = (IncVisc > 0)
        RadioButton4.Enabled = (IncVisc > 0)
        RadioButton1.Checked = True
    End Sub
End Class
