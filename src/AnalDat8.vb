''' <summary>
''' Moves the structure model: every node is turned about the origin by the angles about the X, Y
''' and Z axes, in that order (degrees, right-handed), and then shifted by the translation.
''' </summary>
Public Class AnalDat8
    '
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        '   移動の実行
        '
        Dim I As Integer
        ' Single precision is used throughout, and the X0, Y0 and Z0 copies keep each node's old
        ' coordinates while its new ones are written.
        Dim Dx, Dy, Dz, Ax, Ay, Az, X0, Y0, Z0 As Single
        Dim Tmat(4, 4) As Single
        '
        Dx = Val(TextBox1.Text)
        Dy = Val(TextBox2.Text)
        Dz = Val(TextBox3.Text)
        Ax = Val(TextBox4.Text)
        Ay = Val(TextBox5.Text)
        Az = Val(TextBox6.Text)
        ' Val gives 0 for blank or non-numeric text, so such boxes count as zero, and a move with
        ' every value zero is refused.
        If Dx = 0 And Dy = 0 And Dz = 0 And Ax = 0 And Ay = 0 And Az = 0 Then
            MsgBox("移動量が入力されていません！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        '
        '   回転行列（Ｘ軸→Ｙ軸→Ｚ軸の順）と平行移動
        '
        Call TmatrixCalD(Ax, Ay, Az, Tmat)
        ' Each node gets new = Tmat(1..3, 1..3) times old, plus (Dx, Dy, Dz); the shift is added
        ' after the turn, so it is not itself turned.
        For I = 1 To FL3DCom.Npoint
            ' The old values are taken first so that the new Y and Z are built from the original
            ' X, not the X just rewritten.
            X0 = FL3DCom.Xdata(I) : Y0 = FL3DCom.Ydata(I) : Z0 = FL3DCom.Zdata(I)
            FL3DCom.Xdata(I) = Tmat(1, 1) * X0 + Tmat(1, 2) * Y0 + Tmat(1, 3) * Z0 + Dx
            FL3DCom.Ydata(I) = Tmat(2, 1) * X0 + Tmat(2, 2) * Y0 + Tmat(2, 3) * Z0 + Dy
            FL3DCom.Zdata(I) = Tmat(3, 1) * X0 + Tmat(3, 2) * Y0 + Tmat(3, 3) * Z0 + Dz
        Next I
        ' Marks the model as unsaved; AnalDat6 sets this back to 0 after a successful read or
        ' save.
        FL3DCom.KdataChange = 1
        '
        '   保存
        '
        If MsgBox("構造モデルを移動しました。" & Cr & "新しい構造データをファイルへ出力しますか？", MsgBoxStyle.YesNo, "構造モデルの移動") = MsgBoxResult.Yes Then
            ' InOut must be set before the new form loads, because AnalDat6 reads it in Load to
            ' choose save mode; Show is modeless, so this form closes at once.
            FL3DCom.InOut = 1
            Dim NewForm As New AnalDat6
            NewForm.Show()
        End If
        Me.Close()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        Me.Close()
    End Sub
    Private Sub AnalDat8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        TextBox1.Text = "0" : TextBox2.Text = "0" : TextBox3.Text = "0"
        TextBox4.Text = "0" : TextBox5.Text = "0" : TextBox6.Text = "0"
    End Sub
End Class
