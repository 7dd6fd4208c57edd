''' <summary>
''' Sets one kind of face boundary on every outer face whose eight nodes lie in the given
''' coordinate range (a blank limit is no limit; min = max picks a plane). BoundSVal is the table of
''' values: BoundSVal(m, 1) and BoundSVal(m, 2) are the constraint and the value of component m
''' (1 to Ndim) for fixed faces, BoundSVal(0, 2) the temperature or flux value. New entries are
''' added after the stored ones, and the duplicate checks keep the newest entry for a face.
''' </summary>
Public Class FL3DDat3
    '
    ' Kind 1: velocity/pressure (or potential) fixed faces, 2: temperature fixed faces, 3: flux
    ' faces. TextF(m) and TextV(m) are the constraint and value boxes of component m.
    Dim Kind As Integer
    ''' <summary>
    ''' Slot 0 of both arrays is unused; they are bound to the boxes only in FL3DDat3_Load, so they
    ''' are Nothing until the form has loaded.
    ''' </summary>
    Dim TextF(4), TextV(4) As TextBox
    '
    Private Sub DispSet()
        '
        '   < 画面をセット >
        '
        Dim M As Integer
        For M = 1 To 4
            ' Constraint boxes appear only for viscous fixed faces, while the first value box also
            ' appears without viscosity, where it carries the φ value.
            TextF(M).Visible = (Kind = 1 And FL3DCom.IncVisc = 1)
            TextV(M).Visible = (Kind = 1 And (M = 1 Or FL3DCom.IncVisc = 1))
        Next M
        Label9.Visible = (Kind = 1)
        Label10.Visible = (Kind = 1 And FL3DCom.IncVisc = 1)
        Label12.Visible = (Kind = 1)
        Label13.Visible = (Kind = 1 And FL3DCom.IncVisc = 1)
        Label14.Visible = (Kind = 1 And FL3DCom.IncVisc = 1)
        Label15.Visible = (Kind = 1 And FL3DCom.IncVisc = 1)
        ' Temperature and flux faces take one value from TextBox15, which Button1 stores in
        ' BoundSVal(0, 2).
        Label17.Visible = (Kind <> 1)
        TextBox15.Visible = (Kind <> 1)
        Select Case Kind
            Case 1
                If FL3DCom.IncVisc = 0 Then
                    Label12.Text = "φ値"
                    Label18.Text = "速度ポテンシャルのφ値が小さい方から大きい方へ流れます。"
                Else
                    Label12.Text = "U"
                    Label18.Text = "［拘束値］0：固定しない、 1：固定する、-1：固定する（強制非壁面、速度固定のみ）"
                End If
            Case 2
                Label17.Text = "温度"
                Label18.Text = ""
            Case 3
                If FL3DCom.IncVisc = 0 Then
                    Label17.Text = "流速"
                    Label18.Text = "［流速］面垂直方向（流出が正）"
                Else
                    Label17.Text = "熱流束"
                    Label18.Text = "熱流束は、単位面積当たりの垂直方向（流出が正）の値を入力してください。"
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Ksel must be sized (Nelem, 6) and zeroed by the caller; it is an array, so the 1 flags
    ''' written here reach the caller even though it is passed ByVal.
    ''' </summary>
    Private Sub FaceSelect(ByVal Ksel(,) As Integer, ByRef Nsel As Integer)
        '
        '   < 座標範囲内の外表面を選ぶ >
        '
        Dim I, J, K, M, Node(8) As Integer
        Dim Rmin(3), Rmax(3), Pos(3), Tol As Single
        Dim Kuse(3, 2) As Integer
        ' Axis K takes its minimum from Tbox(2K-1) and its maximum from Tbox(2K); for Y (K = 2)
        ' these are TextBox3 and TextBox4.
        Dim Tbox() As TextBox = {Nothing, TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6}
        '   座標範囲（空欄は制限なし）
        For K = 1 To 3
            ' In a single-line If, both statements after Then are conditional, so a blank box
            ' leaves Kuse at 0 and that limit is ignored.
            If Tbox(2 * K - 1).Text.Trim <> "" Then Kuse(K, 1) = 1 : Rmin(K) = Val(Tbox(2 * K - 1).Text)
            If Tbox(2 * K).Text.Trim <> "" Then Kuse(K, 2) = 1 : Rmax(K) = Val(Tbox(2 * K).Text)
        Next K
        '   座標の判定誤差（モデルの大きさの 1E-5）
        Tol = 0
        For I = 1 To FL3DCom.Npoint
            Tol = Math.Max(Tol, Math.Abs(FL3DCom.Xdata(I)))
            Tol = Math.Max(Tol, Math.Abs(FL3DCom.Ydata(I)))
            Tol = Math.Max(Tol, Math.Abs(FL3DCom.Zdata(I)))
        Next I
        ' With a largest absolute coordinate of 200, Tol is 0.002, so with min = 100 a node at x =
        ' 99.999 is kept (it is not below 99.998); if every coordinate is 0, Tol is 0 and the
        ' comparison is exact.
        Tol = Tol * 0.00001
        '   外表面（内部面でない面）
        ReDim FL3DCom.KdrawElem(FL3DCom.Nelem)
        ReDim FL3DCom.KSelem(FL3DCom.Nelem, 6)
        For I = 1 To FL3DCom.Nelem
            FL3DCom.KdrawElem(I) = 1
        Next I
        Call InnerCheck2(1, FL3DCom.Nelem)
        Nsel = 0
        For I = 1 To FL3DCom.Nelem
            For J = 1 To 6
                ' Only faces whose KSelem entry is still 0 after InnerCheck2 are treated as outer
                ' faces.
                If FL3DCom.KSelem(I, J) <> 0 Then Continue For
                Call SurfaceSet(I, J, Node)
                ' A face starts selected and is dropped if any of its eight nodes lies outside an
                ' active limit by more than Tol.
                Ksel(I, J) = 1
                For M = 1 To 8
                    Pos(1) = FL3DCom.Xdata(Node(M))
                    Pos(2) = FL3DCom.Ydata(Node(M))
                    Pos(3) = FL3DCom.Zdata(Node(M))
                    For K = 1 To 3
                        If Kuse(K, 1) > 0 And Pos(K) < Rmin(K) - Tol Then Ksel(I, J) = 0
                        If Kuse(K, 2) > 0 And Pos(K) > Rmax(K) + Tol Then Ksel(I, J) = 0
                    Next K
                Next M
                Nsel = Nsel + Ksel(I, J)
            Next J
        Next I
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        '   一括設定の実行
        '
        Dim I, J, K, M, N, Nsel, Ndup As Integer
        Dim Ksel(FL3DCom.Nelem, 6) As Integer
        '
        '   設定値の表
        For M = 1 To FL3DCom.Ndim
            FL3DCom.BoundSVal(M, 1) = Val(TextF(M).Text)
            FL3DCom.BoundSVal(M, 2) = Val(TextV(M).Text)
        Next M
        FL3DCom.BoundSVal(0, 2) = Val(TextBox15.Text)
        '
        Call FaceSelect(Ksel, Nsel)
        ' With no matching face, nothing is added and the form stays open for new limits.
        If Nsel = 0 Then
            MsgBox("指定の座標範囲に外表面がありません！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        '
        '   既存のデータの後に追加し、重複は新しいデータを残す
        Select Case Kind
            Case 1
                ' N is first the new table size, then at 474 it restarts at the old count as the
                ' running index; with NboundS = 5 and Nsel = 3 the tables hold 8 rows and entries
                ' 6 to 8 are new.
                N = FL3DCom.NboundS + Nsel
                ' New arrays are built and the old rows copied in, because ReDim Preserve can only
                ' resize the last dimension of a two-dimensional array.
                Dim KsurfRestb(N, 2), JfixSb(N, FL3DCom.Ndim) As Integer
                Dim VfixSb(N, FL3DCom.Ndim) As Single
                For K = 1 To FL3DCom.NboundS
                    KsurfRestb(K, 1) = FL3DCom.KsurfRest(K, 1) : KsurfRestb(K, 2) = FL3DCom.KsurfRest(K, 2)
                    For M = 1 To FL3DCom.Ndim
                        JfixSb(K, M) = FL3DCom.JfixS(K, M) : VfixSb(K, M) = FL3DCom.VfixS(K, M)
                    Next M
                Next K
                N = FL3DCom.NboundS
                For I = 1 To FL3DCom.Nelem
                    For J = 1 To 6
                        If Ksel(I, J) = 0 Then Continue For
                        N = N + 1
                        KsurfRestb(N, 1) = I : KsurfRestb(N, 2) = J
                        For M = 1 To FL3DCom.Ndim
                            '   非粘性はφ値のみ（拘束なし）
                            If FL3DCom.IncVisc = 1 Then JfixSb(N, M) = FL3DCom.BoundSVal(M, 1)
                            VfixSb(N, M) = FL3DCom.BoundSVal(M, 2)
                        Next M
                    Next J
                Next I
                ' The shared arrays are replaced by the new ones, and the count and its b twin are
                ' both set to the new total before the duplicate check runs.
                FL3DCom.KsurfRest = KsurfRestb : FL3DCom.JfixS = JfixSb : FL3DCom.VfixS = VfixSb
                FL3DCom.NboundS = N : FL3DCom.NboundSb = N
                Call BSDatDupCheck(Ndup)
            Case 2
                N = FL3DCom.NBtempS + Nsel
                Dim KsurfTrestb(N, 2) As Integer
                Dim TempFixSb(N) As Single
                For K = 1 To FL3DCom.NBtempS
                    KsurfTrestb(K, 1) = FL3DCom.KsurfTrest(K, 1) : KsurfTrestb(K, 2) = FL3DCom.KsurfTrest(K, 2)
                    TempFixSb(K) = FL3DCom.TempFixS(K)
                Next K
                N = FL3DCom.NBtempS
                For I = 1 To FL3DCom.Nelem
                    For J = 1 To 6
                        If Ksel(I, J) = 0 Then Continue For
                        N = N + 1
                        KsurfTrestb(N, 1) = I : KsurfTrestb(N, 2) = J
                        ' Every newly added face gets the same single temperature from
                        ' BoundSVal(0, 2).
                        TempFixSb(N) = FL3DCom.BoundSVal(0, 2)
                    Next J
                Next I
                FL3DCom.KsurfTrest = KsurfTrestb : FL3DCom.TempFixS = TempFixSb
                FL3DCom.NBtempS = N : FL3DCom.NBtempSb = N
                Call TSDatDupCheck(Ndup)
            Case 3
                N = FL3DCom.Nflux + Nsel
                Dim KsurfFluxb(N, 2) As Integer
                Dim Pnormb(N) As Single
                For K = 1 To FL3DCom.Nflux
                    KsurfFluxb(K, 1) = FL3DCom.KsurfFlux(K, 1) : KsurfFluxb(K, 2) = FL3DCom.KsurfFlux(K, 2)
                    Pnormb(K) = FL3DCom.Pnorm(K)
                Next K
                N = FL3DCom.Nflux
                For I = 1 To FL3DCom.Nelem
                    For J = 1 To 6
                        If Ksel(I, J) = 0 Then Continue For
                        N = N + 1
                        KsurfFluxb(N, 1) = I : KsurfFluxb(N, 2) = J
                        ' Every newly added flux face gets the same value from BoundSVal(0, 2).
                        Pnormb(N) = FL3DCom.BoundSVal(0, 2)
                    Next J
                Next I
                FL3DCom.KsurfFlux = KsurfFluxb : FL3DCom.Pnorm = Pnormb
                FL3DCom.Nflux = N : FL3DCom.Nfluxb = N
                Call FDatDupCheck(Ndup)
        End Select
        ' Marking the data as changed makes DataStoreCheck ask before unsaved data is left behind.
        FL3DCom.KdataChange = 1
        '
        '   保存
        '
        If MsgBox(LTrim(Str(Nsel)) & " 面に境界条件を設定しました。" & Cr & "新しい構造データをファイルへ出力しますか？", MsgBoxStyle.YesNo, "境界面の一括設定") = MsgBoxResult.Yes Then
            FL3DCom.InOut = 1
            Dim NewForm As New AnalDat6
            NewForm.Show()
        End If
        ' The form closes whether or not the user chose to write the file.
        Me.Close()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        Me.Close()
    End Sub
    Private Sub FL3DDat3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        Dim M As Integer
        TextF(1) = TextBox7 : TextF(2) = TextBox9 : TextF(3) = TextBox11 : TextF(4) = TextBox13
        TextV(1) = TextBox8 : TextV(2) = TextBox10 : TextV(3) = TextBox12 : TextV(4) = TextBox14
        For M = 1 To 4
            TextF(M).Text = LTrim(Str(FL3DCom.BoundSVal(M, 1)))
            TextV(M).Text = LTrim(Str(FL3DCom.BoundSVal(M, 2)))
        Next M
        TextBox15.Text = LTrim(Str(FL3DCom.BoundSVal(0, 2)))
        ' Without viscosity the temperature choice is hidden, so only kinds 1 and 3 can be
        ' selected.
        If FL3DCom.IncVisc = 0 Then
            RadioButton1.Text = "速度ポテンシャル固定の面"
            RadioButton2.Visible = False
            RadioButton3.Text = "面垂直流の面"
        End If
        Kind = 1
        ' Setting Checked raises CheckedChanged only if the button was not already checked, so
        ' DispSet is also called directly to make sure the screen matches Kind 1.
        RadioButton1.Checked = True
        Call DispSet()
    End Sub
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        '
        If RadioButton1.Checked Then Kind = 1
        If RadioButton2.Checked Then Kind = 2
        If RadioButton3.Checked Then Kind = 3
        ' CheckedChanged can fire before Load has bound TextF and TextV, and DispSet would then
        ' touch Nothing; the check skips it until the boxes are bound.
        If TextF(1) IsNot Nothing Then Call DispSet()
    End Sub
End Class
