''' <summary>
''' Deletes the elements given by number (single numbers and ranges such as "3, 5, 10-12"). Nodes
''' no remaining element uses are dropped and the rest renumbered in their old order, with their
''' coordinates and initial values. Boundary entries on dropped nodes or deleted elements are
''' removed and the others renumbered; the counts and their b baselines follow.
''' </summary>
Public Class FL3DDel1
    '
    Private Sub ElemDelete(ByVal Kdel() As Integer)
        '
        '   < 要素の削除と節点番号の詰め直し >
        '
        Dim I, J, K, M, N, Ne, Np As Integer
        ' Knew and Pnew are indexed by the old element and node numbers. A value of 0 means the
        ' item is deleted or unused. Pnew first holds a used mark of 1 and is later overwritten
        ' with the node's new number.
        Dim Knew(FL3DCom.Nelem), Pnew(FL3DCom.Npoint) As Integer
        '
        '   残す要素の新しい番号
        Ne = 0
        ' Example: with Nelem = 5 and elements 2 and 4 marked in Kdel, Knew becomes 1, 0, 2, 0, 3
        ' and Ne = 3.
        For K = 1 To FL3DCom.Nelem
            If Kdel(K) = 0 Then
                Ne = Ne + 1
                Knew(K) = Ne
            End If
        Next K
        '   残す要素が使う節点の新しい番号（元の順序のまま詰める）
        For K = 1 To FL3DCom.Nelem
            If Knew(K) > 0 Then
                ' Each element has 20 node slots. Slot values outside 1..Npoint, such as 0, mark
                ' nothing.
                For J = 1 To 20
                    N = FL3DCom.NNelem(K, J)
                    If N >= 1 And N <= FL3DCom.Npoint Then Pnew(N) = 1
                Next J
            End If
        Next K
        ' This second pass turns the marks into consecutive numbers in ascending old order. Marks
        ' on nodes 1, 3 and 4 give Pnew(1) = 1, Pnew(3) = 2 and Pnew(4) = 3, while node 2 keeps 0
        ' and is dropped.
        Np = 0
        For I = 1 To FL3DCom.Npoint
            If Pnew(I) > 0 Then
                Np = Np + 1
                Pnew(I) = Np
            End If
        Next I
        '
        '   要素データ
        Dim NNelemb(Ne, 20) As Integer
        For K = 1 To FL3DCom.Nelem
            If Knew(K) > 0 Then
                For J = 1 To 20
                    N = FL3DCom.NNelem(K, J)
                    ' A slot whose old node number is out of range stays 0 in the new table.
                    If N >= 1 And N <= FL3DCom.Npoint Then NNelemb(Knew(K), J) = Pnew(N)
                Next J
            End If
        Next K
        ' The shared arrays are replaced by new ones sized to the new counts Ne and Np, so no old
        ' rows remain beyond them.
        FL3DCom.NNelem = NNelemb
        '
        '   節点座標と初期値
        Dim Xdatab(Np), Ydatab(Np), Zdatab(Np) As Single
        ' Pnew only increases with the old number, so the kept nodes keep their relative order.
        For I = 1 To FL3DCom.Npoint
            If Pnew(I) > 0 Then
                Xdatab(Pnew(I)) = FL3DCom.Xdata(I)
                Ydatab(Pnew(I)) = FL3DCom.Ydata(I)
                Zdatab(Pnew(I)) = FL3DCom.Zdata(I)
            End If
        Next I
        FL3DCom.Xdata = Xdatab
        FL3DCom.Ydata = Ydatab
        FL3DCom.Zdata = Zdatab
        ' Vinit and TempInit are remapped only when the viscous flag and the matching initial-data
        ' flag are both set. Otherwise they are not touched here.
        If FL3DCom.IncVisc = 1 And FL3DCom.InitDataV > 0 Then
            Dim Vinitb(Np, FL3DCom.Ndim) As Single
            For I = 1 To FL3DCom.Npoint
                If Pnew(I) > 0 Then
                    For J = 1 To FL3DCom.Ndim
                        Vinitb(Pnew(I), J) = FL3DCom.Vinit(I, J)
                    Next J
                End If
            Next I
            FL3DCom.Vinit = Vinitb
        End If
        If FL3DCom.IncVisc = 1 And FL3DCom.InitDataT > 0 Then
            Dim TempInitb(Np) As Single
            For I = 1 To FL3DCom.Npoint
                If Pnew(I) > 0 Then TempInitb(Pnew(I)) = FL3DCom.TempInit(I)
            Next I
            FL3DCom.TempInit = TempInitb
        End If
        '
        '   速度・圧力固定の節点（前詰め、配列の大きさはそのまま）
        N = 0
        ' Compaction is done in place. N never passes K, so writing slot N never overwrites an
        ' entry not yet read. The arrays keep their size and only the count shrinks. Entries whose
        ' node is out of range or dropped are discarded.
        For K = 1 To FL3DCom.NboundP
            I = FL3DCom.NrestP(K)
            If I >= 1 And I <= FL3DCom.Npoint Then
                If Pnew(I) > 0 Then
                    N = N + 1
                    FL3DCom.NrestP(N) = Pnew(I)
                    For M = 1 To FL3DCom.Ndim
                        FL3DCom.JfixP(N, M) = FL3DCom.JfixP(K, M)
                        FL3DCom.VfixP(N, M) = FL3DCom.VfixP(K, M)
                    Next M
                End If
            End If
        Next K
        ' The b baseline is set equal to the new count.
        FL3DCom.NboundP = N : FL3DCom.NboundPb = N
        '   温度固定の節点
        N = 0
        For K = 1 To FL3DCom.NBtempP
            I = FL3DCom.NTrestP(K)
            If I >= 1 And I <= FL3DCom.Npoint Then
                If Pnew(I) > 0 Then
                    N = N + 1
                    FL3DCom.NTrestP(N) = Pnew(I)
                    FL3DCom.TempFixP(N) = FL3DCom.TempFixP(K)
                End If
            End If
        Next K
        FL3DCom.NBtempP = N : FL3DCom.NBtempPb = N
        '   速度・圧力固定の面
        N = 0
        ' Column 1 is the element and is renumbered through Knew. Column 2, the face number within
        ' that element, is copied unchanged.
        For K = 1 To FL3DCom.NboundS
            I = FL3DCom.KsurfRest(K, 1)
            If I >= 1 And I <= FL3DCom.Nelem Then
                If Knew(I) > 0 Then
                    N = N + 1
                    FL3DCom.KsurfRest(N, 1) = Knew(I)
                    FL3DCom.KsurfRest(N, 2) = FL3DCom.KsurfRest(K, 2)
                    For M = 1 To FL3DCom.Ndim
                        FL3DCom.JfixS(N, M) = FL3DCom.JfixS(K, M)
                        FL3DCom.VfixS(N, M) = FL3DCom.VfixS(K, M)
                    Next M
                End If
            End If
        Next K
        FL3DCom.NboundS = N : FL3DCom.NboundSb = N
        '   温度固定の面
        N = 0
        For K = 1 To FL3DCom.NBtempS
            I = FL3DCom.KsurfTrest(K, 1)
            If I >= 1 And I <= FL3DCom.Nelem Then
                If Knew(I) > 0 Then
                    N = N + 1
                    FL3DCom.KsurfTrest(N, 1) = Knew(I)
                    FL3DCom.KsurfTrest(N, 2) = FL3DCom.KsurfTrest(K, 2)
                    FL3DCom.TempFixS(N) = FL3DCom.TempFixS(K)
                End If
            End If
        Next K
        FL3DCom.NBtempS = N : FL3DCom.NBtempSb = N
        '   流入・流出境界の面
        N = 0
        For K = 1 To FL3DCom.Nflux
            I = FL3DCom.KsurfFlux(K, 1)
            If I >= 1 And I <= FL3DCom.Nelem Then
                If Knew(I) > 0 Then
                    N = N + 1
                    FL3DCom.KsurfFlux(N, 1) = Knew(I)
                    FL3DCom.KsurfFlux(N, 2) = FL3DCom.KsurfFlux(K, 2)
                    FL3DCom.Pnorm(N) = FL3DCom.Pnorm(K)
                End If
            End If
        Next K
        FL3DCom.Nflux = N : FL3DCom.Nfluxb = N
        '   基準圧力の節点（削除された場合は 0）
        If FL3DCom.KpressP >= 1 And FL3DCom.KpressP <= FL3DCom.Npoint Then
            ' A dropped reference node becomes 0, because Pnew holds 0 for it. Values outside
            ' 1..Npoint are left as they are.
            FL3DCom.KpressP = Pnew(FL3DCom.KpressP)
        End If
        '
        FL3DCom.Nelem = Ne
        ' The counts are changed only here, because every loop above runs over the old Nelem and
        ' Npoint.
        FL3DCom.Npoint = Np
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        '   削除の実行
        '
        Dim I, K1, K2, Ndel As Integer
        Dim Kdel(FL3DCom.Nelem) As Integer
        Dim CC(), DD() As String
        '
        '   要素番号の読み取り（カンマ区切り、範囲は「-」）
        CC = TextBox1.Text.Replace("、", ",").Split(","c)
        For Each aa As String In CC
            If aa.Trim = "" Then Continue For
            DD = aa.Split("-"c)
            ' "7" gives one part, so K1 = K2 = 7, and "10-12" gives K1 = 10 and K2 = 12. Val
            ' returns 0 for non-numeric text. As a result, "-5" (K1 = 0), "3-4-5" (three parts)
            ' and "12-10" (K2 < K1) are all rejected by the next test.
            K1 = Val(DD(0))
            K2 = Val(DD(DD.Length - 1))
            If DD.Length > 2 Or K1 < 1 Or K2 > FL3DCom.Nelem Or K2 < K1 Then
                MsgBox("要素番号の入力が間違っています！" & Cr & aa.Trim, MsgBoxStyle.OkOnly, "データエラー")
                Exit Sub
            End If
            For I = K1 To K2
                Kdel(I) = 1
            Next I
        Next
        ' Ndel is the number of distinct elements marked.
        Ndel = 0
        For I = 1 To FL3DCom.Nelem
            Ndel = Ndel + Kdel(I)
        Next I
        If Ndel = 0 Then
            MsgBox("削除する要素番号が入力されていません！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        ' Deleting every element is refused, since no mesh would remain.
        If Ndel = FL3DCom.Nelem Then
            MsgBox("すべての要素は削除できません！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        '
        Call ElemDelete(Kdel)
        FL3DCom.KdataChange = 1
        '
        '   保存
        '
        If MsgBox(LTrim(Str(Ndel)) & " 個の要素を削除しました。" & Cr & "新しい構造データをファイルへ出力しますか？", MsgBoxStyle.YesNo, "要素の削除") = MsgBoxResult.Yes Then
            FL3DCom.InOut = 1
            Dim NewForm As New AnalDat6
            NewForm.Show()
        End If
        ' The form closes whether or not the user chooses to write the data out.
        Me.Close()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        Me.Close()
    End Sub
    Private Sub FL3DDel1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        Label3.Text = "（例：3, 5, 10-12）　　現在の要素数：" & LTrim(Str(FL3DCom.Nelem))
        TextBox1.Text = ""
    End Sub
End Class
