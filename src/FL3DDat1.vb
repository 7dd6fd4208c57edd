''' <summary>
''' Lets the user edit the top-level specification of a 3D flow analysis (title, node and element
''' counts, boundary-condition counts, viscosity mode and initial-data flags), which lives in the
''' shared FL3DCom module. On load the form shows those values and records the current counts as
''' baselines. SpecSet then reads the text boxes back, sets KdataChange to 1 when anything differs,
''' and enlarges the shared arrays through the DatSet helpers so rows already entered survive. The
''' viscous/inviscid mode decides which quantity TextBox6, TextBox7 and TextBox12 hold, so DispSet
''' and SpecSet must agree on that mapping. After SpecSet the baselines are updated, and the buttons
''' move on to FL3DDat1a or AnalDat6.
''' </summary>
Public Class FL3DDat1
    '
    Dim Npointb As Integer
    Dim Nelemb As Integer
    ''' <summary>
    ''' Initial velocity and temperature data flags as of the load or last SpecSet; SpecSet treats a
    ''' zero here as nothing to preserve and allocates fresh arrays instead of growing them.
    ''' </summary>
    Dim InitVb, InitTb As Integer
    '
    Private Sub BDatSet()
        '
        '   < 速度・圧力固定の節点データをセット >
        '
        Dim I, J As Integer
        ' ReDim without Preserve discards contents, so the old NboundPb rows are copied to local
        ' arrays sized by the old count, the shared arrays are reallocated to NboundP, and the
        ' rows are copied back. SpecSet calls this only when the count grows, so every old index
        ' fits; e.g. 5 fixed nodes growing to 8 keeps rows 1 to 5 and leaves rows 6 to 8 at zero.
        ' The loops start at 1, leaving index 0 untouched here.
        Dim NrestPb(FL3DCom.NboundPb) As Integer
        Dim JfixPb(FL3DCom.NboundPb, FL3DCom.Ndim) As Integer
        Dim VfixPb(FL3DCom.NboundPb, FL3DCom.Ndim) As Single
        '
        'データのコピー
        For I = 1 To FL3DCom.NboundPb
            NrestPb(I) = FL3DCom.NrestP(I)
            For J = 1 To FL3DCom.Ndim
                JfixPb(I, J) = FL3DCom.JfixP(I, J)
                VfixPb(I, J) = FL3DCom.VfixP(I, J)
            Next J
        Next I
        '節点データの領域再セット
        ReDim FL3DCom.NrestP(FL3DCom.NboundP)
        ReDim FL3DCom.JfixP(FL3DCom.NboundP, FL3DCom.Ndim)
        ReDim FL3DCom.VfixP(FL3DCom.NboundP, FL3DCom.Ndim)
        'データの再セット
        For I = 1 To FL3DCom.NboundPb
            ' Restore only up to the old count; the new rows keep the zeros that ReDim gave them.
            FL3DCom.NrestP(I) = NrestPb(I)
            For J = 1 To FL3DCom.Ndim
                FL3DCom.JfixP(I, J) = JfixPb(I, J)
                FL3DCom.VfixP(I, J) = VfixPb(I, J)
            Next J
        Next I
        '
    End Sub
    ''' <summary>
    ''' Same copy, reallocate, restore pattern as BDatSet, for the fixed-surface arrays; KsurfRest
    ''' keeps two integers per surface, while JfixS and VfixS hold one entry per dimension.
    ''' </summary>
    Private Sub BSDatSet()
        '
        '   < 速度・圧力固定の面データをセット >
        '
        Dim I, J As Integer
        Dim KsurfRestSb(FL3DCom.NboundSb, 2) As Integer
        Dim JfixSb(FL3DCom.NboundSb, FL3DCom.Ndim) As Integer
        Dim VfixSb(FL3DCom.NboundSb, FL3DCom.Ndim) As Single
        '   データのコピー
        For I = 1 To FL3DCom.NboundSb
            For J = 1 To 2
                KsurfRestSb(I, J) = FL3DCom.KsurfRest(I, J)
            Next J
            For J = 1 To FL3DCom.Ndim
                JfixSb(I, J) = FL3DCom.JfixS(I, J)
                VfixSb(I, J) = FL3DCom.VfixS(I, J)
            Next J
        Next I
        '   面データをリサイズする
        ReDim FL3DCom.KsurfRest(FL3DCom.NboundS, 2)
        ReDim FL3DCom.JfixS(FL3DCom.NboundS, FL3DCom.Ndim)
        ReDim FL3DCom.VfixS(FL3DCom.NboundS, FL3DCom.Ndim)
        '   データの再セット
        For I = 1 To FL3DCom.NboundSb
            For J = 1 To 2
                FL3DCom.KsurfRest(I, J) = KsurfRestSb(I, J)
            Next J
            For J = 1 To FL3DCom.Ndim
                FL3DCom.JfixS(I, J) = JfixSb(I, J)
                FL3DCom.VfixS(I, J) = VfixSb(I, J)
            Next J
        Next I
        '
    End Sub
    ''' <summary>
    ''' Sets the labels and text boxes for the current IncVisc mode. TextBox6, TextBox7 and
    ''' TextBox12 are shared: inviscid shows Nflux, KpressP and PressStd, while viscous shows
    ''' NBtempP, NBtempS and Nflux. SpecSet reads them back under the same mapping, so both must
    ''' change together.
    ''' </summary>
    Private Sub DispSet()
        '
        '   < 画面をセット >
        '
        Dim Str1, Str2 As String
        If FL3DCom.IncVisc = 0 Then
            '   非粘性の場合
            RadioButton1.Checked = True
            Label6.Text = "速度ポテンシャル固定の節点数"
            Label3.Text = "速度ポテンシャル固定の面の数"
            Str1 = "流入・流出口は、速度ポテンシャルか"
            Str2 = "面垂直流のいずれかを設定してください。"
            Label10.Text = Str1 & ControlChars.NewLine & Str2
            Label7.Text = "面垂直流の面の数"
            Label21.Text = "基準圧力の節点番号"
            Label20.Text = "基準圧力の値"
            Label8.Visible = False
            Label9.Visible = False
            Label11.Visible = False
            Label12.Visible = False
            Label13.Visible = False
            Label15.Visible = False
            Label16.Visible = False
            Label17.Visible = False
            Label19.Visible = False
            Label14.Visible = False
            Label18.Visible = False
            ' The viscosity-formula and initial-data boxes apply only to viscous runs, so they are
            ' hidden and disabled here; SpecSet likewise skips them when IncVisc is 0.
            TextBox8.Visible = False
            TextBox8.Enabled = False
            TextBox10.Visible = False
            TextBox10.Enabled = False
            TextBox11.Visible = False
            TextBox11.Enabled = False
            TextBox6.Text = LTrim(Str(FL3DCom.Nflux))
            TextBox7.Text = LTrim(Str(FL3DCom.KpressP))
            TextBox12.Text = LTrim(Str(FL3DCom.PressStd))

        Else
            '   粘性の場合
            RadioButton2.Checked = True
            Label6.Text = "速度・圧力固定の節点数"
            Label3.Text = "速度・圧力固定の面の数"
            Str1 = "非定常解析の流出入口は、速度でなく圧力固定にしてください。"
            Str2 = "壁面は速度・圧力を固定しなくても、計算時に自動設定できます。"
            Label10.Text = Str1 & ControlChars.NewLine & Str2
            Str1 = "温度固定の節点数"
            Str2 = "(非等温の場合)"
            Label7.Text = Str1 & ControlChars.NewLine & Str2
            Str1 = "温度固定の面の数"
            Str2 = "(非等温の場合)"
            Label21.Text = Str1 & ControlChars.NewLine & Str2
            Str1 = "熱流束境界の面の数"
            Str2 = "（非等温の場合）"
            Label20.Text = Str1 & ControlChars.NewLine & Str2
            Label8.Text = "粘度式の種類番号"
            Label8.Visible = True
            Label9.Visible = True
            Label11.Visible = True
            Label12.Visible = True
            Label13.Visible = True
            Label15.Visible = True
            Label16.Visible = True
            Label17.Visible = True
            Label19.Visible = True
            Label14.Visible = True
            Label18.Visible = True
            TextBox8.Visible = True
            TextBox8.Enabled = True
            TextBox10.Visible = True
            TextBox10.Enabled = True
            TextBox11.Visible = True
            TextBox11.Enabled = True
            TextBox6.Text = LTrim(Str(FL3DCom.NBtempP))
            TextBox7.Text = LTrim(Str(FL3DCom.NBtempS))
            TextBox8.Text = LTrim(Str(FL3DCom.Kvisc))
            TextBox10.Text = LTrim(Str(FL3DCom.InitDataV))
            TextBox11.Text = LTrim(Str(FL3DCom.InitDataT))
            TextBox12.Text = LTrim(Str(FL3DCom.Nflux))
        End If
        '
        TextBox4.Text = LTrim(Str(FL3DCom.NboundP))
        TextBox5.Text = LTrim(Str(FL3DCom.NboundS))
        TextBox9.Text = LTrim(Str(FL3DCom.KBodyForce))
    End Sub
    ''' <summary>
    ''' Grows the element connectivity array NNelem with the same copy, reallocate, restore pattern,
    ''' keeping the first Nelemb elements; with KindElem 0 each row holds 20 node numbers.
    ''' </summary>
    Private Sub EDatSet()
        '
        '   < 要素のデータをセット >
        '
        Dim I, J, NNtemp As Integer
        If FL3DCom.KindElem = 0 Then NNtemp = 20
        '   データのコピー
        Dim NNeleb(Nelemb, NNtemp) As Integer
        For I = 1 To Nelemb
            For J = 1 To NNtemp
                NNeleb(I, J) = FL3DCom.NNelem(I, J)
            Next J
        Next I
        '   要素データの領域再セット
        ReDim FL3DCom.NNelem(FL3DCom.Nelem, NNtemp)
        '   データの再セット
        For I = 1 To Nelemb
            For J = 1 To NNtemp
                FL3DCom.NNelem(I, J) = NNeleb(I, J)
            Next J
        Next I
    End Sub
    ''' <summary>
    ''' Grows KsurfFlux (two integers per surface) and Pnorm to Nflux entries, keeping the first
    ''' Nfluxb rows; SpecSet calls it only when Nflux has increased.
    ''' </summary>
    Private Sub FluxDatSet()
        '
        '   < 流入・流出境界のデータをセット >
        '
        Dim I, J As Integer
        Dim KsurfFluxb(FL3DCom.Nfluxb, 2) As Integer
        Dim Pnormb(FL3DCom.Nfluxb) As Single
        'データのコピー
        For I = 1 To FL3DCom.Nfluxb
            For J = 1 To 2
                KsurfFluxb(I, J) = FL3DCom.KsurfFlux(I, J)
            Next J
            Pnormb(I) = FL3DCom.Pnorm(I)
        Next I
        'データ領域のリセット
        ReDim FL3DCom.KsurfFlux(FL3DCom.Nflux, 2)
        ReDim FL3DCom.Pnorm(FL3DCom.Nflux)
        'データの再セット
        For I = 1 To FL3DCom.Nfluxb
            For J = 1 To 2
                FL3DCom.KsurfFlux(I, J) = KsurfFluxb(I, J)
            Next J
            FL3DCom.Pnorm(I) = Pnormb(I)
        Next I
        '
    End Sub
    ''' <summary>
    ''' Grows TempInit to Npoint entries while keeping the first Npointb values; SpecSet calls it
    ''' only when temperature initial data was already flagged at the baseline and the node count
    ''' rose.
    ''' </summary>
    Private Sub IDatTSet()
        '
        '   < 温度の初期値のデータをセット >
        '
        Dim I As Integer
        Dim TempInitb(Npointb) As Single
        'データのコピー
        For I = 1 To Npointb
            TempInitb(I) = FL3DCom.TempInit(I)
        Next I
        'データ領域のリセット
        ReDim FL3DCom.TempInit(FL3DCom.Npoint)
        'データの再セット
        For I = 1 To Npointb
            FL3DCom.TempInit(I) = TempInitb(I)
        Next I
        '
    End Sub
    ''' <summary>
    ''' Grows Vinit to Npoint rows of Ndim components, keeping the first Npointb rows; called under
    ''' the same conditions as IDatTSet, but for the velocity flag.
    ''' </summary>
    Private Sub IDatVSet()
        '
        '   < 速度・圧力の初期値のデータをセット >
        '
        Dim I, J As Integer
        Dim Vinitb(Npointb, FL3DCom.Ndim) As Single
        'データのコピー
        For I = 1 To Npointb
            For J = 1 To FL3DCom.Ndim
                Vinitb(I, J) = FL3DCom.Vinit(I, J)
            Next J
        Next I
        'データ領域のリセット
        ReDim FL3DCom.Vinit(FL3DCom.Npoint, FL3DCom.Ndim)
        'データの再セット
        For I = 1 To Npointb
            For J = 1 To FL3DCom.Ndim
                FL3DCom.Vinit(I, J) = Vinitb(I, J)
            Next J
        Next I
        '
    End Sub
    ''' <summary>
    ''' Grows Xdata, Ydata and Zdata to Npoint entries, keeping the first Npointb nodes; raising 100
    ''' nodes to 150 leaves nodes 1 to 100 as entered and 101 to 150 at zero.
    ''' </summary>
    Private Sub PDatSet()
        '
        '   < 節点データをセット >
        '
        Dim I As Integer
        Dim Xdatab(Npointb), Ydatab(Npointb), Zdatab(Npointb) As Single
        'データのコピー
        For I = 1 To Npointb
            Xdatab(I) = FL3DCom.Xdata(I)
            Ydatab(I) = FL3DCom.Ydata(I)
            Zdatab(I) = FL3DCom.Zdata(I)
        Next I
        'データ領域のリセット
        ReDim FL3DCom.Xdata(FL3DCom.Npoint)
        ReDim FL3DCom.Ydata(FL3DCom.Npoint)
        ReDim FL3DCom.Zdata(FL3DCom.Npoint)
        'データの再セット
        For I = 1 To Npointb
            FL3DCom.Xdata(I) = Xdatab(I)
            FL3DCom.Ydata(I) = Ydatab(I)
            FL3DCom.Zdata(I) = Zdatab(I)
        Next I
        '
    End Sub
    ''' <summary>
    ''' Reads the form back into FL3DCom. Each count is parsed with Val, which yields 0 for text
    ''' that doesn't start with a number. KdataChange is flagged when the value differs from the
    ''' baseline, and the matching grow helper runs only when the count increased; a smaller count
    ''' leaves the larger arrays and their extra rows in place. The helpers read the old baselines,
    ''' so the baselines are overwritten only at the very end.
    ''' </summary>
    Private Sub SpecSet()
        '
        '   < 仕様データをセット >
        '
        Dim Tempf As Single
        Dim TempI As Integer
        Dim TempS As String
        '   Tittle
        TempS = FL3DCom.Title
        FL3DCom.Title = TextBox1.Text
        ' This form only ever sets KdataChange to 1; it never clears it.
        If TempS <> FL3DCom.Title Then FL3DCom.KdataChange = 1
        '   節点数
        FL3DCom.Npoint = Val(TextBox2.Text)
        ' The node count is floored at 20, so 0 or a blank box becomes 20; the element count below
        ' is floored at 1.
        If FL3DCom.Npoint < 20 Then FL3DCom.Npoint = 20
        If Npointb <> FL3DCom.Npoint Then FL3DCom.KdataChange = 1
        ' The comparison uses the baseline before it is replaced, so PDatSet still knows how many
        ' old rows to keep.
        If FL3DCom.Npoint > Npointb Then Call PDatSet()
        '
        '   要素数
        FL3DCom.Nelem = Val(TextBox3.Text)
        If FL3DCom.Nelem < 1 Then FL3DCom.Nelem = 1
        If Nelemb <> FL3DCom.Nelem Then FL3DCom.KdataChange = 1
        If FL3DCom.Nelem > Nelemb Then Call EDatSet()
        '
        '   速度・圧力固定の節点数
        FL3DCom.NboundP = Val(TextBox4.Text)
        ' The boundary-count baselines are kept in FL3DCom rather than in form fields, and no
        ' lower limit is applied to these counts.
        If FL3DCom.NboundPb <> FL3DCom.NboundP Then FL3DCom.KdataChange = 1
        If FL3DCom.NboundP > FL3DCom.NboundPb Then Call BDatSet()
        '   速度・圧力固定の面の数
        FL3DCom.NboundS = Val(TextBox5.Text)
        If FL3DCom.NboundSb <> FL3DCom.NboundS Then FL3DCom.KdataChange = 1
        If FL3DCom.NboundS > FL3DCom.NboundSb Then Call BSDatSet()
        '   残りのデータ（ 粘性・流入流出口の有無による）
        If FL3DCom.IncVisc = 0 Then
            ' Inviscid mode: TextBox7 and TextBox12 carry the reference-pressure node and value,
            ' and a change in either sets KdataChange. TextBox6 carries Nflux, which is checked by
            ' the common code below.
            TempI = FL3DCom.KpressP
            FL3DCom.KpressP = Val(TextBox7.Text)
            Tempf = FL3DCom.PressStd
            FL3DCom.PressStd = Val(TextBox12.Text)
            If TempI <> FL3DCom.KpressP Or Tempf <> FL3DCom.PressStd Then FL3DCom.KdataChange = 1
            FL3DCom.Nflux = Val(TextBox6.Text)
        Else
            '   温度固定の節点の数
            FL3DCom.NBtempP = Val(TextBox6.Text)
            If FL3DCom.NBtempPb <> FL3DCom.NBtempP Then FL3DCom.KdataChange = 1
            ' Viscous mode: TextBox6 and TextBox7 are the fixed-temperature node and surface
            ' counts, grown with TDatSet and TSDatSet when they increase, and TextBox12 is Nflux.
            If FL3DCom.NBtempP > FL3DCom.NBtempPb Then Call TDatSet()
            '   温度固定の面の数
            FL3DCom.NBtempS = Val(TextBox7.Text)
            If FL3DCom.NBtempSb <> FL3DCom.NBtempS Then FL3DCom.KdataChange = 1
            If FL3DCom.NBtempS > FL3DCom.NBtempSb Then Call TSDatSet()
            '   熱流束境界面の数
            FL3DCom.Nflux = Val(TextBox12.Text)
            '   粘度式の種類番号
            TempI = FL3DCom.Kvisc
            FL3DCom.Kvisc = Val(TextBox8.Text)
            If TempI <> FL3DCom.Kvisc Then FL3DCom.KdataChange = 1
        End If
        '
        '   流入・流出境界面の数
        If FL3DCom.Nfluxb <> FL3DCom.Nflux Then FL3DCom.KdataChange = 1
        ' Nflux was read in both branches above, so this check covers both modes.
        If FL3DCom.Nflux > FL3DCom.Nfluxb Then Call FluxDatSet()
        '   物体力の有無
        TempI = FL3DCom.KBodyForce
        FL3DCom.KBodyForce = Val(TextBox9.Text)
        If TempI <> FL3DCom.KBodyForce Then FL3DCom.KdataChange = 1
        '   速度・圧力・温度の初期値データの有無
        If FL3DCom.IncVisc = 1 Then
            ' Initial-data flags exist only in viscous mode. When a flag is positive and was zero
            ' at the baseline, the array is freshly allocated at the current Npoint. When it was
            ' already set, the array is grown only if Npoint rose, so existing values stay. A flag
            ' dropping to zero leaves the arrays alone.
            FL3DCom.InitDataV = Val(TextBox10.Text)
            FL3DCom.InitDataT = Val(TextBox11.Text)
            If InitVb <> FL3DCom.InitDataV Or InitTb <> FL3DCom.InitDataT Then FL3DCom.KdataChange = 1
            If FL3DCom.InitDataV > 0 Then
                If InitVb = 0 Then
                    '   データ領域のリセット
                    ReDim FL3DCom.Vinit(FL3DCom.Npoint, FL3DCom.Ndim)
                ElseIf FL3DCom.Npoint > Npointb Then
                    Call IDatVSet()
                End If
            End If
            If FL3DCom.InitDataT > 0 Then
                If InitTb = 0 Then
                    '   データ領域のリセット
                    ReDim FL3DCom.TempInit(FL3DCom.Npoint)
                ElseIf FL3DCom.Npoint > Npointb Then
                    Call IDatTSet()
                End If
            End If
        End If
        '
        Npointb = FL3DCom.Npoint
        ' The new baselines are recorded last, so the next SpecSet call compares against, and
        ' preserves, the values just applied.
        Nelemb = FL3DCom.Nelem
        FL3DCom.NboundPb = FL3DCom.NboundP
        FL3DCom.NboundSb = FL3DCom.NboundS
        FL3DCom.NBtempPb = FL3DCom.NBtempP
        FL3DCom.NBtempSb = FL3DCom.NBtempS
        InitVb = FL3DCom.InitDataV
        InitTb = FL3DCom.InitDataT
        FL3DCom.Nfluxb = FL3DCom.Nflux
    End Sub
    ''' <summary>
    ''' Grows NTrestP and TempFixP, one entry per fixed-temperature node, to NBtempP, keeping the
    ''' first NBtempPb entries.
    ''' </summary>
    Private Sub TDatSet()
        '
        '   < 温度固定の節点データをセット >
        '
        Dim I As Integer
        Dim NTrestPb(FL3DCom.NBtempPb) As Integer
        Dim TempFixPb(FL3DCom.NBtempPb) As Single
        '   データのコピー
        For I = 1 To FL3DCom.NBtempPb
            NTrestPb(I) = FL3DCom.NTrestP(I)
            TempFixPb(I) = FL3DCom.TempFixP(I)
        Next I
        '   節点データをリサイズする
        ReDim FL3DCom.NTrestP(FL3DCom.NBtempP)
        ReDim FL3DCom.TempFixP(FL3DCom.NBtempP)
        '   データの再セット
        For I = 1 To FL3DCom.NBtempPb
            FL3DCom.NTrestP(I) = NTrestPb(I)
            FL3DCom.TempFixP(I) = TempFixPb(I)
        Next I
        '
    End Sub
    ''' <summary>
    ''' Grows KsurfTrest (two integers per surface) and TempFixS to NBtempS, keeping the first
    ''' NBtempSb surfaces.
    ''' </summary>
    Private Sub TSDatSet()
        '
        '   < 温度固定の面データをセット >
        '
        Dim I, J As Integer
        Dim KsurfTrestSb(FL3DCom.NBtempSb, 2) As Integer
        Dim TempFixSb(FL3DCom.NBtempSb) As Single
        '   データのコピー
        For I = 1 To FL3DCom.NBtempSb
            For J = 1 To 2
                KsurfTrestSb(I, J) = FL3DCom.KsurfTrest(I, J)
            Next J
            TempFixSb(I) = FL3DCom.TempFixS(I)
        Next I
        '   面データをリサイズする
        ReDim FL3DCom.KsurfTrest(FL3DCom.NBtempS, 2)
        ReDim FL3DCom.TempFixS(FL3DCom.NBtempS)
        '   データの再セット
        For I = 1 To FL3DCom.NBtempSb
            For J = 1 To 2
                FL3DCom.KsurfTrest(I, J) = KsurfTrestSb(I, J)
            Next J
            FL3DCom.TempFixS(I) = TempFixSb(I)
        Next I
        '
    End Sub
    ''' <summary>
    ''' Applies the form's values first, so FL3DDat1a sees the updated counts and enlarged arrays,
    ''' then opens it and closes this form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        Call SpecSet()
        Dim NewForm As New FL3DDat1a
        NewForm.Show()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes without calling SpecSet, so edits in the boxes are dropped; a confirmed mode switch
    ''' has still already changed IncVisc, the counts and KdataChange.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        Me.Close()
    End Sub
    ''' <summary>
    ''' Applies the values, then asks whether to save. Only on Yes does it set InOut to 1, open
    ''' AnalDat6 and close this form. On No the form stays open with the values already applied.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '
        Call SpecSet()
        Dim Yesno As MsgBoxResult
        Yesno = MsgBox("ファイルへ保存しますか？", MsgBoxStyle.YesNo, "ファイル保存")
        If Yesno = MsgBoxResult.Yes Then
            FL3DCom.InOut = 1
            Dim NewForm As New AnalDat6
            NewForm.Show()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Fills the boxes from FL3DCom and lets DispSet choose the layout, then takes the baselines
    ''' that SpecSet and the grow helpers compare against; these must match the arrays' current
    ''' sizes for the helpers' copies to stay in range.
    ''' </summary>
    Private Sub FL3DDat1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        TextBox1.Text = FL3DCom.Title
        TextBox2.Text = LTrim(Str(FL3DCom.Npoint))
        TextBox3.Text = LTrim(Str(FL3DCom.Nelem))
        Call DispSet()
        Npointb = FL3DCom.Npoint
        Nelemb = FL3DCom.Nelem
        FL3DCom.NboundPb = FL3DCom.NboundP
        FL3DCom.NboundSb = FL3DCom.NboundS
        FL3DCom.NBtempPb = FL3DCom.NBtempP
        FL3DCom.NBtempSb = FL3DCom.NBtempS
        InitVb = FL3DCom.InitDataV
        InitTb = FL3DCom.InitDataT
        FL3DCom.Nfluxb = FL3DCom.Nflux
    End Sub
    ''' <summary>
    ''' Acts only while the stored mode is viscous, i.e. when the user is switching modes. On
    ''' confirmation it sets IncVisc to 0, zeroes NboundP, NboundS and Nflux because the boundary
    ''' data differ between modes, then redraws. On refusal it re-checks RadioButton2.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        '
        If FL3DCom.IncVisc = 1 Then
            Dim Yesno As MsgBoxResult
            Yesno = MsgBox("粘性の有無を変更すると境界条件データも" & ControlChars.NewLine & "変更になりますが、よいですか。", MsgBoxStyle.YesNo, "データ変更の警告")
            If Yesno = MsgBoxResult.Yes Then
                FL3DCom.KdataChange = 1
                FL3DCom.IncVisc = 0
                ' The baselines still hold the old counts, so a later SpecSet sees the difference;
                ' the arrays themselves are not reallocated here.
                FL3DCom.NboundP = 0
                FL3DCom.NboundS = 0
                FL3DCom.Nflux = 0
                Call DispSet()
            Else
                RadioButton2.Checked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors RadioButton1's handler for the switch from inviscid to viscous, re-checking
    ''' RadioButton1 on refusal.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        '
        If FL3DCom.IncVisc = 0 Then
            Dim Yesno As MsgBoxResult
            Yesno = MsgBox("粘性の有無を変更すると境界条件データも" & ControlChars.NewLine & "変更になりますが、よいですか。", MsgBoxStyle.YesNo, "データ変更の警告")
            If Yesno = MsgBoxResult.Yes Then
                FL3DCom.KdataChange = 1
                FL3DCom.IncVisc = 1
                FL3DCom.NboundP = 0
                FL3DCom.NboundS = 0
                FL3DCom.Nflux = 0
                Call DispSet()
            Else
                RadioButton1.Checked = True
            End If
        End If
    End Sub
End Class
