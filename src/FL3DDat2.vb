' Lets the user edit a 3D flow model's input data in a grid, one kind of data at a time: elements,
' node coordinates, fixed nodes and faces for potential or velocity/pressure, fixed-temperature
' nodes and faces, flux faces, body acceleration, and initial velocity/pressure or temperature.
' KStage picks the kind. For each kind, a Disp routine builds a DataTable of strings from the
' program-wide arrays and binds it to DataGrid1 through Dtx, and a Store routine parses Dtx back
' into those arrays with Val, dropping rows whose key column is negative. Button1 stores the
' current kind if the grid was touched, then moves KStage forward past kinds that have no data; at
' stage 10 it hands control back to FL3DDat1. Paste, undo of the last paste, bulk copy or scaling,
' and loading initial values from a result file all follow the same store, change arrays,
' redisplay cycle. Inum and Jnum carry the grid position across each rebuild.
Option Strict Off
Option Explicit On
Imports System.IO


''' <summary>
''' KStage values used here: 0 elements, 1 node coordinates, 2 fixed nodes, 3 fixed faces, 4
''' fixed-temperature nodes, 5 fixed-temperature faces, 6 flux faces, 7 body acceleration, 8 initial
''' velocity and pressure, 9 initial temperature. Stage 10 means input is finished.
''' </summary>
Public Class FL3DDat2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snapshot of grid cell text taken by PasteTreat just before it pastes, indexed (column, row)
    ''' with columns from 1 and rows from 0. CancelTreat writes it back into the arrays to undo that
    ''' paste.
    ''' </summary>
    Dim DataBuf(,) As String
    ''' <summary>
    ''' Inum and Jnum are the row and column the grid scrolls to and returns the current cell to
    ''' after a rebuild. Kchange is set to 1 by any key, click, bulk edit or file load, and tells
    ''' Button1 to store the grid before moving on. KStageP records KStage + 1 at the last paste.
    ''' </summary>
    Dim Inum, Jnum, Kchange, KStageP As Integer

    ''' <summary>
    ''' Table currently bound to DataGrid1. Every Store routine reads it by row i - 1, because table
    ''' rows start at 0 while the arrays start at 1.
    ''' </summary>
    Dim Dtx As New DataTable()
#Region " 物体力加速度成分の入力"

    '***********************************************************
    '*   物体力加速度成分の入力
    '***********************************************************
    Private Sub ADatDisp()

        '-->2002.05.21
        Dim i As Integer

        ' Builds a single-row table: a label cell and the three Accel components. Str writes
        ' non-negative numbers with a leading space. ButtonDisp(0) hides every tool button, so
        ' this stage has no paste, copy or bulk actions.
        Dim DtA As New DataTable()

        '-->2003.06.13
        Label1.Text = "物体力の加速度の入力"
        Label2.Text = ""                                '2003,06,13
        Label3.Text = ""

        '-->2003.04.11
        ButtonDisp(0)


        '-->2002.05.21
        DtA.MinimumCapacity = 1

        ' Every column is typed String, so the user can type any text; Store routines turn it back
        ' into numbers with Val.
        DtA.Columns.Add(New DataColumn("項目", GetType(System.String)))     '9)加速度種類
        DtA.Columns.Add(New DataColumn("Ｘ方向", GetType(System.String)))     '9)加速度種類
        DtA.Columns.Add(New DataColumn("Ｙ方向", GetType(System.String)))     '9)加速度種類
        DtA.Columns.Add(New DataColumn("Ｚ方向", GetType(System.String)))     '9)加速度種類

        Dim drw As DataRow = DtA.NewRow()
        drw(0) = "加速度"
        For i = 1 To 3
            drw(i) = Str(Accel(i))
        Next
        DtA.Rows.Add(drw)

        ' The previously bound table loses its columns before Dtx is switched to the new table and
        ' the grid is rebound to it.
        Dtx.Columns.Clear()
        Dtx = DtA
        DataGrid1.DataSource = Dtx

        ' Restores the scroll position. Button1 resets Inum and Jnum to 0 before changing stage;
        ' PasteTreat and Button3 set them to the edited area.
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads row 0, columns 1 to 3, back into Accel. Val takes the leading numeric part of the
    ''' text, so "9.8x" gives 9.8 and text with no number gives 0.
    ''' </summary>
    Private Sub ADatStore()
        Dim i As Integer

        '-->2002.05.24
        For i = 1 To 3
            Accel(i) = Val(Dtx.Rows(0)(i))
        Next
    End Sub
#End Region
#Region " 速度ポテンシャル固定・速度・圧力固定節点データの入力用"
    '***********************************************************
    '*   速度ポテンシャル固定・速度・圧力固定節点データの入力用
    '***********************************************************
    Private Sub BDatDisp()
        Dim str1, str2 As String
        Dim i, j, k As Integer

        Dim DtB As New DataTable()

        str1 = ""
        str2 = ""

        'constant reset
        If IncVisc = 0 Then
            ' IncVisc 0 selects the potential layout, with one φ column per row. Any other value
            ' selects a flag and value column pair per component.
            Label1.Text = "速度ポテンシャル固定の節点の入力"
            Label2.Text = "速度ポテンシャルのφ値が小さい方から大きい方へ流れます。"
        Else
            Label1.Text = "速度・圧力固定の節点の入力"
            Label2.Text = "［拘束値］0：固定しない、 1：固定する"
        End If
        ' The -1 deletion this label announces is carried out by BDatStore, not by this routine.
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"

        Button3.Text = "一括コピー"                        '2004,06,13
        ButtonDisp(2)                                       '2003,04,11

        '-->2002.05.21
        DtB.MinimumCapacity = NboundP

        ' Column 0 only shows the row's position 1..NboundP; no Store routine reads it back.
        DtB.Columns.Add(New DataColumn("固定番号", GetType(System.String)))     '1)節点拘束番号
        DtB.Columns.Add(New DataColumn("節点番号", GetType(System.String)))   '2)節点拘束点番号
        If IncVisc = 0 Then
            DtB.Columns.Add(New DataColumn("φ値", GetType(System.String)))
        Else
            ' Component j occupies columns 2j (flag) and 2j + 1 (value), so with Ndim 4 the layout
            ' is U 2/3, V 4/5, W 6/7, P 8/9. The label names cover at most four components.
            For j = 1 To Ndim
                Select Case j
                    Case 1
                        str1 = "U拘束"
                        str2 = "U値"
                    Case 2
                        str1 = "V拘束"
                        str2 = "V値"
                    Case 3
                        str1 = "W拘束"
                        str2 = "W値"
                    Case 4
                        str1 = "P拘束"
                        str2 = "P値"
                End Select
                DtB.Columns.Add(New DataColumn(str1, GetType(System.String)))     '成分jの拘束
                DtB.Columns.Add(New DataColumn(str2, GetType(System.String)))     '成分jの値
            Next
        End If

        '-->2002.05.21
        For i = 1 To NboundP
            Dim drw As DataRow = DtB.NewRow()
            drw(0) = Str(i)
            drw(1) = Str(NrestP(i))
            If IncVisc = 0 Then
                drw(2) = Str(VfixP(i, 1))
            Else

                '-->2002.05.21
                For j = 1 To Ndim
                    ' For j = 3, k is 6, so JfixP(i, 3) goes to column 6 and VfixP(i, 3) to column
                    ' 7, matching the headers added above.
                    k = 2 * j
                    drw(k) = Str(JfixP(i, j))
                    drw(k + 1) = Str(VfixP(i, j))

                Next
            End If

            '-->2002.05.21
            DtB.Rows.Add(drw)
        Next

        Dtx.Columns.Clear()
        Dtx = DtB
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' First pass: copies every grid row into the arrays and counts rows with a non-negative node
    ''' number. Second pass, only when some row is negative: compacts the arrays so those rows
    ''' disappear and later rows move up.
    ''' </summary>
    Private Sub BDatStore()
        Dim i, j, je, k, ii As Integer

        je = 0                                        '2004,03,02
        ' Rows are matched to array slots by position, so the grid must still have exactly NboundP
        ' rows in the order BDatDisp wrote them.
        For i = 1 To NboundP

            '-->2010.11.24
            j = i - 1

            '-->2002.05.21
            '-->2002.05.21
            NrestP(i) = Val(Dtx.Rows(j)(1))     '1)節点拘束点番号

            ' je counts the rows that survive. Any negative node number, not only -1, marks a row
            ' for deletion.
            If NrestP(i) >= 0 Then je += 1                '2004,03,02

            If IncVisc = 0 Then
                VfixP(i, 1) = Val(Dtx.Rows(j)(2))
            Else
                For k = 1 To Ndim
                    ii = 2 * k
                    JfixP(i, k) = Val(Dtx.Rows(j)(ii))
                    VfixP(i, k) = Val(Dtx.Rows(j)(ii + 1))
                Next
            End If
        Next                                            '2004,03,02

        '-->2004.03.02
        If je < NboundP Then
            ' Temporary copies are needed because ReDim without Preserve discards the old
            ' contents. Example: NboundP 5 with row 3 set to -1 gives je 4, and rows 1, 2, 4, 5
            ' become entries 1 to 4.
            Dim NrestPz(NboundP) As Integer, JfixPz(NboundP, Ndim) As Integer, VfixPz(NboundP, Ndim) As Single

            For i = 1 To NboundP
                NrestPz(i) = NrestP(i)
                For j = 1 To Ndim
                    JfixPz(i, j) = JfixP(i, j)
                    VfixPz(i, j) = VfixP(i, j)
                Next
            Next

            ' The arrays are reallocated with je as their upper bound, so their size now follows
            ' the new count.
            ReDim NrestP(je), JfixP(je, Ndim), VfixP(je, Ndim)
            je = 0
            For i = 1 To NboundP
                If NrestPz(i) >= 0 Then
                    je += 1
                    NrestP(je) = NrestPz(i)
                    For j = 1 To Ndim
                        JfixP(je, j) = JfixPz(i, j)
                        VfixP(je, j) = VfixPz(i, j)
                    Next
                End If
            Next

            ' Both counts get the compacted size. If every row was deleted the count becomes 0,
            ' and Button1's stage search then skips this stage.
            NboundP = je
            NboundPb = je

        End If
    End Sub
#End Region
#Region " 壁面要素の境界条件入力"
    '***********************************************************
    '*   速度ポテンシャル固定・速度・圧力固定要素の壁面の入力
    '***********************************************************
    Private Sub BSDatDisp()

        '-->2002.05.21
        Dim i As Integer

        Dim str1, str2, strP As String
        Dim j, k As Integer
        Dim DtBS As New DataTable()

        str1 = ""
        str2 = ""

        '-->2002.05.21
        If IncVisc = 0 Then
            ' Same choice as in BDatDisp. The velocity/pressure label lists 0, 1 and -1 as flag
            ' values; VinitDisp treats any nonzero flag as fixed.
            Label1.Text = "速度ポテンシャル固定の面の入力"
            Label2.Text = "速度ポテンシャルのφ値が小さい方から大きい方へ流れます。"
        Else
            Label1.Text = "速度・圧力固定の面の入力"
            strP = "［拘束値］0：固定しない、 1：固定する、-1：固定する"
            Label2.Text = strP & "（強制非壁面、速度固定のみ）"
        End If
        Label3.Text = "要素番号に-1を入力すると、その行を削除・前詰めします。"

        Button3.Text = "一括コピー"                        '2004,06,13
        ButtonDisp(2)                                       '2003,04,11

        '-->2002.05.21
        DtBS.MinimumCapacity = NboundS

        ' Layout is shifted one column to the right of BDatDisp because each fixed item is an
        ' element number plus a face number rather than a single node.
        DtBS.Columns.Add(New DataColumn("固定番号", GetType(System.String)))     '1)節点拘束番号
        DtBS.Columns.Add(New DataColumn("要素番号", GetType(System.String)))     '2)壁面拘束要素番号
        DtBS.Columns.Add(New DataColumn("面番号", GetType(System.String)))
        If IncVisc = 0 Then
            DtBS.Columns.Add(New DataColumn("φ値", GetType(System.String)))
        Else
            ' Component j occupies columns 2j + 1 (flag) and 2j + 2 (value): U 3/4, V 5/6, W 7/8,
            ' P 9/10 when Ndim is 4.
            For j = 1 To Ndim
                Select Case j
                    Case 1
                        str1 = "U拘束"
                        str2 = "U値"
                    Case 2
                        str1 = "V拘束"
                        str2 = "V値"
                    Case 3
                        str1 = "W拘束"
                        str2 = "W値"
                    Case 4
                        str1 = "P拘束"
                        str2 = "P値"
                End Select
                DtBS.Columns.Add(New DataColumn(str1, GetType(System.String)))     '成分jの拘束
                DtBS.Columns.Add(New DataColumn(str2, GetType(System.String)))     '成分jの値
            Next
        End If

        '-->2002.05.21
        For i = 1 To NboundS
            Dim drw As DataRow = DtBS.NewRow()
            drw(0) = Str(i)
            drw(1) = Str(KsurfRest(i, 1))
            drw(2) = Str(KsurfRest(i, 2))
            If IncVisc = 0 Then
                drw(3) = Str(VfixS(i, 1))
            Else
                For j = 1 To Ndim
                    ' For j = 2, k is 5: JfixS(i, 2) goes to column 5 and VfixS(i, 2) to column 6.
                    k = 2 * j + 1
                    drw(k) = Str(JfixS(i, j))
                    drw(k + 1) = Str(VfixS(i, j))
                Next
            End If

            '-->2002.05.21
            DtBS.Rows.Add(drw)
        Next

        Dtx.Columns.Clear()
        Dtx = DtBS
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub
    ''' <summary>
    ''' Same two-pass store-and-compact as BDatStore. Here a row is deleted when its element number
    ''' in column 1 is negative, and the face number and components move together with it.
    ''' </summary>
    Private Sub BSDatStore()
        Dim i, j, je, k, kk As Integer

        je = 0
        For i = 1 To NboundS

            '-->2010.11.24
            j = i - 1

            '-->2002.05.24
            KsurfRest(i, 1) = Val(Dtx.Rows(j)(1))     '要素番号
            ' Only the element column decides deletion; a negative face number alone keeps the
            ' row.
            If KsurfRest(i, 1) >= 0 Then je += 1
            KsurfRest(i, 2) = Val(Dtx.Rows(j)(2))     '面番号

            '-->2002.05.21
            If IncVisc = 0 Then
                VfixS(i, 1) = Val(Dtx.Rows(j)(3))
            Else
                For k = 1 To Ndim
                    kk = 2 * k + 1
                    JfixS(i, k) = Val(Dtx.Rows(j)(kk))
                    VfixS(i, k) = Val(Dtx.Rows(j)(kk + 1))
                Next
            End If
        Next                                            '2004,03,02

        '-->2004.03.02
        If je < NboundS Then
            ' Snapshot of all three arrays before the ReDim below clears them.
            Dim KsurfRestz(NboundS, 2) As Integer, JfixSz(NboundS, Ndim) As Integer, VfixSz(NboundS, Ndim) As Single

            For i = 1 To NboundS
                For j = 1 To 2
                    KsurfRestz(i, j) = KsurfRest(i, j)
                Next
                For j = 1 To Ndim
                    JfixSz(i, j) = JfixS(i, j)
                    VfixSz(i, j) = VfixS(i, j)
                Next
            Next

            ' KsurfRest keeps its two columns (element, face); only the row count shrinks to je.
            ReDim KsurfRest(je, 2), JfixS(je, Ndim), VfixS(je, Ndim)
            je = 0
            For i = 1 To NboundS
                If KsurfRestz(i, 1) >= 0 Then
                    je += 1
                    For j = 1 To 2
                        KsurfRest(je, j) = KsurfRestz(i, j)
                    Next
                    For j = 1 To Ndim
                        JfixS(je, j) = JfixSz(i, j)
                        VfixS(je, j) = VfixSz(i, j)
                    Next
                End If
            Next

            ' Both counts follow the compacted size, as for the fixed nodes.
            NboundS = je
            NboundSb = je

        End If
    End Sub
#End Region
#Region " ボタンのコントロール"
    '***********************************************************
    '*   ボタンのコントロール
    '***********************************************************
    Private Sub ButtonDisp(ByVal kind As Integer)

        ' kind 0 hides everything (acceleration). kind 1 shows only copy, paste and undo
        ' (elements). kind 2 also shows Button3 (fixed data, flux, coordinates). kind 3
        ' additionally shows Button4 for loading a result file (initial values).
        If kind < 2 Then
            Button3.Visible = False
            Button3.Enabled = False
            Button4.Visible = False
            Button4.Enabled = False
        Else
            Button3.Visible = True
            Button3.Enabled = True
            If kind = 3 Then                            '2004,07,19
                Button4.Visible = True
                Button4.Enabled = True
            Else
                Button4.Visible = False
                Button4.Enabled = False
            End If
        End If

        ' Button5 to Button7 (copy, paste, undo) are shown for every kind except 0.
        If kind = 0 Then
            Button5.Visible = False
            Button5.Enabled = False
            Button6.Visible = False
            Button6.Enabled = False
            Button7.Visible = False
            Button7.Enabled = False
        Else
            Button5.Visible = True
            Button5.Enabled = True
            Button6.Visible = True
            Button6.Enabled = True
            Button7.Visible = True
            Button7.Enabled = True
        End If
    End Sub
#End Region
#Region " 貼り付けの取り消し"

    '***********************************************************
    '*   貼り付けの取り消し
    '***********************************************************
    Private Sub CancelTreat()
        ' Undoes the most recent paste by writing DataBuf back into the arrays and redisplaying.
        ' The column mapping in each case matches the matching Store routine.
        Dim i, j, k, kk, Nline As Integer

        ' KStageP is KStage + 1 from the last paste and starts at 0, so undo before any paste, or
        ' after moving to another stage, fails this test and only shows the error. Restoring a
        ' snapshot into arrays of a different layout is avoided this way.
        If KStage <> KStageP - 1 Then                   '2004,02,23
            MsgBox("貼り付けたデータ種類が異なります！", MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If

        ' Twenty node columns per element, matching EDatDisp and PasteTreat.
        If KindElem = 0 Then
            Nline = 20
        End If

        ' Stage 7 has no case because its buttons are hidden. The snapshot was taken after
        ' PasteTreat's own store and compaction, so undo returns to that compacted state, not to
        ' rows deleted before.
        Select Case KStage
            'FE Data

            Case 0
                ' DataBuf column k, row i - 1 goes back to NNelem(i, k), the reverse of the
                ' snapshot loop in PasteTreat.
                For i = 1 To Nelem
                    j = i - 1
                    For k = 1 To Nline
                        NNelem(i, k) = Val(DataBuf(k, j))
                    Next
                Next
                EDatDisp()
            Case 1
                For i = 1 To Npoint
                    j = i - 1
                    Xdata(i) = Val(DataBuf(1, j))
                    Ydata(i) = Val(DataBuf(2, j))
                    Zdata(i) = Val(DataBuf(3, j))
                Next
                PDatDisp()
            Case 2
                For i = 1 To NboundP
                    j = i - 1
                    NrestP(i) = Val(DataBuf(1, j))     '節点拘束点番号
                    If IncVisc = 0 Then
                        VfixP(i, 1) = Val(DataBuf(2, j))
                    Else
                        ' Same pair mapping as BDatStore: column 2k is the flag and 2k + 1 the
                        ' value of component k.
                        For k = 1 To Ndim
                            kk = 2 * k
                            JfixP(i, k) = Val(DataBuf(kk, j))
                            VfixP(i, k) = Val(DataBuf(kk + 1, j))
                        Next
                    End If
                Next
                BDatDisp()
            Case 3
                For i = 1 To NboundS
                    j = i - 1
                    KsurfRest(i, 1) = Val(DataBuf(1, j))
                    KsurfRest(i, 2) = Val(DataBuf(2, j))
                    If IncVisc = 0 Then
                        VfixS(i, 1) = Val(DataBuf(3, j))
                    Else
                        ' Face layout: column 2k + 1 is the flag and 2k + 2 the value.
                        For k = 1 To Ndim
                            kk = 2 * k + 1
                            JfixS(i, k) = Val(DataBuf(kk, j))
                            VfixS(i, k) = Val(DataBuf(kk + 1, j))
                        Next
                    End If
                Next
                BSDatDisp()
            Case 4
                For i = 1 To NBtempP
                    NTrestP(i) = Val(DataBuf(1, i - 1))     '1)節点拘束点番号
                    TempFixP(i) = Val(DataBuf(2, i - 1))
                Next
                TDatDisp()
            Case 5
                For i = 1 To NBtempS
                    j = i - 1
                    KsurfTrest(i, 1) = Val(DataBuf(1, j))
                    KsurfTrest(i, 2) = Val(DataBuf(2, j))
                    TempFixS(i) = Val(DataBuf(3, j))
                Next
                TSDatDisp()
            Case 6
                For i = 1 To Nflux
                    j = i - 1
                    For k = 1 To 2
                        KsurfFlux(i, k) = Val(DataBuf(k, j))
                    Next
                    Pnorm(i) = Val(DataBuf(3, j))
                Next
                FluxDatDisp()
            ' The snapshot holds Ndim columns per node, the same width PasteTreat used for this
            ' stage.
            Case 8
                For i = 1 To Npoint
                    For j = 1 To Ndim
                        Vinit(i, j) = Val(DataBuf(j, i - 1))
                    Next
                Next
                VinitDisp()
            Case 9
                For i = 1 To Npoint
                    TempInit(i) = Val(DataBuf(1, i - 1))
                Next
                TinitDisp()

        End Select

        ' Puts the current cell back on the cell where the paste started, which PasteTreat stored
        ' in Inum and Jnum.
        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)
    End Sub

#End Region
#Region " 解析結果ファイルデータの入力"
    '***********************************************************
    '*   解析結果ファイルデータの入力
    '***********************************************************
    Private Sub CfileInputU(ByVal fxx As String, ByVal kind As Integer, _
            ByVal kthermb As Integer, _
            ByVal ntimeb As Integer, ByVal itime As Integer)

        '---------------------------------------------------------------------
        '概要：解析結果ファイルのデータを入力します。
        '   kind=0（初期速度圧力入力時）：解析結果ファイルの指定時間位置のデータ
        '   kind=1（初期温度入力時）：解析結果ファイルの全節点データ
        '---------------------------------------------------------------------

        Dim strx As String
        Dim rs As StreamReader
        Dim i, j, k As Integer
        Dim Split() As String

        ' Parses a result file in two phases: find the wanted output block, then read Npoint
        ' comma-separated node lines from it. kind 0 fills Vinit and kind 1 fills TempInit.
        rs = New StreamReader(fxx)

        ' ntimeb 0 means the file has no time steps, so the first block header is taken.
        If ntimeb = 0 Then
            Do
                strx = rs.ReadLine
            Loop Until strx = "＊＊ 速度・圧力等の出力 ＊＊" Or strx Is Nothing
        Else                                            '2006,09,08
            ' With time steps, j counts headers from 0, and the loop stops at the header where j
            ' equals itime. itime 2 selects the third block: j is 0 and then 1 at the first two
            ' headers, and 2 at the third.
            j = 0
            Do
                strx = rs.ReadLine
                If strx = "＊＊ 速度・圧力等の出力 ＊＊" Then
                    If j = itime Then
                        Exit Do
                    End If
                    j = j + 1
                End If
            Loop Until strx Is Nothing
        End If
        ' The end of the file without the block (too few blocks, or a negative number) reads
        ' nothing; KfileOK 0 tells the caller.
        If strx Is Nothing Then
            rs.Close()
            KfileOK = 0
            MsgBox("指定の時間メッシュのデータが解析結果ファイルにありません！", MsgBoxStyle.OkOnly, "結果ファイルエラー")
            Exit Sub
        End If
        ' One line after the block header is skipped before the node lines start.
        strx = rs.ReadLine
        Select Case kind
            ' Fields 1 to Ndim of each node line become Vinit; field 0 is not read. Lines are
            ' taken in file order as nodes 1 to Npoint.
            Case 0
                For i = 1 To Npoint
                    strx = rs.ReadLine
                    Split = strx.Split(","c)
                    For k = 1 To Ndim
                        Vinit(i, k) = CSng(Split(k))
                    Next
                Next
            ' For temperature only field 5 of each node line is used. CSng needs every field read
            ' to be numeric text.
            Case 1
                For i = 1 To Npoint
                    strx = rs.ReadLine
                    Split = strx.Split(","c)
                    TempInit(i) = CSng(Split(5))
                Next
        End Select
        rs.Close()

    End Sub

    '***********************************************************
    '*   解析結果ファイルの時間メッシュ情報の入力
    '***********************************************************
    Private Sub CfileSpecU(ByVal fxx As String, ByRef kthermb As Integer, _
            ByRef mstatb As Integer, ByRef ntimeb As Integer)

        '---------------------------------------------------------------------
        '概要：解析結果ファイルの時間メッシュ情報を入力します。
        '  得られる変数：温度計算の有無（等温か非等温か）、時間メッシュの状
        '      況（0:定常計算、1:時間メッシュあり）、時間メッシュの面数
        '---------------------------------------------------------------------

        Dim strx As String
        Dim rs As StreamReader
        Dim i As Integer
        Dim Split() As String

        rs = New StreamReader(fxx)

        ' The first three lines are skipped without checking their content.
        For i = 1 To 3
            strx = rs.ReadLine
        Next
        strx = rs.ReadLine
        Split = strx.Split(","c)
        mstatb = CInt(Split(1))
        ' ntimeb is written only when mstatb > 0, so for a steady file it keeps the caller's
        ' value; Button4 passes a local that starts at 0.
        If mstatb > 0 Then
            strx = rs.ReadLine
            Split = strx.Split(","c)
            ntimeb = CInt(Split(3))
        End If
        ' The first line that is exactly the isothermal marker sets kthermb 0, or the
        ' non-isothermal marker sets 1. If neither appears before the end of the file, kthermb
        ' keeps its incoming value, which is 0 from Button4, so stage 9 then rejects the file.
        Do
            strx = rs.ReadLine
            If strx = "等温流" Then
                kthermb = 0
                Exit Do
            ElseIf strx = "非等温流" Then
                kthermb = 1
                Exit Do
            End If
        Loop Until strx Is Nothing
        rs.Close()

    End Sub

#End Region
#Region " 要素データの入力"
    '***********************************************************
    '*   要素データの入力
    '***********************************************************
    Private Sub EDatDisp()
        Dim strx As String
        Dim i, j, Nline As Integer

        ' Element table: column 0 is the element position, followed by Nline node-number columns.
        Dim DtE As New DataTable()

        '-->2003.06.13
        Label1.Text = "要素データの入力"
        Label2.Text = ""                                '2003,06,13
        Label3.Text = ""

        '-->2003.04.11
        ButtonDisp(1)

        '-->2002.05.21
        DtE.MinimumCapacity = Nelem

        DtE.Columns.Add(New DataColumn("要素番号", GetType(System.String)))
        ' Nline is set only for KindElem 0, where each element lists 20 node numbers.
        If KindElem = 0 Then
            Nline = 20
        End If
        For j = 1 To Nline
            strx = "節点順" & Str(j)
            DtE.Columns.Add(New DataColumn(strx, GetType(System.String)))
        Next

        '-->2002.05.21
        For i = 1 To Nelem
            Dim drw As DataRow = DtE.NewRow()
            ' j = 0 writes the element's position; j from 1 to Nline writes its node numbers in
            ' order.
            For j = 0 To Nline
                If j = 0 Then
                    strx = Str(i)
                Else
                    strx = Str(NNelem(i, j))
                End If
                drw(j) = strx
            Next

            '-->2002.05.21
            DtE.Rows.Add(drw)
        Next

        ' Rebinds the grid to the new element table.
        Dtx = DtE
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads the Nline node columns of each row back into NNelem. Elements are never deleted or
    ''' compacted here, so Nelem stays the same.
    ''' </summary>
    Private Sub EDatStore()
        Dim i, j, ii As Integer
        Dim Nline As Integer

        If KindElem = 0 Then
            Nline = 20
        End If

        '-->2002.05.24
        For i = 1 To Nelem
            j = i - 1
            For ii = 1 To Nline
                NNelem(i, ii) = Val(Dtx.Rows(j)(ii))
            Next
        Next
    End Sub
#End Region
#Region " 熱流束・面越流量データの入力"

    '***********************************************************
    '*   熱流束・面越流量データの入力
    '***********************************************************
    Private Sub FluxDatDisp()

        '-->2002.05.21
        Dim strx As String
        Dim i, j As Integer

        Dim DtF As New DataTable()

        ' The same table layout serves two meanings: face-normal velocity (outflow positive) when
        ' IncVisc is 0, and heat flux per unit area (outflow positive) otherwise.
        If IncVisc = 0 Then
            Label1.Text = "面垂直流境界の入力"
            Label2.Text = "［流速］面垂直方向（流出が正）"
        Else
            Label1.Text = "熱流束境界の入力"
            Label2.Text = "熱流束は、単位面積当たりの垂直方向（流出が正）の値を入力してください。"
        End If
        Label3.Text = "要素番号に-1を入力すると、その行を削除・前詰めします。"

        Button3.Text = "一括コピー"                        '2004,06,13
        ButtonDisp(2)                                       '2003,04,11

        '-->2002.05.21
        DtF.MinimumCapacity = Nflux

        ' Columns are position, element number, face number and one value.
        DtF.Columns.Add(New DataColumn("番号", GetType(System.String)))
        DtF.Columns.Add(New DataColumn("要素番号", GetType(System.String)))
        DtF.Columns.Add(New DataColumn("面番号", GetType(System.String)))
        If IncVisc = 0 Then
            DtF.Columns.Add(New DataColumn("流速", GetType(System.String)))
        Else
            DtF.Columns.Add(New DataColumn("熱流束", GetType(System.String)))
        End If

        '-->2002.05.21
        For i = 1 To Nflux
            Dim drw As DataRow = DtF.NewRow()
            For j = 0 To 2
                If j = 0 Then
                    strx = Str(i)
                Else
                    strx = Str(KsurfFlux(i, j))
                End If
                drw(j) = strx
            Next
            ' The value column holds Pnorm(i) in both modes.
            drw(3) = Str(Pnorm(i))

            '-->2002.05.21
            DtF.Rows.Add(drw)
        Next

        Dtx.Columns.Clear()
        Dtx = DtF
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Same store-and-compact rule as the other face tables. A negative element number deletes the
    ''' row, taking its face number and Pnorm value with it.
    ''' </summary>
    Private Sub FluxDatStore()
        Dim i, j, je As Integer

        je = 0
        For i = 1 To Nflux

            '-->2010.11.24
            j = i - 1

            '-->2002.05.24
            KsurfFlux(i, 1) = Val(Dtx.Rows(j)(1))     '要素番号
            KsurfFlux(i, 2) = Val(Dtx.Rows(j)(2))     '面番号
            ' The face number is read before the test, but only the element number in column 1
            ' counts.
            If KsurfFlux(i, 1) >= 0 Then je += 1
            Pnorm(i) = Val(Dtx.Rows(j)(3))
        Next                                            '2004,03,02

        '-->2004.03.02
        If je < Nflux Then
            ' Copies of both arrays are kept so that the ReDim below can shrink them to je
            ' entries.
            Dim KsurfFluxz(Nflux, 2) As Integer, Pnormz(Nflux) As Single

            For i = 1 To Nflux
                For j = 1 To 2
                    KsurfFluxz(i, j) = KsurfFlux(i, j)
                Next
                Pnormz(i) = Pnorm(i)
            Next

            ReDim KsurfFlux(je, 2), Pnorm(je)
            je = 0
            For i = 1 To Nflux
                If KsurfFluxz(i, 1) >= 0 Then
                    je += 1
                    For j = 1 To 2
                        KsurfFlux(je, j) = KsurfFluxz(i, j)
                    Next
                    Pnorm(je) = Pnormz(i)
                End If
            Next

            ' Nflux and Nfluxb both become the number of rows kept.
            Nflux = je
            Nfluxb = je

        End If
    End Sub
#End Region
#Region " セル貼り付け"

    '***********************************************************
    '*   セル貼り付け
    '***********************************************************
    Private Sub PasteTreat()
        ' Pastes clipboard text into the grid starting at the current cell. It first stores the
        ' grid, then snapshots it into DataBuf for undo, then writes each pasted field straight
        ' into the arrays, and finally redisplays. NColTotal holds the last row index, and Nline
        ' the last editable column.
        Dim j, jl, k, kk, kc, Nline, NRowTotal, NColTotal, ic, jr, kr As Integer
        Dim ss(), s() As String
        Dim Separator1() As Char = {Chr(13)}
        Dim Separator2() As Char = {Chr(9), ","c}

        ' Only text can be pasted; any other clipboard content stops here without changing
        ' anything.
        If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) = False Then
            MsgBox("クリップボードのデータ形式が違います！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If

        ' Line feeds are removed and the text is split on carriage returns, so lines ending in CR
        ' LF and lines ending in CR alone both separate rows. Separator2 then splits each row on
        ' tabs or commas.
        ss = Clipboard.GetText.Replace(Chr(10), "").Split(Separator1)
        NRowTotal = ss.Length

        ' A trailing line break leaves an empty last piece. Example: "1<TAB>2 CRLF 3<TAB>4 CRLF"
        ' becomes "1<TAB>2", "3<TAB>4" and "", so NRowTotal goes from 3 to 2.
        If ss(NRowTotal - 1) = "" Then NRowTotal -= 1

        ' The paste anchor is the current cell. ic is the first grid column written and jr the
        ' first grid row.
        ic = DataGrid1.CurrentCell.ColumnIndex
        jr = DataGrid1.CurrentCell.RowIndex

        Inum = jr
        Jnum = ic

        ' Recorded so that CancelTreat can reject an undo made on another stage.
        KStageP = KStage + 1                            '2004,02,23

        ' Each stage stores the grid first, so typed edits are not lost and the snapshot below
        ' matches the arrays the paste writes into.
        Select Case KStage
            'FE Data

            Case 0
                ' Elements and coordinates are never compacted, so no redisplay is needed between
                ' store and snapshot.
                EDatStore()
                NColTotal = Nelem - 1
                If KindElem = 0 Then
                    Nline = 20
                End If
            Case 1
                PDatStore()
                NColTotal = Npoint - 1
                Nline = 3
            Case 2
                ' The store drops rows marked -1, so the grid is rebuilt and the row count is
                ' taken after it; the snapshot below then holds the rows as stored.
                BDatStore()
                BDatDisp()
                NColTotal = NboundP - 1
                If IncVisc = 0 Then
                    Nline = 2
                Else
                    Nline = 2 * Ndim + 1
                End If
            Case 3
                BSDatStore()
                BSDatDisp()
                NColTotal = NboundS - 1
                If IncVisc = 0 Then
                    Nline = 3
                Else
                    Nline = 2 * Ndim + 2
                End If
            Case 4
                TDatStore()
                TDatDisp()
                NColTotal = NBtempP - 1
                Nline = 2
            Case 5
                TSDatStore()
                TSDatDisp()
                NColTotal = NBtempS - 1
                Nline = 3
            Case 6
                FluxDatStore()
                FluxDatDisp()
                NColTotal = Nflux - 1
                Nline = 3
            Case 8
                NColTotal = Npoint - 1
                ' VinitDisp fills columns 1 to Ndim of its table.
                Nline = Ndim
                VinitStore()
            Case 9
                NColTotal = Npoint - 1
                Nline = 1
                TinitStore()
        End Select

        ' Rows dropped by the store can leave the anchor below the last row. The current cell then
        ' goes back to the last row, not to the grid's new-row line.
        If Inum > NColTotal And NColTotal >= 0 Then Inum = NColTotal

        ' Column 0 (position) is not saved; row j of DataBuf is grid row j.
        ReDim DataBuf(Nline, NColTotal)

        ' Copies each cell's value from the grid, column by column, for rows 0 to NColTotal.
        For j = 0 To NColTotal
            For k = 1 To Nline
                DataBuf(k, j) = DataGrid1.Item(k, j).Value
            Next
        Next

        Select Case KStage
            Case 0
                ' Clipboard line j goes to grid row jr + j and array index jl = row + 1. Pasting
                ' never adds rows: lines past the last row are dropped.
                For j = 0 To NRowTotal - 1
                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        ' Field k lands in column ic + k, and columns outside 1..Nline are
                        ' ignored. Pasting "5,6" at column 0 of row 4 drops "5" and puts 6 into
                        ' NNelem(5, 1).
                        If kc <= Nline And kc > 0 Then
                            NNelem(jl, kc) = Val(s(k))
                        End If
                    Next
                Next
                EDatDisp()
            Case 1

                For j = 0 To NRowTotal - 1

                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        ' Column 1 is X, 2 is Y, 3 is Z; anything pasted into column 0 or beyond
                        ' column 3 is ignored.
                        If kc <= Nline And kc > 0 Then
                            Select Case kc
                                Case 1
                                    Xdata(jl) = Val(s(k))
                                Case 2
                                    Ydata(jl) = Val(s(k))
                                Case 3
                                    Zdata(jl) = Val(s(k))
                            End Select
                        End If
                    Next
                Next
                PDatDisp()

            Case 2
                For j = 0 To NRowTotal - 1

                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        If kc <= Nline And kc > 0 Then
                            ' With IncVisc 0, column 2 is the φ value. Otherwise even column 2k is
                            ' the flag of component k and odd column 2k+1 its value. Column 4 writes
                            ' JfixP(jl, 2) and column 5 writes VfixP(jl, 2).
                            If kc = 1 Then
                                NrestP(jl) = Val(s(k))     '1)節点拘束点番号
                            ElseIf IncVisc = 0 Then
                                VfixP(jl, 1) = Val(s(k))   'φ値
                            Else
                                kk = kc
                                kc = Int(kk / 2)
                                If (kk Mod 2) = 0 Then
                                    JfixP(jl, kc) = Val(s(k))
                                Else
                                    VfixP(jl, kc) = Val(s(k))
                                End If
                            End If
                        End If
                    Next
                Next
                BDatDisp()
            Case 3
                For j = 0 To NRowTotal - 1

                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        ' Columns 1 and 2 are the element and face numbers; higher columns are the
                        ' component flags and values.
                        If kc <= Nline And kc > 0 Then
                            Select Case kc
                                Case 1
                                    KsurfRest(jl, 1) = Val(s(k))
                                Case 2
                                    KsurfRest(jl, 2) = Val(s(k))
                                Case Else
                                    ' With IncVisc 0, column 3 is the φ value.
                                    If IncVisc = 0 Then
                                        VfixS(jl, 1) = Val(s(k))
                                        Exit Select
                                    End If

                                    '-->2004.02.19
                                    kk = kc - 1
                                    ' The face layout is one column to the right of the node
                                    ' layout, hence kc - 1 first. Column 5 gives kk 4 (even), so
                                    ' JfixS(jl, 2) is written. Column 6 gives kk 5 (odd), Int(2.5)
                                    ' = 2, so VfixS(jl, 2) is written.
                                    kc = Int(kk / 2)
                                    If (kk Mod 2) = 0 Then
                                        JfixS(jl, kc) = Val(s(k))
                                    Else
                                        VfixS(jl, kc) = Val(s(k))
                                    End If
                            End Select
                        End If
                    Next
                Next
                BSDatDisp()
            Case 4
                For j = 0 To NRowTotal - 1

                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        ' For stages 4 to 6 the Select itself limits which columns are written;
                        ' fields that land in column 0 or beyond the last column match no case.
                        Select Case kc
                            Case 1     '1)節点拘束点番号
                                NTrestP(jl) = Val(s(k))
                            Case 2
                                TempFixP(jl) = Val(s(k))
                        End Select
                    Next
                Next
                TDatDisp()
            Case 5
                For j = 0 To NRowTotal - 1

                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        Select Case kc
                            Case 1
                                KsurfTrest(jl, 1) = Val(s(k))
                            Case 2
                                KsurfTrest(jl, 2) = Val(s(k))
                            Case 3
                                TempFixS(jl) = Val(s(k))
                        End Select
                    Next
                Next
                TSDatDisp()
            Case 6
                For j = 0 To NRowTotal - 1

                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        Select Case kc
                            Case 1
                                KsurfFlux(jl, 1) = Val(s(k))
                            Case 2
                                KsurfFlux(jl, 2) = Val(s(k))
                            Case 3
                                Pnorm(jl) = Val(s(k))
                        End Select
                    Next
                Next
                FluxDatDisp()
            Case 8
                For j = 0 To NRowTotal - 1

                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        ' Column kc is component kc, for 1..Ndim only.
                        If kc <= Nline And kc > 0 Then
                            Vinit(jl, kc) = Val(s(k))
                        End If
                    Next
                Next
                VinitDisp()
            Case 9
                For j = 0 To NRowTotal - 1

                    kr = jr + j
                    If kr > NColTotal Then Exit For
                    jl = kr + 1

                    s = ss(j).Split(Separator2)
                    For k = 0 To s.Length - 1
                        kc = ic + k

                        ' The temperature table has one value column, so only a field landing in
                        ' column 1 is used.
                        If kc = 1 Then
                            TempInit(jl) = Val(s(k))
                        End If
                    Next
                Next
                TinitDisp()

        End Select

        ' Returns the current cell to the paste anchor; Inum was pulled back to the last row above
        ' if compaction shortened the table.
        DataGrid1.CurrentCell = DataGrid1(Jnum, Inum)
    End Sub

#End Region
#Region " 節点座標データの入力"
    '***********************************************************
    '*   節点座標データの入力
    '***********************************************************
    Private Sub PDatDisp()
        Dim i As Integer


        '-->2002.05.21
        Dim DtP As New DataTable()

        '-->2003.06.13
        Label1.Text = "節点データの入力"
        Label2.Text = ""                                '2003,06,13
        Label3.Text = ""
        ' ButtonDisp(2) shows Button3, which on this stage multiplies all coordinates by a
        ' constant rather than copying rows.
        ButtonDisp(2)                                       '2003,04,11

        '-->2004.06.13
        Button3.Text = "一括定数掛算"

        '-->2002.05.21
        DtP.MinimumCapacity = Npoint

        ' Column 0 is the node position; X, Y and Z follow in columns 1 to 3.
        DtP.Columns.Add(New DataColumn("節点番号", GetType(System.String)))
        DtP.Columns.Add(New DataColumn("Ｘ座標", GetType(System.String)))
        DtP.Columns.Add(New DataColumn("Ｙ座標", GetType(System.String)))
        DtP.Columns.Add(New DataColumn("Ｚ座標", GetType(System.String)))

        '-->2002.05.21
        For i = 1 To Npoint
            Dim drw As DataRow = DtP.NewRow()
            drw(0) = Str(i)
            drw(1) = Str(Xdata(i))
            drw(2) = Str(Ydata(i))
            drw(3) = Str(Zdata(i))

            '-->2002.05.21
            DtP.Rows.Add(drw)
        Next

        Dtx.Columns.Clear()
        Dtx = DtP
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads columns 1 to 3 of each row into Xdata, Ydata and Zdata. With Option Strict Off the
    ''' cell value converts to a string implicitly before Val parses it. Nodes are never deleted
    ''' here.
    ''' </summary>
    Private Sub PDatStore()
        Dim i, j As Integer
        Dim strx As String

        '-->2002.05.24
        For i = 1 To Npoint
            For j = 1 To 3
                strx = Dtx.Rows(i - 1)(j)
                Select Case j
                Case 1
                    Xdata(i) = Val(strx)
                Case 2
                    Ydata(i) = Val(strx)
                Case 3
                    Zdata(i) = Val(strx)
                End Select
            Next
        Next
    End Sub
#End Region
#Region " 温度固定条件入力"

    '***********************************************************
    '*   温度固定条件入力
    '***********************************************************
    Private Sub TDatDisp()

        '-->2002.05.21
        Dim i As Integer

        ' Table for fixed-temperature nodes: position, node number and temperature.
        Dim DtC As New DataTable()

        '-->2003.06.13
        Label1.Text = "温度固定の節点の入力"
        Label2.Text = ""                                '2003,06,13
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"

        Button3.Text = "一括コピー"                        '2004,06,13
        ButtonDisp(2)                                       '2003,04,11

        '-->2002.05.21
        DtC.MinimumCapacity = NBtempP

        ' Same first two columns as BDatDisp, so the -1 deletion rule applies to column 1 here as
        ' well.
        DtC.Columns.Add(New DataColumn("固定番号", GetType(System.String)))     '1)節点拘束番号
        DtC.Columns.Add(New DataColumn("節点番号", GetType(System.String)))   '2)節点拘束点番号
        DtC.Columns.Add(New DataColumn("温度", GetType(System.String)))

        '-->2002.05.21
        For i = 1 To NBtempP
            Dim drw As DataRow = DtC.NewRow()
            drw(0) = Str(i)
            drw(1) = Str(NTrestP(i))
            drw(2) = Str(TempFixP(i))

            '-->2002.05.21
            DtC.Rows.Add(drw)
        Next

        Dtx.Columns.Clear()
        Dtx = DtC
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Same two-pass pattern: read all rows, count non-negative node numbers, and compact NTrestP
    ''' and TempFixP together when any row is negative.
    ''' </summary>
    Private Sub TDatStore()
        Dim i, je As Integer

        '------------------------------------------------------------------
        '温度拘束点データの格納
        '------------------------------------------------------------------

        je = 0

        '-->2002.05.24
        For i = 1 To NBtempP
            NTrestP(i) = Val(Dtx.Rows(i - 1)(1))     '1)節点拘束点番号
            ' The count is taken on the node number before the temperature is read; the
            ' temperature does not affect deletion.
            If NTrestP(i) >= 0 Then je += 1
            TempFixP(i) = Val(Dtx.Rows(i - 1)(2))
        Next                                            '2004,03,02

        '-->2004.03.02
        If je < NBtempP Then
            ' Copies needed because ReDim without Preserve drops the values. Example: NBtempP 3
            ' with row 1 set to -1 leaves rows 2 and 3 as entries 1 and 2.
            Dim NTrestPz(NBtempP) As Integer, TempFixPz(NBtempP) As Single

            For i = 1 To NBtempP
                NTrestPz(i) = NTrestP(i)
                TempFixPz(i) = TempFixP(i)
            Next

            ReDim NTrestP(je), TempFixP(je)
            je = 0
            For i = 1 To NBtempP
                If NTrestPz(i) >= 0 Then
                    je += 1
                    NTrestP(je) = NTrestPz(i)
                    TempFixP(je) = TempFixPz(i)
                End If
            Next

            NBtempP = je
            NBtempPb = je

        End If
    End Sub
#End Region
#Region " 温度初期条件入力"
    '***********************************************************
    '*   温度初期条件入力
    '***********************************************************
    Private Sub TinitDisp()
        Dim i, j, jj, k As Integer
        Dim nodeF(8) As Integer, Kend, Nrow As Integer

        '-->2002.05.21
        Dim DtT As New DataTable()

        ' Kend, the number of nodes taken per face, is set only for KindElem 0, where it is 8.
        If KindElem = 0 Then
            Kend = 8
        End If

        '-->2003.06.13
        Label1.Text = "温度の初期値データの入力"
        Label2.Text = "温度固定の節点は固定温度を示します。"
        Label3.Text = ""

        Button3.Text = "一括設定"                          '2004,06,13
        ButtonDisp(3)

        '-->2002.05.21
        DtT.MinimumCapacity = Npoint

        DtT.Columns.Add(New DataColumn("節点番号", GetType(System.String)))
        DtT.Columns.Add(New DataColumn("初期温度", GetType(System.String)))

        ' Before the table is built, each fixed-temperature node's TempInit is overwritten with
        ' its fixed value, so the grid shows the fixed temperature there.
        If NBtempP > 0 Then
            For i = 1 To NBtempP
                Nrow = NTrestP(i)
                TempInit(Nrow) = TempFixP(i)
            Next
        End If

        ' Face constraints are applied after node constraints, so where the two share a node the
        ' face value wins. Among faces, the later entry wins.
        If NBtempS > 0 Then
            For i = 1 To NBtempS
                j = KsurfTrest(i, 1)
                jj = KsurfTrest(i, 2)
                If KindElem = 0 Then
                    ' SurfaceSet is given the element and face numbers, and nodeF(1..Kend) is then
                    ' used as the node numbers that receive TempFixS(i).
                    SurfaceSet(j, jj, nodeF)
                End If
                For k = 1 To Kend
                    Nrow = nodeF(k)
                    TempInit(Nrow) = TempFixS(i)
                Next
            Next
        End If

        '-->2002.05.21
        For i = 1 To Npoint
            ' One row per node: position and current initial temperature.
            Dim drw As DataRow = DtT.NewRow()
            drw(0) = Str(i)
            drw(1) = Str(TempInit(i))

            '-->2002.05.21
            DtT.Rows.Add(drw)
        Next

        Dtx.Columns.Clear()
        Dtx = DtT
        DataGrid1.DataSource = Dtx

        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads column 1 of every row back into TempInit. Rows are never deleted here.
    ''' </summary>
    Private Sub TinitStore()
        Dim i As Integer

        '-->2002.05.24
        For i = 1 To Npoint
            TempInit(i) = Val(Dtx.Rows(i - 1)(1))
        Next
    End Sub
#End Region
#Region " 温度固定の表面要素の境界条件入力"
    '***********************************************************
    '*   温度固定の表面要素の境界条件入力
    '***********************************************************
    Private Sub TSDatDisp()

        '-->2002.05.21
        Dim i As Integer

        ' Table for fixed-temperature faces: position, element, face and temperature.
        Dim DtCs As New DataTable()

        '-->2003.06.13
        Label1.Text = "温度固定の面の入力"
        Label2.Text = ""                                '2003,06,13
        Label3.Text = "要素番号に-1を入力すると、その行を削除・前詰めします。"

        Button3.Text = "一括コピー"                        '2004,06,13
        ButtonDisp(2)                                       '2003,04,11

        '-->2002.05.21
        DtCs.MinimumCapacity = NBtempS

        DtCs.Columns.Add(New DataColumn("固定番号", GetType(System.String)))     '1)節点拘束番号
        DtCs.Columns.Add(New DataColumn("要素番号", GetType(System.String)))     '2)壁面拘束要素番号
        DtCs.Columns.Add(New DataColumn("面番号", GetType(System.String)))
        DtCs.Columns.Add(New DataColumn("温度", GetType(System.String)))

        '-->2002.05.21
        For i = 1 To NBtempS
            Dim drw As DataRow = DtCs.NewRow()
            drw(0) = Str(i)
            drw(1) = Str(KsurfTrest(i, 1))
            drw(2) = Str(KsurfTrest(i, 2))
            drw(3) = Str(TempFixS(i))

            '-->2002.05.21
            DtCs.Rows.Add(drw)
        Next

        Dtx.Columns.Clear()
        Dtx = DtCs
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Same store-and-compact rule as the other face tables, applied to KsurfTrest and TempFixS.
    ''' </summary>
    Private Sub TSDatStore()
        Dim i, j, je, k As Integer

        je = 0                                        '2004,03,02
        For i = 1 To NBtempS

            '-->2010.11.24
            j = i - 1

            '-->2002.05.24
            KsurfTrest(i, 1) = Val(Dtx.Rows(j)(1))     '要素番号
            ' A negative element number deletes the row; the face number and temperature move with
            ' it.
            If KsurfTrest(i, 1) >= 0 Then je += 1
            KsurfTrest(i, 2) = Val(Dtx.Rows(j)(2))     '面番号
            TempFixS(i) = Val(Dtx.Rows(j)(3))
        Next                                            '2004,03,02

        '-->2004.03.02
        If je < NBtempS Then
            ' Temporary copies of both arrays, sized by the old count, are made before the ReDim
            ' below.
            Dim KsurfTrestz(NBtempS, 2) As Integer, TempFixSz(NBtempS) As Single

            For i = 1 To NBtempS
                For j = 1 To 2
                    KsurfTrestz(i, j) = KsurfTrest(i, j)
                Next
                TempFixSz(i) = TempFixS(i)
            Next

            ReDim KsurfTrest(je, 2), TempFixS(je)
            je = 0
            For i = 1 To NBtempS
                If KsurfTrestz(i, 1) >= 0 Then
                    je += 1
                    For k = 1 To 2
                        KsurfTrest(je, k) = KsurfTrestz(i, k)
                    Next
                    TempFixS(je) = TempFixSz(i)
                End If
            Next

            NBtempS = je
            NBtempSb = je

        End If
    End Sub
#End Region

    '-->2002.05.21
#Region " 速度・圧力初期条件入力用"
    '***********************************************************
    '*   速度・圧力初期条件入力用
    '***********************************************************
    Private Sub VinitDisp()
        Dim i, j, jj, Nrow, Kend As Integer
        Dim Value As Single
        Dim nodeF(8) As Integer

        '-->2002.05.21
        Dim DtV As New DataTable()

        ' Kend is 8 for KindElem 0, as in TinitDisp.
        If KindElem = 0 Then
            Kend = 8
        End If

        '-->2003.06.13
        Label1.Text = "速度・圧力の初期値データの入力"
        Label2.Text = "速度・圧力固定の節点は固定値を示します。"
        Label3.Text = ""
        Button3.Text = "一括コピー"                        '2004,06,13
        ButtonDisp(3)

        '-->2002.05.21
        DtV.MinimumCapacity = Npoint

        ' Four value columns always exist, but rows fill only columns 1 to Ndim; the rest stay
        ' empty.
        DtV.Columns.Add(New DataColumn("節点番号", GetType(System.String)))
        DtV.Columns.Add(New DataColumn("初期U", GetType(System.String)))
        DtV.Columns.Add(New DataColumn("初期V", GetType(System.String)))
        DtV.Columns.Add(New DataColumn("初期W", GetType(System.String)))
        DtV.Columns.Add(New DataColumn("初期P", GetType(System.String)))

        ' Fixed-node values overwrite Vinit before display, one component at a time.
        If NboundP > 0 Then
            For i = 1 To NboundP
                Nrow = NrestP(i)
                For j = 1 To Ndim
                    ' Only components whose flag is nonzero are copied, so a node fixed in U alone
                    ' keeps its own initial V, W and P.
                    If JfixP(i, j) <> 0 Then
                        Vinit(Nrow, j) = VfixP(i, j)
                    End If
                Next
            Next
        End If

        ' Face constraints are applied after node constraints and override them on shared nodes.
        If NboundS > 0 Then
            For i = 1 To NboundS
                j = KsurfRest(i, 1)
                jj = KsurfRest(i, 2)
                If KindElem = 0 Then
                    SurfaceSet(j, jj, nodeF)
                End If
                ' j and jj are reused as loop counters here; SurfaceSet has already received the
                ' element and face numbers they held.
                For j = 1 To Ndim
                    If JfixS(i, j) <> 0 Then
                        Value = VfixS(i, j)
                        For jj = 1 To Kend
                            Nrow = nodeF(jj)
                            Vinit(Nrow, j) = Value
                        Next
                    End If
                Next
            Next
        End If

        For i = 1 To Npoint
            Dim drw As DataRow = DtV.NewRow()

            drw(0) = Str(i)
            ' Only Ndim value cells are written for each node.
            For j = 1 To Ndim
                drw(j) = Str(Vinit(i, j))
            Next

            DtV.Rows.Add(drw)
        Next

        Dtx.Columns.Clear()
        Dtx = DtV
        DataGrid1.DataSource = Dtx
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads columns 1 to Ndim of each row back into Vinit; columns beyond Ndim are not read.
    ''' </summary>
    Private Sub VinitStore()
        Dim i, j As Integer

        '---------------------------------------------------------------
        '速度・圧力初期値の格納
        '---------------------------------------------------------------
        '-->2002.05.24
        For i = 1 To Npoint
            For j = 1 To Ndim
                Vinit(i, j) = Val(Dtx.Rows(i - 1)(j))
            Next
        Next
    End Sub
#End Region
#Region " 書き換えボタン"

    '***********************************************************
    '*    書き換えボタン
    '***********************************************************
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer

        ' The grid is stored only if Kchange shows it was touched. Otherwise the arrays already
        ' match what was displayed.
        If Kchange > 0 Then
            Select Case KStage
                Case 0
                    EDatStore()
                Case 1
                    PDatStore()
                Case 2
                    BDatStore()
                Case 3
                    BSDatStore()
                Case 4
                    TDatStore()
                Case 5
                    TSDatStore()
                Case 6
                    FluxDatStore()
                Case 7
                    ADatStore()
                Case 8
                    VinitStore()
                Case 9
                    TinitStore()
            End Select
        End If

        ' KStage moves to the next stage; the loop below then skips stages that have nothing to
        ' edit.
        KStage = KStage + 1

        ' The loop ends as soon as a stage with data is found, by setting i to 1. Example: leaving
        ' stage 3 with IncVisc 0, Nflux 0 and KBodyForce 1 passes through 4, 5 and 6 and stops at
        ' 7.
        If KStage < 10 Then
            i = 0
            Do
                'output of initial data in arbitrary order

                Select Case KStage

                    ' Coordinates are edited only when Koption(3) is nonzero; Button1 never goes
                    ' back to stage 0.
                    Case 1
                        If Koption(3) = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'restriction for pressure, velocity, concentration and thickness of liquid layer

                    Case 2
                        If NboundP = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If
                    Case 3
                        If NboundS = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'restriction for temperature

                    Case 4
                        ' Temperature stages 4, 5 and 9 and initial velocity stage 8 exist only
                        ' when IncVisc is nonzero.
                        If IncVisc = 0 Then
                            KStage = KStage + 1
                        ElseIf NBtempP = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If
                    Case 5
                        If IncVisc = 0 Then
                            KStage = KStage + 1
                        ElseIf NBtempS = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'amount of monentum flux across slanted boundary

                    Case 6
                        If Nflux = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                    Case 7
                        If KBodyForce = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If
                    ' Initial velocity and pressure are asked for only when InitDataV is nonzero.
                    Case 8
                        If IncVisc = 0 Then
                            KStage = KStage + 1
                        ElseIf InitDataV = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'temperature initial condition

                    Case 9
                        ' Stage 9 always ends the search, either staying at 9 or moving to 10.
                        If IncVisc = 0 Then
                            KStage = KStage + 1
                        ElseIf InitDataT = 0 Then
                            KStage = KStage + 1
                        End If

                        i = 1

                End Select

            Loop Until i <> 0

        End If

        ' A new stage always opens at the top-left cell with nothing pending to store.
        Inum = 0
        Jnum = 0
        Kchange = 0

        ' Stage 0 has no case here; it is entered only from FL3DDat2_Load.
        Select Case KStage
            Case 1
                PDatDisp()
            Case 2
                BDatDisp()
            Case 3
                BSDatDisp()
            Case 4
                TDatDisp()
            Case 5
                TSDatDisp()
            Case 6
                FluxDatDisp()
            Case 7
                ADatDisp()
            Case 8
                VinitDisp()
            Case 9
                TinitDisp()
            Case 10
                ' After the last stage, control returns to FL3DDat1 and this form closes.
                Dim FL3DDat1 As New FL3DDat1()
                FL3DDat1.Show()
                Me.Close()
        End Select
    End Sub
#End Region
#Region " 戻るボタン"
    '***********************************************************
    '*    戻るボタン
    '***********************************************************
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Returns to FL3DDat1 without calling any Store routine, so grid edits not yet stored by
        ' Button1, paste or bulk copy are not written to the arrays.
        Dim FL3DDat1 As New FL3DDat1()
        FL3DDat1.Show()
        Me.Close()
    End Sub
#End Region
#Region " 一括コピー"

    '***********************************************************
    '*    一括コピー
    '***********************************************************
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Bulk tool, with behaviour chosen by KStage. Stage 1 multiplies every coordinate, stage 9
        ' sets one temperature for every node, and the other stages repeatedly copy one row's
        ' values over a range of rows.
        Dim strx, str1, strt, stri, stri1, strj, strk, strle As String
        Dim Knum, i, j, k, kk, kcopy, knew1, knew2 As Integer
        Dim Value As Single

        strx = ""

        'Message Constants

        strle = "データ入力が間違っています！"
        stri = vbNewLine

        ' Factor 2 doubles every X, Y and Z. Empty input, Cancel, or input that Val reads as 0
        ' leaves without changing anything.
        If KStage = 1 Then                              '2004,07,19

            '-->2004.03.02
            strj = "座標値に一括掛算する定数値を入力してください。"

            Try
                str1 = InputBox(strj, "一括定数掛算")

                If str1 = "" Then Exit Sub

                Value = Val(str1)
            Catch
                Exit Sub
            End Try
            ' A nonzero factor scales all Npoint nodes. knew1 = 1 makes the redisplay start at the
            ' top.
            If Value <> 0 Then
                For k = 1 To Npoint
                    Xdata(k) = Value * Xdata(k)
                    Ydata(k) = Value * Ydata(k)
                    Zdata(k) = Value * Zdata(k)
                Next
                knew1 = 1
            Else
                Exit Sub
            End If
        Else                                            '2004,07,19

            Select Case KStage
                ' The grid is stored before asking, so typed values are kept until the overwrite
                ' below replaces every node's temperature.
                Case 9
                    TinitStore()

                    '-->2004.03.02
                    strj = "一括設定の初期温度を入力してください。"
                    strk = "初期温度入力"
                    Try
                        str1 = InputBox(strj, strk)

                        If str1 = "" Then Exit Sub

                        Value = Val(str1)
                    Catch
                        Exit Sub
                    End Try
                    ' Fixed nodes and faces are reapplied over this value when TinitDisp runs at
                    ' out.
                    For k = 1 To Npoint
                        TempInit(k) = Value
                    Next
                    knew1 = 1
                Case Else
                    ' Each stage stores and compacts first, so the positions the user enters refer
                    ' to the rows after deletion. Knum is the upper bound for every position.
                    Select Case KStage
                        Case 2
                            BDatStore()
                            strx = "固定番号"
                            Knum = NboundP
                        Case 3
                            BSDatStore()
                            strx = "固定番号"
                            Knum = NboundS
                        Case 4
                            TDatStore()
                            strx = "固定番号"
                            Knum = NBtempP
                        Case 5
                            TSDatStore()
                            strx = "固定番号"
                            Knum = NBtempS
                        Case 6
                            FluxDatStore()
                            strx = "番号"
                            Knum = Nflux
                        Case 8
                            VinitStore()
                            strx = "節点番号"
                            Knum = Npoint
                    End Select
                    strt = "次の３項目を入力します。"
                    strt = strt & stri & "  1)コピー元の" & strx
                    strt = strt & stri & "  2)コピー先の開始" & strx
                    strt = strt & stri & "  3)コピー先の終了" & strx
                    strt = strt & stri & "先ず、コピー元の" & strx & "を入力してください。"
                    strt = strt & stri & "終了させる場合は、-1を入れてください。"
                    strt = strt & stri
                    strk = "データをコピーしました。"
                    strk = strk & stri

                    ' j = 0 shows the full instructions on the first pass; later passes prefix
                    ' them with a message that the data was copied.
                    j = 0
                    Do
                        '-->2004.03.02
                        If j = 0 Then
                            stri1 = strt & stri
                        Else
                            stri1 = strk & strt
                        End If

                        stri1 = stri1 & stri
                        Try
                            str1 = InputBox(stri1, "一括コピー")

                            ' Cancel or an empty answer leaves through Exit Sub, so the code at
                            ' out does not run.
                            If str1 = "" Then Exit Sub

                            kcopy = Val(str1)
                        Catch
                            Exit Do
                        End Try
                        ' A negative source position ends the dialog loop normally and goes on to
                        ' the redisplay at out.
                        If kcopy < 0 Then Exit Do
                        '-->2004.03.02
                        stri1 = "次に、コピー先の開始" & strx & "を入力してください。"
                        Try
                            str1 = InputBox(stri1, "一括コピー")

                            If str1 = "" Then Exit Sub

                            knew1 = Val(str1)
                        Catch
                            Exit Do
                        End Try
                        stri1 = "最後に、コピー先の終了" & strx & "を入力してください。"
                        Try
                            str1 = InputBox(stri1, "一括コピー")

                            If str1 = "" Then Exit Sub

                            knew2 = Val(str1)
                        Catch
                            Exit Do
                        End Try
                        '-->2004.03.02
                        For k = 1 To 3
                            ' Source, first target and last target must each lie in 1..Knum.
                            ' Otherwise the error is shown and control jumps to out.
                            Select Case k
                                Case 1
                                    kk = kcopy
                                Case 2
                                    kk = knew1
                                Case 3
                                    kk = knew2
                            End Select
                            If kk < 1 Or kk > Knum Then               '2004,02,19
                                MsgBox(strle, MsgBoxStyle.OkOnly, "データエラー")
                                GoTo out
                            End If
                        Next

                        '-->2004.03.02
                        If knew2 < knew1 Then
                            ' A reversed range such as 5 to 3 is an error and ends the loop.
                            MsgBox(strle, MsgBoxStyle.OkOnly, "データエラー")
                            Exit Do
                        End If

                        ' What is copied: stage 2 copies flags and values but not node numbers.
                        ' Stages 3, 5 and 6 copy the face number and values but not the element.
                        ' Stage 4 copies only the temperature, and stage 8 copies every component.
                        Select Case KStage
                            Case 2     'constant reset

                                ' Copying source 2 over rows 4 to 6 gives rows 4, 5 and 6 the
                                ' flags and values of row 2. Because the source may lie inside the
                                ' range, rows after it then take the values it was given.
                                For i = knew1 To knew2
                                    For k = 1 To Ndim
                                        JfixP(i, k) = JfixP(kcopy, k)
                                        VfixP(i, k) = VfixP(kcopy, k)
                                    Next
                                Next
                            Case 3     'constant reset

                                For i = knew1 To knew2
                                    KsurfRest(i, 2) = KsurfRest(kcopy, 2)
                                    For k = 1 To Ndim
                                        JfixS(i, k) = JfixS(kcopy, k)
                                        VfixS(i, k) = VfixS(kcopy, k)
                                    Next
                                Next
                            Case 4     'constant reset

                                For i = knew1 To knew2
                                    TempFixP(i) = TempFixP(kcopy)
                                Next
                            Case 5
                                For i = knew1 To knew2
                                    KsurfTrest(i, 2) = KsurfTrest(kcopy, 2)
                                    TempFixS(i) = TempFixS(kcopy)
                                Next
                            Case 6
                                For i = knew1 To knew2
                                    KsurfFlux(i, 2) = KsurfFlux(kcopy, 2)
                                    Pnorm(i) = Pnorm(kcopy)
                                Next
                            Case 8     'constant reset

                                For i = knew1 To knew2
                                    For k = 1 To Ndim
                                        Vinit(i, k) = Vinit(kcopy, k)
                                    Next
                                Next
                        End Select
                        ' After a successful copy the dialog asks for the next source.
                        j = 1
                    Loop
            End Select
        End If
' Every path that reaches out marks the data as changed, so Button1 stores the redisplayed grid.
out:    KdataChange = 1
        Kchange = 1
        ' Scrolls to the first target row (knew1 - 1 as a 0-based row). For stages 1 and 9, knew1
        ' is 1, so the grid opens at the top.
        Inum = knew1 - 1
        If Inum < 0 Then Inum = 0
        ' The horizontal scroll stays where it was.
        Jnum = DataGrid1.FirstDisplayedScrollingColumnIndex
        Select Case KStage
            Case 1
                PDatDisp()
            Case 2
                BDatDisp()
            Case 3
                BSDatDisp()
            Case 4
                TDatDisp()
            Case 5
                TSDatDisp()
            Case 6
                FluxDatDisp()
            Case 8
                VinitDisp()
            Case 9
                TinitDisp()
            Case 7
        End Select

    End Sub
#End Region
#Region " ファイル読み込みボタン"

    '***********************************************************
    '*   ファイル読み込みボタン
    '***********************************************************
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim strx, strg, strt As String
        Dim i, j, kthermb, mstatb, ntimeb, knum As Integer

        strx = ""
        strt = ""

        ' The dialog is offered a default name: strx as returned by FileName for Fm, with ".rep"
        ' added. With Fm empty there is no default name.
        If Fm <> "" Then
            FileName(Fm, strx)
            strt = strx & ".rep"
        Else
            strt = ""
        End If
        ' Reset before the dialog; only the FileOk handler sets it to 1, so Cancel leaves it at 0
        ' and nothing happens.
        KfileOK = 0

        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = strt

        OpenFileDialog1.ShowDialog()

        If KfileOK > 0 Then
            strt = OpenFileDialog1.FileName

            ' The file is opened and closed once so an unreadable file is reported before any
            ' parsing.
            Try
                Dim rs As New StreamReader(strt)
                rs.Close()
            Catch
                KfileOK = 0
                MsgBox("指定されたデータファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
                Exit Sub
            End Try
            ' Fills kthermb, mstatb and ntimeb. These locals start at 0, which is what remains
            ' when the file does not set them.
            CfileSpecU(strt, kthermb, mstatb, ntimeb)   '2006,09,18
            ' Initial temperatures can only come from a non-isothermal result.
            If KStage = 9 Then
                If kthermb = 0 Then
                    strx = "解析結果ファイルが非等温になっていません！"
                    MsgBox(strx, MsgBoxStyle.OkOnly, "結果ファイルエラー")
                    Exit Sub
                End If
            End If
            ' A steady result (mstatb 0) has one block, so knum 0 selects it. Since ntimeb also
            ' stays 0, CfileInputU takes its first-header path.
            If mstatb = 0 Then                        '2006,09,08
                knum = 0
            Else
                strx = "Flow3DLiq解析の時間メッシュ数は" & Str(ntimeb) & "です。"
                strx = strx & Cr
                strx = strx & "使用する時間メッシュ番号を指定してください。"
                knum = ntimeb
                ' The prompt offers ntimeb as the default. A number above ntimeb shows an error
                ' and asks again; empty input leaves.
                Do
                    i = 0
                    Try
                        strg = InputBox(strx, "メッシュ指定", CStr(knum))
                        If strg = "" Then Exit Sub
                        knum = Val(strg)
                    Catch
                        Exit Do
                    End Try
                    If knum > ntimeb Then
                        strx = "指定の計算メッシュ番号がオーバーです！"
                        MsgBox(strx, MsgBoxStyle.OkOnly, "入力エラー")
                        i = 1
                    End If
                Loop Until i <= 0
            End If

            ' kind 0 reads velocities for stage 8 and kind 1 reads temperatures for stage 9, the
            ' only stages where Button4 is visible.
            Select Case KStage
                Case 8
                    j = 0
                Case 9
                    j = 1
            End Select
            ' KfileOK is cleared by CfileInputU when the wanted block is not found, which stops
            ' here without a redisplay.
            CfileInputU(strt, j, kthermb, ntimeb, knum)      '2006,09,08
            If KfileOK = 0 Then Exit Sub

            ' Marks the data as changed and redisplays from the top. The Disp routine then lays
            ' fixed-node and fixed-face values over the loaded ones.
            KdataChange = 1
            Kchange = 1
            Inum = 0
            Jnum = 0
            Select Case KStage
                Case 8
                    VinitDisp()
                Case 9
                    TinitDisp()
            End Select
        End If
    End Sub
#End Region
#Region " サブルーチン"
    '***********************************************************
    '*   FL3DDat2.frmが読み込まれる時点で実行する手続き
    '***********************************************************
    Private Sub FL3DDat2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        ' Koption(2) starts at the element stage and Koption(3) at coordinates. Otherwise the same
        ' search as Button1 runs from stage 2.
        If Koption(2) > 0 Then
            KStage = 0                          '2004,01,15
            EDatDisp()
        ElseIf Koption(3) > 0 Then                    '2004,01,15
            KStage = 1
            PDatDisp()
        Else
            ' Starts at stage 2 and skips stages with no data using the same conditions as
            ' Button1_Click.
            KStage = 2
            i = 0                           '2002.07.26
            ' Stage 9 sets i unconditionally, so the loop always stops at 9 or 10.
            Do
                Select Case KStage

                    'restriction for pressure, velocity, concentration and thickness of liquid layer, etc.

                    Case 2
                        If NboundP = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If
                    Case 3
                        If NboundS = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'restriction for temperature

                    Case 4
                        If IncVisc = 0 Then
                            KStage = KStage + 1
                        ElseIf NBtempP = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If
                    Case 5
                        If IncVisc = 0 Then
                            KStage = KStage + 1
                        ElseIf NBtempS = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'amount of momentum flux across slanted boundary

                    Case 6
                        If Nflux = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'body acceleration component

                    Case 7
                        If KBodyForce = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'velocity initial condition

                    Case 8
                        If IncVisc = 0 Then
                            KStage = KStage + 1
                        ElseIf InitDataV = 0 Then
                            KStage = KStage + 1
                        Else
                            i = 1
                        End If

                        'temperature initial condition

                    Case 9
                        If IncVisc = 0 Then
                            KStage = KStage + 1
                        ElseIf InitDataT = 0 Then
                            KStage = KStage + 1
                        End If
                        i = 1

                End Select
            Loop Until i <> 0                   '2002.07.26

            ' KStage here is 2 to 10; the form opens on that stage's table.
            Select Case KStage

                Case 1
                    PDatDisp()
                Case 2
                    BDatDisp()
                Case 3
                    BSDatDisp()
                Case 4
                    TDatDisp()
                Case 5
                    TSDatDisp()
                Case 6
                    FluxDatDisp()
                Case 7
                    ADatDisp()
                Case 8
                    VinitDisp()
                Case 9
                    TinitDisp()
                ' No stage has data, so the user is told and the form closes at once.
                Case 10
                    MsgBox("入力データの個数が設定されていません！", MsgBoxStyle.OkOnly, "データエラー")
                    Me.Close()

            End Select
        End If

    End Sub

#End Region
#Region " KeyDownのサブ処理"
    '***********************************************************
    '*   KeyDownのサブ処理
    '***********************************************************
    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        ' Ctrl+V runs the same paste as Button6.
        If (e.Modifiers And Keys.Control) = Keys.Control AndAlso e.KeyCode = Keys.V Then
            PasteTreat()
        End If
        ' Any key, including navigation keys, marks the grid as changed, so Button1 will store it.
        KdataChange = 1
        Kchange = 1
    End Sub
#End Region

    '***********************************************************
    '*   MouseUpのサブ処理
    '***********************************************************
    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        DataGrid1.Focus()       ' Mono: a click on the grid leaves the focus on the button last used
        ' A click also counts as a change for Button1.
        KdataChange = 1
        Kchange = 1
    End Sub
#Region " コピー"

    '***********************************************************
    '*  コピーボタン
    '***********************************************************
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Puts the selected cells on the clipboard. Their text form separates cells with tabs and
        ' rows with line breaks, which PasteTreat splits again.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
    End Sub
#End Region
#Region " 貼り付け"
    '***********************************************************
    '*  貼り付けボタン
    '***********************************************************
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        ' Same path as Ctrl+V in DataGrid1_KeyDown.
        PasteTreat()
    End Sub
#End Region
#Region " 取り消し"

    '***********************************************************
    '*  取り消しボタン
    '***********************************************************
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Undo works only on the stage of the last paste; CancelTreat checks this.
        CancelTreat()
    End Sub
#End Region
#Region " FileOkのサブ処理"
    '***********************************************************
    '*   FileOkのサブ処理
    '***********************************************************
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' Raised only when the user confirms a file, so Button4 can tell a confirmed file from
        ' Cancel after ShowDialog returns.
        KfileOK = 1
    End Sub
#End Region

End Class
