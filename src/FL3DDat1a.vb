''' <summary>
''' Entry screen for the fluid properties held in FL3DCom: density, and with viscosity the
''' viscosity, specific heat, thermal conductivity and the coefficients A0 to A5 of the viscosity
''' formula chosen by Kvisc on FL3DDat1. 設定 stores them and goes on to the table entry FL3DDat2;
''' 戻る goes back to FL3DDat1 without storing.
''' </summary>
Public Class FL3DDat1a
    '
    Dim TextA(5) As TextBox
    Dim LabelA(5) As Label
    ' Na is the number of coefficients the formula uses, or -1 without viscosity.
    Dim Na As Integer
    '
    Private Sub DispSet()
        '
        '   < 画面をセット >
        '
        Dim I As Integer
        '   粘度式の係数の個数（粘度式の種類番号による）
        Select Case FL3DCom.Kvisc
            Case 1
                Na = 3
                Label7.Text = "1)η=A0*EXP(A1*Temp)*(GD^A2)"
            Case 2
                Na = 6
                Label7.Text = "2)LGT(η)=A0+A1*LGT(GD)+A2*Temp+A3*(LGT(GD)^2)+A4*LGT(GD)*Temp+A5*(Temp^2)"
            Case 3
                Na = 6
                Label7.Text = "3)LOG(η）=A0+A1*LOG(GD)+A2*Temp+A3*(LOG(GD)^2)+A4*LOG(GD)*Temp+A5*(Temp^2)"
            Case 4
                Na = 3
                Label7.Text = "4)μ=A0+A1*Temp+A2*Temp^2"
            Case Else
                Na = 0
                Label7.Text = "0)粘度式なし"
        End Select
        '   非粘性の場合は密度のみ
        If FL3DCom.IncVisc = 0 Then Na = -1
        Label3.Visible = (Na >= 0)
        TextBox2.Visible = (Na >= 0)
        Label4.Visible = (Na >= 0)
        TextBox3.Visible = (Na >= 0)
        Label5.Visible = (Na >= 0)
        TextBox4.Visible = (Na >= 0)
        Label6.Visible = (Na >= 0)
        Label7.Visible = (Na >= 0)
        For I = 0 To 5
            LabelA(I).Visible = (I < Na)
            TextA(I).Visible = (I < Na)
            TextA(I).Text = LTrim(Str(FL3DCom.Avisc(I)))
        Next I
        '
        TextBox1.Text = LTrim(Str(FL3DCom.Rou))
        TextBox2.Text = LTrim(Str(FL3DCom.Rmyu))
        TextBox3.Text = LTrim(Str(FL3DCom.Ctherm))
        TextBox4.Text = LTrim(Str(FL3DCom.Rlamda))
    End Sub
    Private Sub PropSet()
        '
        '   < 物理量データをセット >
        '
        Dim I As Integer
        Dim Tempf As Single
        '   密度
        Tempf = FL3DCom.Rou
        FL3DCom.Rou = Val(TextBox1.Text)
        If Tempf <> FL3DCom.Rou Then FL3DCom.KdataChange = 1
        If FL3DCom.IncVisc = 0 Then Exit Sub
        '   粘度
        Tempf = FL3DCom.Rmyu
        FL3DCom.Rmyu = Val(TextBox2.Text)
        If Tempf <> FL3DCom.Rmyu Then FL3DCom.KdataChange = 1
        '   比熱
        Tempf = FL3DCom.Ctherm
        FL3DCom.Ctherm = Val(TextBox3.Text)
        If Tempf <> FL3DCom.Ctherm Then FL3DCom.KdataChange = 1
        '   熱伝導率
        Tempf = FL3DCom.Rlamda
        FL3DCom.Rlamda = Val(TextBox4.Text)
        If Tempf <> FL3DCom.Rlamda Then FL3DCom.KdataChange = 1
        '   粘度式の係数（粘度式が使うものだけ）
        For I = 0 To Na - 1
            Tempf = FL3DCom.Avisc(I)
            FL3DCom.Avisc(I) = Val(TextA(I).Text)
            If Tempf <> FL3DCom.Avisc(I) Then FL3DCom.KdataChange = 1
        Next I
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        Call PropSet()
        Dim NewForm As New FL3DDat2
        NewForm.Show()
        Me.Close()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        Dim NewForm As New FL3DDat1
        NewForm.Show()
        Me.Close()
    End Sub
    Private Sub FL3DDat1a_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        TextA(0) = TextBox5 : TextA(1) = TextBox6 : TextA(2) = TextBox7
        TextA(3) = TextBox8 : TextA(4) = TextBox9 : TextA(5) = TextBox10
        LabelA(0) = Label8 : LabelA(1) = Label9 : LabelA(2) = Label10
        LabelA(3) = Label11 : LabelA(4) = Label12 : LabelA(5) = Label13
        Call DispSet()
    End Sub
End Class
