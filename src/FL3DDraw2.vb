' Edits the boundary-condition arrays shared through FL3DCom (node and face constraints, node and
' face temperatures, face flux) through one DataTable bound to DataGrid1. The load handler picks a
' method from IncVisc, KDrawDatMod and KmouseDset. With KDrawDatMod 0, a setCheck method first
' finds the entries at the picked element/face (KmouseElem, KmouseSurf) into Ndata and KDset, and
' a Disp method then shows them plus one blank row. Otherwise a DispS method shows a single value
' row. Button1 writes back through the matching Store or StoreS(0), Button3 removes through
' StoreS(1), and Button4 appends nodal temperatures. The Store methods rely on the row and column
' layout that the Disp methods built, so each pair must be changed together.
Imports System.Data
Imports Flow3DLiq.FL3DCom

Public Class FL3DDraw2
    Inherits System.Windows.Forms.Form
#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Count of existing entries shown in the grid, set by the setCheck methods. Because rows 0 to
    ''' Ndata-1 hold those entries, it is also the row index of the blank new-entry row.
    ''' </summary>
    Dim Ndata As Integer
    ''' <summary>
    ''' 1-based; KDset(k) is the index into the boundary arrays of the entry shown in grid row k-1.
    ''' Element 0 is unused. It is only re-dimensioned when Ndata &gt; 0.
    ''' </summary>
    Dim KDset() As Integer
    ''' <summary>
    ''' Replaced by every Disp method and read back by the Store methods by column position, not by
    ''' column name. Column offsets used in a Disp method and its Store method must therefore agree.
    ''' </summary>
    Dim Dtx As New DataTable

#End Region

    '-----------------------------------------------------------------------
    '      境界条件の入力
    '-----------------------------------------------------------------------

    '------------------------------------------------------------------
    ' 節点境界  - データ画面表示
    '------------------------------------------------------------------
    '
    Private Sub BDatDisp()
        '
        '  ****  条件設定
        '
        Dim str1, str2 As String
        ' Builds the node-constraint grid. Column 0 is the entry index, column 1 the node number,
        ' and then either one φ column (IncVisc 0) or Ndim flag/value pairs. The pair for
        ' component m starts at column 2*m; with Ndim 3 that gives U at 2,3, V at 4,5 and W at
        ' 6,7.
        Dim i, j, k, m, n As Integer
        str1 = "" : str2 = ""
        ' With IncVisc 0 a node carries only one value, kept in VfixP(n, 1). Otherwise each
        ' component has a constraint flag in JfixP and a value in VfixP.
        If IncVisc = 0 Then
            Label1.Text = "速度ポテンシャル固定の節点の入力"
            Label2.Text = "速度ポテンシャルのφ値が小さい方から大きい方へ流れます。"
        Else
            Label1.Text = "速度・圧力固定の節点の入力"
            Label2.Text = "［拘束値］0：固定しない、 1：固定する"
        End If
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        '
        '  ****  DataSetの作成
        '
        Dim TDtb As DataTable = New DataTable()
        ' MinimumCapacity is only a sizing hint; Ndata + 1 covers the existing rows plus the
        ' trailing blank row.
        TDtb.MinimumCapacity = Ndata + 1
        TDtb.Columns.Add("固定番号", GetType(String))
        TDtb.Columns.Add("節点番号", GetType(String))
        If IncVisc = 0 Then
            TDtb.Columns.Add("φ値", GetType(String))
        Else
            ' Header names are picked by m. A fourth component adds a P pair after U, V and W.
            For m = 1 To Ndim
                Select Case m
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
                TDtb.Columns.Add(str1, GetType(String))
                TDtb.Columns.Add(str2, GetType(String))
            Next
        End If
        '--- DataTableのとりあえずのrow作成 -----
        Dim TDRow As DataRow
        If Ndata > 0 Then
            For k = 1 To Ndata
                TDRow = TDtb.NewRow()
                ' Column 0 shows the array index n so the user can see which entry each row edits.
                ' Str puts a leading space before non-negative numbers (Str(5) is " 5"); Val
                ' ignores that space when the text is read back.
                n = KDset(k)
                TDRow.Item(0) = Str(n)
                TDRow.Item(1) = Str(NrestP(n))
                If IncVisc = 0 Then
                    TDRow.Item(2) = Str(VfixP(n, 1))
                Else
                    For m = 1 To Ndim
                        j = 2 * m
                        TDRow.Item(j) = Str(JfixP(n, m))
                        TDRow.Item(j + 1) = Str(VfixP(n, m))
                    Next
                End If
                TDtb.Rows.Add(TDRow)
            Next
        End If
        ' The trailing row offers index NboundP + 1 with zero node and values. BDatStore appends
        ' it only if the user enters a node number above 0. With NboundP 4 the row shows 5.
        TDRow = TDtb.NewRow()
        i = NboundP + 1
        TDRow.Item(0) = Str(i)
        TDRow.Item(1) = Str(0)
        If IncVisc = 0 Then
            TDRow.Item(2) = Str(0)
        Else
            For m = 1 To Ndim
                j = 2 * m
                TDRow.Item(j) = Str(0)
                TDRow.Item(j + 1) = Str(0)
            Next
        End If
        TDtb.Rows.Add(TDRow)
        ' Dtx keeps the table for BDatStore, which reads it back after the user edits the grid.
        Dtx = TDtb
        DataGrid1.DataSource = Dtx

    End Sub

    '------------------------------------------------------------------
    ' 節点境界  - データ画面表示（すでに設定されている場合）
    '------------------------------------------------------------------
    '
    Private Sub BDatDispS()
        '
        '  ****  条件設定
        '
        Dim str1, str2 As String
        ' Layout for KDrawDatMod not 0: one row with no index or node columns, holding only the φ
        ' value or the Ndim flag/value pairs. Pairs start at column 0 here, so component m sits at
        ' 2*(m-1), unlike BDatDisp's 2*m. BDatStoreS and BSDatStoreS both read this layout.
        Dim m As Integer
        str1 = "" : str2 = ""
        ' The delete-by-negative hint and Label4 do not apply to the single-row mode. Label1 and
        ' Label2 are set by the load handler before this method is called.
        Label3.Text = ""
        Label4.Visible = False
        '
        '  ****  DataSetの作成
        '
        Dim TDtb As DataTable = New DataTable()
        '
        TDtb.MinimumCapacity = 1
        If IncVisc = 0 Then
            TDtb.Columns.Add("φ値", GetType(String))
        Else
            For m = 1 To Ndim
                Select Case m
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
                TDtb.Columns.Add(str1, GetType(String))
                TDtb.Columns.Add(str2, GetType(String))
            Next
        End If
        '
        '  ****  DataTableのとりあえずのrow作成
        '
        Dim TDRow As DataRow
        TDRow = TDtb.NewRow()
        If IncVisc = 0 Then
            TDRow.Item(0) = Str(0)
        Else
            ' Fills Ndim*2 cells with zero; with Ndim 3 that is columns 0 to 5.
            For m = 1 To Ndim * 2
                TDRow.Item(m - 1) = Str(0)
            Next
        End If
        TDtb.Rows.Add(TDRow)
        Dtx = TDtb
        DataGrid1.DataSource = Dtx

    End Sub

    '------------------------------------------------------------------
    ' 節点境界条件 - データ変更部分の格納
    '------------------------------------------------------------------
    '
    Private Sub BDatStore()
        '
        Dim i, j, k, m, n As Integer
        '
        If Ndata > 0 Then
            ' Grid row j = k-1 maps to entry KDset(k), matching the order BDatDisp used. Val turns
            ' non-numeric text into 0 and reads a leading number from mixed text ("12a" gives 12).
            For k = 1 To Ndata
                j = k - 1 : n = KDset(k)
                NrestP(n) = Val(Dtx.Rows(j).Item(1))
                If IncVisc = 0 Then
                    VfixP(n, 1) = Val(Dtx.Rows(j).Item(2))
                Else
                    For m = 1 To Ndim
                        i = 2 * m
                        JfixP(n, m) = Val(Dtx.Rows(j).Item(i))
                        VfixP(n, m) = Val(Dtx.Rows(j).Item(i + 1))
                    Next
                End If
            Next
        End If
        '
        i = Val(Dtx.Rows(Ndata).Item(1))
        ' i comes from the blank row's node column. Only a node number above 0 appends an entry; 0
        ' or a negative number adds nothing.
        If i > 0 Then
            ' ReDim without Preserve clears an array, and Preserve cannot change the first bound
            ' of the two-dimensional JfixP and VfixP. The entries are therefore copied out, the
            ' arrays re-dimensioned one larger, and the entries copied back.
            Dim NrestPb(NboundP) As Integer
            Dim JfixPb(NboundP, Ndim) As Integer, VfixPb(NboundP, Ndim) As Single
            For k = 1 To NboundP
                NrestPb(k) = NrestP(k)
                For m = 1 To Ndim
                    JfixPb(k, m) = JfixP(k, m)
                    VfixPb(k, m) = VfixP(k, m)
                Next
            Next
            ReDim NrestP(NboundP + 1)
            ReDim JfixP(NboundP + 1, Ndim), VfixP(NboundP + 1, Ndim)
            For k = 1 To NboundP
                NrestP(k) = NrestPb(k)
                For m = 1 To Ndim
                    JfixP(k, m) = JfixPb(k, m)
                    VfixP(k, m) = VfixPb(k, m)
                Next
            Next
            ' The new entry goes to slot NboundP + 1 with values from row Ndata. For example, with
            ' NboundP 4 the blank row becomes entry 5 and NboundP becomes 5.
            NrestP(NboundP + 1) = i
            If IncVisc = 0 Then
                VfixP(NboundP + 1, 1) = Val(Dtx.Rows(Ndata).Item(2))
            Else
                For m = 1 To Ndim
                    j = 2 * m
                    JfixP(NboundP + 1, m) = Val(Dtx.Rows(Ndata).Item(j))
                    VfixP(NboundP + 1, m) = Val(Dtx.Rows(Ndata).Item(j + 1))
                Next
            End If
            ' NboundPb is kept equal to NboundP after every change to the count in these store
            ' methods.
            NboundP = NboundP + 1 : NboundPb = NboundP
        End If
        '
        '   削除データのチェックと処理
        '
        j = 0
        ' The deletion pass keeps entries whose node number is 0 or more, so any negative value,
        ' not only -1, removes an entry. It runs after the append, so it sees the new entry too.
        ' Example: NboundP 5 with entry 3 set to -1 gives j 4, and the arrays are rebuilt with the
        ' old entries 1, 2, 4 and 5 renumbered 1 to 4.
        For k = 1 To NboundP
            If NrestP(k) >= 0 Then j = j + 1
        Next
        If j < NboundP Then
            Dim NrestPb(NboundP) As Integer
            Dim JfixPb(NboundP, Ndim) As Integer, VfixPb(NboundP, Ndim) As Single
            For k = 1 To NboundP
                NrestPb(k) = NrestP(k)
                For m = 1 To Ndim
                    JfixPb(k, m) = JfixP(k, m)
                    VfixPb(k, m) = VfixP(k, m)
                Next
            Next
            ' The arrays shrink to exactly j entries. If every entry was deleted, j is 0 and only
            ' the unused index 0 remains.
            ReDim NrestP(j)
            ReDim JfixP(j, Ndim), VfixP(j, Ndim)
            j = 0
            For k = 1 To NboundP
                If NrestPb(k) >= 0 Then
                    j = j + 1
                    NrestP(j) = NrestPb(k)
                    For m = 1 To Ndim
                        JfixP(j, m) = JfixPb(k, m)
                        VfixP(j, m) = VfixPb(k, m)
                    Next
                End If
            Next
            NboundP = j : NboundPb = j
        End If

    End Sub

    '------------------------------------------------------------------
    ' 節点境界条件（すでに設定されている場合）
    '               - データ変更部分の格納
    '   kind=0: 設定 kind=1: 一括削除
    '------------------------------------------------------------------
    '
    Private Sub BDatStoreS(ByVal kind As Integer)
        '
        Dim j, k, m, n As Integer
        ' Bfix and Vfix hold the single flag/value set read from the one-row grid. With kind 0,
        ' one entry is appended for each node k whose KAppPoint(k) is above 0. With kind 1,
        ' entries whose node has KAppPoint above 0 are removed instead, and the grid is not read.
        Dim Bfix(Ndim) As Integer, Vfix(Ndim) As Single
        Dim TCFmode As Integer
        Dim NrestPb() As Integer
        Dim JfixPb(,) As Integer, VfixPb(,) As Single
        '
        If kind = 0 Then
            If IncVisc = 0 Then
                ' In potential mode only Vfix(1) is read. Bfix stays 0 and is copied into every
                ' JfixP component of the new entries.
                Vfix(1) = Val(Dtx.Rows(0).Item(0))
            Else
                For m = 1 To Ndim
                    j = 2 * (m - 1)
                    Bfix(m) = Val(Dtx.Rows(0).Item(j))
                    Vfix(m) = Val(Dtx.Rows(0).Item(j + 1))
                Next
            End If
            '
            '   新規追加個数の計算
            '
            n = NboundP
            ' The first pass only counts, so the arrays can be sized once: n = NboundP plus the
            ' number of flagged nodes.
            For k = 1 To Npoint
                If KAppPoint(k) > 0 Then n = n + 1
            Next
            ' Same copy-out, ReDim, copy-back step as in BDatStore, because the first dimension of
            ' the two-dimensional arrays changes.
            ReDim NrestPb(NboundP), JfixPb(NboundP, Ndim), VfixPb(NboundP, Ndim)
            For k = 1 To NboundP
                NrestPb(k) = NrestP(k)
                For m = 1 To Ndim
                    JfixPb(k, m) = JfixP(k, m)
                    VfixPb(k, m) = VfixP(k, m)
                Next
            Next
            ReDim NrestP(n), JfixP(n, Ndim), VfixP(n, Ndim)
            For k = 1 To NboundP
                NrestP(k) = NrestPb(k)
                For m = 1 To Ndim
                    JfixP(k, m) = JfixPb(k, m)
                    VfixP(k, m) = VfixPb(k, m)
                Next
            Next
            '
            '   新規追加処理
            '
            n = NboundP
            ' The second pass repeats the same test in the same order, so n ends at the count used
            ' for sizing. New entries receive node numbers in ascending k.
            For k = 1 To Npoint
                If KAppPoint(k) > 0 Then
                    n = n + 1
                    NrestP(n) = k
                    For m = 1 To Ndim
                        JfixP(n, m) = Bfix(m) : VfixP(n, m) = Vfix(m)
                    Next
                End If
            Next
            ' The appended entries may repeat nodes already present, and BDatDupCheck is called on
            ' the result. TCFmode is not assigned in this method, so it is passed with its default
            ' 0.
            NboundP = n : NboundPb = n
            '
            '   重複チェックと処理、配列サイズの縮小
            '
            BDatDupCheck(TCFmode)
            ' Exit Sub keeps the kind 0 path from falling into the removal code below.
            Exit Sub
        End If
        '
        '   境界重複の場合の削除処理
        '
        For k = 1 To Npoint
            ' An entry is removed by setting its node number to 0 wherever that node is flagged.
            ' Every matching entry is cleared, including duplicates.
            If KAppPoint(k) > 0 Then
                For j = 1 To NboundP
                    If k = NrestP(j) Then NrestP(j) = 0
                Next
            End If
        Next
        ' Compaction happens in place: n never passes k, so no entry is overwritten before it is
        ' read. Only node numbers above 0 survive, unlike the >= 0 rule in BDatStore. The arrays
        ' are not shrunk. Example: nodes 7, 9, 12 with node 9 flagged leave 7 and 12 in slots 1
        ' and 2, NboundP 2, and slot 3 still holding 12.
        n = 0
        For k = 1 To NboundP
            If NrestP(k) > 0 Then
                n = n + 1
                NrestP(n) = NrestP(k)
                For m = 1 To Ndim
                    JfixP(n, m) = JfixP(k, m) : VfixP(n, m) = VfixP(k, m)
                Next
            End If
        Next
        NboundP = n : NboundPb = n
        '
    End Sub

    '------------------------------------------------------------------
    ' 節点境界  - データの対象の設定
    '------------------------------------------------------------------
    '
    Private Sub BsetCheck()
        '
        Dim NPmd As Integer
        ' Finds node-constraint entries whose node matches one of KsurfPoint(1..NPmd), as
        ' KsurfPoint stands after SurfaceSet is called with the picked element and face. It uses
        ' two passes, one to count for sizing KDset and one to record indices. Exit For stops at
        ' the first matching slot, so an entry is counted once even if its node appears in several
        ' slots.
        Dim k, m, n As Integer
        '
        '  ****  データ選択要素の境界有無チェック
        '
        If KindElem = 0 Then
            ' Only the first NPmd slots of KsurfPoint are compared. For other KindElem NPmd stays
            ' 0, so no entry matches and Ndata is 0.
            NPmd = 8
            Call SurfaceSet(KmouseElem, KmouseSurf, KsurfPoint)
        End If
        '
        '  ****  設定データタイプの節点十全点数カウント
        '
        n = 0
        If NboundP > 0 Then
            For k = 1 To NboundP
                For m = 1 To NPmd
                    If KsurfPoint(m) = NrestP(k) Then
                        n = n + 1 : Exit For
                    End If
                Next
            Next
        End If
        ' When Ndata is 0, KDset keeps its old contents. BDatDisp and BDatStore only read KDset
        ' when Ndata > 0.
        Ndata = n
        If Ndata > 0 Then
            ReDim KDset(Ndata)
            n = 0
            For k = 1 To NboundP
                For m = 1 To NPmd
                    If KsurfPoint(m) = NrestP(k) Then
                        ' KDset ends in ascending entry order. Example: NboundP 6 with entries 2
                        ' and 5 matching gives Ndata 2, KDset(1) = 2 and KDset(2) = 5, shown in
                        ' grid rows 0 and 1.
                        n = n + 1 : KDset(n) = k : Exit For
                    End If
                Next
            Next
        End If

    End Sub

    '------------------------------------------------------------------
    ' 面境界  - データ画面表示
    '------------------------------------------------------------------
    '
    Private Sub BSDatDisp()
        '
        '  ****  条件設定
        '
        Dim str0, str1, str2 As String
        ' Face version of BDatDisp. The columns are index, element number, face number, and then φ
        ' at column 3 or Ndim flag/value pairs. The extra face column shifts each pair to 2*m+1,
        ' so U is at 3,4 and V at 5,6.
        Dim i, j, k, m, n As Integer
        str1 = "" : str2 = ""

        If IncVisc = 0 Then
            Label1.Text = "速度ポテンシャル固定の面の入力"
            Label2.Text = "速度ポテンシャルのφ値が小さい方から大きい方へ流れます。"
        Else
            Label1.Text = "速度・圧力固定の面の入力"
            ' The label lists -1 as an allowed constraint value for faces. It is stored unchanged
            ' in JfixS like 0 and 1.
            str0 = "［拘束値］0：固定しない、 1：固定する、-1：固定する"
            Label2.Text = str0 + "（強制非壁面、速度固定のみ）"
        End If
        Label3.Text = "要素番号に-1を入力すると、その行を削除・前詰めします。"
        '
        '  ****  DataSetの作成
        '
        Dim TDtb As DataTable = New DataTable()
        TDtb.MinimumCapacity = Ndata + 1
        TDtb.Columns.Add("固定番号", GetType(String))
        TDtb.Columns.Add("要素番号", GetType(String))
        TDtb.Columns.Add("面番号", GetType(String))
        If IncVisc = 0 Then
            TDtb.Columns.Add("φ値", GetType(String))
        Else
            For m = 1 To Ndim
                Select Case m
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
                TDtb.Columns.Add(str1, GetType(String))
                TDtb.Columns.Add(str2, GetType(String))
            Next
        End If
        '--- DataTableのとりあえずのrow作成 -----
        Dim TDRow As DataRow
        If Ndata > 0 Then
            For k = 1 To Ndata
                TDRow = TDtb.NewRow()
                ' KsurfRest(n, 1) holds the element number and KsurfRest(n, 2) the face number of
                ' entry n.
                n = KDset(k)
                TDRow.Item(0) = Str(n)
                TDRow.Item(1) = Str(KsurfRest(n, 1))
                TDRow.Item(2) = Str(KsurfRest(n, 2))
                If IncVisc = 0 Then
                    TDRow.Item(3) = Str(VfixS(n, 1))
                Else
                    For m = 1 To Ndim
                        j = 2 * m + 1
                        TDRow.Item(j) = Str(JfixS(n, m))
                        TDRow.Item(j + 1) = Str(VfixS(n, m))
                    Next
                End If
                TDtb.Rows.Add(TDRow)
            Next
        End If
        TDRow = TDtb.NewRow()
        ' The blank row offers index NboundS + 1. BSDatStore appends it only when its element
        ' number is above 0.
        i = NboundS + 1
        TDRow.Item(0) = Str(i)
        TDRow.Item(1) = Str(0)
        TDRow.Item(2) = Str(0)
        If IncVisc = 0 Then
            TDRow.Item(3) = Str(0)
        Else
            For m = 1 To Ndim
                j = 2 * m + 1
                TDRow.Item(j) = Str(0)
                TDRow.Item(j + 1) = Str(0)
            Next
        End If
        TDtb.Rows.Add(TDRow)
        Dtx = TDtb
        DataGrid1.DataSource = Dtx

    End Sub

    '------------------------------------------------------------------
    ' 面境界条件 - データ変更部分の格納
    '------------------------------------------------------------------
    '
    Private Sub BSDatStore()
        '
        Dim i, j, k, m, n As Integer
        '
        If Ndata > 0 Then
            ' Writes the grid rows back to entries KDset(k), using the same 2*m+1 column offsets
            ' as BSDatDisp.
            For k = 1 To Ndata
                j = k - 1 : n = KDset(k)
                KsurfRest(n, 1) = Val(Dtx.Rows(j).Item(1))
                KsurfRest(n, 2) = Val(Dtx.Rows(j).Item(2))
                If IncVisc = 0 Then
                    VfixS(n, 1) = Val(Dtx.Rows(j).Item(3))
                Else
                    For m = 1 To Ndim
                        i = 2 * m + 1
                        JfixS(n, m) = Val(Dtx.Rows(j).Item(i))
                        VfixS(n, m) = Val(Dtx.Rows(j).Item(i + 1))
                    Next
                End If
            Next
        End If
        '
        i = Val(Dtx.Rows(Ndata).Item(1))
        ' A new face entry is appended when the element number is above 0. The face number is
        ' taken as entered, even if it is 0.
        If i > 0 Then
            Dim KsurfRestb(,) As Integer
            Dim JfixSb(,) As Integer, VfixSb(,) As Single
            ' Both bounds of KsurfRest, JfixS and VfixS are re-dimensioned, so the entries are
            ' copied out and back as in the node case.
            ReDim KsurfRestb(NboundS, 2)
            ReDim JfixSb(NboundS, Ndim), VfixSb(NboundS, Ndim)
            For k = 1 To NboundS
                KsurfRestb(k, 1) = KsurfRest(k, 1)
                KsurfRestb(k, 2) = KsurfRest(k, 2)
                For m = 1 To Ndim
                    JfixSb(k, m) = JfixS(k, m)
                    VfixSb(k, m) = VfixS(k, m)
                Next
            Next
            j = NboundS + 1
            ReDim KsurfRest(j, 2)
            ReDim JfixS(j, Ndim), VfixS(j, Ndim)
            For k = 1 To NboundS
                KsurfRest(k, 1) = KsurfRestb(k, 1)
                KsurfRest(k, 2) = KsurfRestb(k, 2)
                For m = 1 To Ndim
                    JfixS(k, m) = JfixSb(k, m)
                    VfixS(k, m) = VfixSb(k, m)
                Next
            Next
            KsurfRest(j, 1) = i
            KsurfRest(j, 2) = Val(Dtx.Rows(Ndata).Item(2))
            If IncVisc = 0 Then
                VfixS(j, 1) = Val(Dtx.Rows(Ndata).Item(3))
            Else
                For m = 1 To Ndim
                    i = 2 * m + 1
                    JfixS(j, m) = Val(Dtx.Rows(Ndata).Item(i))
                    VfixS(j, m) = Val(Dtx.Rows(Ndata).Item(i + 1))
                Next
            End If
            ' The new entry gets index j = NboundS + 1. For example, with NboundS 3 it becomes
            ' entry 4.
            NboundS = j : NboundSb = j
        End If
        '
        '   削除データのチェックと処理
        '
        j = 0
        ' Only the element number decides deletion: an entry with a negative element is dropped,
        ' whatever its face number.
        For k = 1 To NboundS
            If KsurfRest(k, 1) >= 0 Then j = j + 1
        Next
        If j < NboundS Then
            Dim KsurfRestb(,) As Integer
            Dim JfixSb(,) As Integer, VfixSb(,) As Single
            ReDim KsurfRestb(NboundS, 2)
            ReDim JfixSb(NboundS, Ndim), VfixSb(NboundS, Ndim)
            For k = 1 To NboundS
                KsurfRestb(k, 1) = KsurfRest(k, 1)
                KsurfRestb(k, 2) = KsurfRest(k, 2)
                For m = 1 To Ndim
                    JfixSb(k, m) = JfixS(k, m)
                    VfixSb(k, m) = VfixS(k, m)
                Next
            Next
            ' The arrays are rebuilt at size j, holding the kept entries in their old order. For
            ' example, of 4 entries with entry 2 negative, old 1, 3 and 4 become 1, 2 and 3.
            ReDim KsurfRest(j, 2)
            ReDim JfixS(j, Ndim), VfixS(j, Ndim)
            j = 0
            For k = 1 To NboundS
                If KsurfRestb(k, 1) >= 0 Then
                    j = j + 1
                    KsurfRest(j, 1) = KsurfRestb(k, 1)
                    KsurfRest(j, 2) = KsurfRestb(k, 2)
                    For m = 1 To Ndim
                        JfixS(j, m) = JfixSb(k, m)
                        VfixS(j, m) = VfixSb(k, m)
                    Next
                End If
            Next
            NboundS = j : NboundSb = j
        End If

    End Sub

    '------------------------------------------------------------------
    ' 面境界条件（すでに設定されている場合）
    '               - データ変更部分の格納
    '   kind=0: 設定 kind=1: 一括削除
    '------------------------------------------------------------------
    '
    Private Sub BSDatStoreS(ByVal kind As Integer)
        '
        Dim j, k, m, n As Integer
        ' Face variant of BDatStoreS. Sides are flagged by KAppSide(k, j) for element k from 1 to
        ' Nelem and side j from 1 to NsidePmd.
        Dim Bfix(Ndim) As Integer, Vfix(Ndim) As Single
        Dim TCFmode, NsidePmd, n1, n2 As Integer
        Dim KsurfRestb(,) As Integer
        Dim JfixSb(,) As Integer, VfixSb(,) As Single
        '
        If KindElem = 0 Then NsidePmd = 6
        '
        If kind = 0 Then
            ' NsidePmd is set only for KindElem 0. For other KindElem it stays 0, the side loops
            ' do not run, kind 0 appends nothing, and kind 1 only compacts.
            If IncVisc = 0 Then
                ' The value row uses the same layout as BDatDispS, with the pair for component m
                ' at column 2*(m-1). The load handler reuses BDatDispS for faces for that reason.
                Vfix(1) = Val(Dtx.Rows(0).Item(0))
            Else
                For m = 1 To Ndim
                    j = 2 * (m - 1)
                    Bfix(m) = Val(Dtx.Rows(0).Item(j))
                    Vfix(m) = Val(Dtx.Rows(0).Item(j + 1))
                Next
            End If
            '
            '   新規追加個数の計算
            '
            n = NboundS
            ' This pass counts the flagged sides so the arrays can be sized in one step.
            For k = 1 To Nelem
                For j = 1 To NsidePmd
                    If KAppSide(k, j) > 0 Then n = n + 1
                Next
            Next
            ReDim KsurfRestb(NboundS, 2), JfixSb(NboundS, Ndim), VfixSb(NboundS, Ndim)
            For k = 1 To NboundS
                KsurfRestb(k, 1) = KsurfRest(k, 1)
                KsurfRestb(k, 2) = KsurfRest(k, 2)
                For m = 1 To Ndim
                    JfixSb(k, m) = JfixS(k, m)
                    VfixSb(k, m) = VfixS(k, m)
                Next
            Next
            ReDim KsurfRest(n, 2), JfixS(n, Ndim), VfixS(n, Ndim)
            For k = 1 To NboundS
                KsurfRest(k, 1) = KsurfRestb(k, 1)
                KsurfRest(k, 2) = KsurfRestb(k, 2)
                For m = 1 To Ndim
                    JfixS(k, m) = JfixSb(k, m)
                    VfixS(k, m) = VfixSb(k, m)
                Next
            Next
            '
            '   新規追加処理
            '
            n = NboundS
            ' New entries are added element by element and then side by side, each getting element
            ' k, side j and the same Bfix/Vfix values.
            For k = 1 To Nelem
                For j = 1 To NsidePmd
                    If KAppSide(k, j) > 0 Then
                        n = n + 1
                        KsurfRest(n, 1) = k : KsurfRest(n, 2) = j
                        For m = 1 To Ndim
                            JfixS(n, m) = Bfix(m) : VfixS(n, m) = Vfix(m)
                        Next
                    End If
                Next
            Next
            ' BSDatDupCheck then runs on the enlarged list, with TCFmode left at its default 0.
            NboundS = n : NboundSb = n
            '
            '   重複チェックと処理、配列サイズの縮小
            '
            BSDatDupCheck(TCFmode)
            Exit Sub
        End If
        '
        '   境界重複の場合の削除処理
        '
        For k = 1 To Nelem
            For j = 1 To NsidePmd
                ' An entry is cleared only when both its element and its side match a flagged
                ' side. Another face of the same element keeps its entry.
                If KAppSide(k, j) > 0 Then
                    For n = 1 To NboundS
                        n1 = KsurfRest(n, 1) : n2 = KsurfRest(n, 2)
                        If k = n1 And j = n2 Then KsurfRest(n, 1) = 0
                    Next
                End If
            Next
        Next
        ' In-place compaction keeps element numbers above 0. Slots past the new NboundS keep stale
        ' data because the arrays are not shrunk.
        n = 0
        For k = 1 To NboundS
            If KsurfRest(k, 1) > 0 Then
                n = n + 1
                KsurfRest(n, 1) = KsurfRest(k, 1) : KsurfRest(n, 2) = KsurfRest(k, 2)
                For m = 1 To Ndim
                    JfixS(n, m) = JfixS(k, m) : VfixS(n, m) = VfixS(k, m)
                Next
            End If
        Next
        NboundS = n : NboundSb = n

    End Sub

    '------------------------------------------------------------------
    ' 面境界 - データの対象の設定
    '------------------------------------------------------------------
    '
    Private Sub BSsetCheck()
        '
        Dim k, kk, n As Integer
        '
        '  ****  設定データタイプの節点十全点数カウント
        '
        n = 0
        ' Returns at most one entry: the first whose element and face both equal the picked
        ' KmouseElem and KmouseSurf. Exit For stops there, so a later duplicate of the same face
        ' is not shown. Ndata ends as 0 or 1.
        If NboundS > 0 Then
            For k = 1 To NboundS
                If KsurfRest(k, 1) = KmouseElem And KsurfRest(k, 2) = KmouseSurf Then
                    n = 1 : kk = k : Exit For
                End If
            Next
        End If
        Ndata = n
        If Ndata > 0 Then
            ReDim KDset(Ndata)
            ' kk is read only when a match set n to 1, so it is assigned whenever it is used.
            KDset(1) = kk
        End If

    End Sub

    '-----------------------------------------------------------------------
    '     対流境界の入力
    '-----------------------------------------------------------------------

    '------------------------------------------------------------------
    ' 対流境界  - データ画面表示
    '------------------------------------------------------------------
    '
    Private Sub FluxDatDisp()
        '
        '  ****  条件設定
        '
        Dim str1 As String
        ' Flux grid layout: index, element, face, and value (Pnorm) in column 3. IncVisc changes
        ' only the labels and the header of column 3; both cases store into KsurfFlux and Pnorm.
        Dim i, j, m, n As Integer
        If IncVisc = 0 Then
            Label1.Text = "面垂直流境界の入力"
            Label2.Text = "［流速］面垂直方向（流出が正）"
        Else
            Label1.Text = "熱流束境界の入力"
            Label2.Text = "熱流束は、単位面積当たりの垂直方向（流出が正）の値を入力してください。"
        End If
        '
        '  ****  DataSetの作成
        '
        Dim TDtb As DataTable = New DataTable()
        TDtb.MinimumCapacity = Ndata + 1
        TDtb.Columns.Add("番号", GetType(String))
        TDtb.Columns.Add("要素番号", GetType(String))
        TDtb.Columns.Add("面番号", GetType(String))
        If IncVisc = 0 Then
            TDtb.Columns.Add("流速", GetType(String))
        Else
            TDtb.Columns.Add("熱流束", GetType(String))
        End If
        '
        '  ****  DataTableのとりあえずのrow作成
        '
        Dim TDRow As DataRow
        If Ndata > 0 Then
            For m = 1 To Ndata
                n = KDset(m)
                TDRow = TDtb.NewRow()
                ' Column 0 gets the entry index, and columns 1 and 2 get KsurfFlux(n, 1) and
                ' KsurfFlux(n, 2), the element and the face.
                For j = 0 To 2
                    If j = 0 Then
                        str1 = Str(n)
                    Else
                        str1 = Str(KsurfFlux(n, j))
                    End If
                    TDRow.Item(j) = str1
                Next
                TDRow.Item(3) = Str(Pnorm(n))
                TDtb.Rows.Add(TDRow)
            Next
        End If
        TDRow = TDtb.NewRow()
        ' The blank row offers index Nflux + 1. FluxDatStore appends it only when its element
        ' number is above 0.
        i = Nflux + 1
        TDRow.Item(0) = Str(i)
        TDRow.Item(1) = Str(0)
        TDRow.Item(2) = Str(0)
        TDRow.Item(3) = Str(0)
        TDtb.Rows.Add(TDRow)
        Dtx = TDtb
        DataGrid1.DataSource = Dtx

    End Sub

    '------------------------------------------------------------------
    ' 対流境界  - データ画面表示
    '------------------------------------------------------------------
    '
    Private Sub FluxDatDispS()
        '
        '  ****  条件設定
        '
        If IncVisc = 0 Then
            ' Single-column table whose row 0 value is read by FluxDatStoreS(0) as the value for
            ' every flagged side. Unlike BDatDispS, this method sets its own labels.
            Label1.Text = "面垂直流境界の入力"
            Label2.Text = "［流速］面垂直方向（流出が正）"
        Else
            Label1.Text = "熱流束境界の入力"
            Label2.Text = "熱流束は、単位面積当たりの垂直方向（流出が正）の値を入力してください。"
        End If
        Label3.Text = ""
        Label4.Visible = False
        '
        '  ****  DataSetの作成
        '
        Dim TDtb As DataTable = New DataTable()
        TDtb.MinimumCapacity = 1
        If IncVisc = 0 Then
            TDtb.Columns.Add("流速", GetType(String))
        Else
            TDtb.Columns.Add("熱流束", GetType(String))
        End If
        '
        '  ****  DataTableのとりあえずのrow作成
        '
        Dim TDRow As DataRow
        TDRow = TDtb.NewRow()
        TDRow.Item(0) = Str(0)
        TDtb.Rows.Add(TDRow)
        Dtx = TDtb
        DataGrid1.DataSource = Dtx

    End Sub

    '------------------------------------------------------------------
    ' 流束境界 - データ変更部分の格納
    '------------------------------------------------------------------
    '
    Private Sub FluxDatStore()
        '
        Dim j, k, m, n As Integer
        ' Nwork holds the entry count while the arrays are re-dimensioned. NrestD counts the
        ' entries kept in the deletion pass.
        Dim Nwork As Integer
        Dim NrestD As Integer
        '
        If Ndata > 0 Then
            ' Grid row m-1 is written back to entry KDset(m): element and face from columns 1 and
            ' 2, and Pnorm from column 3.
            For m = 1 To Ndata
                n = m - 1 : k = KDset(m)
                For j = 1 To 2
                    KsurfFlux(k, j) = Val(Dtx.Rows(n).Item(j))
                Next
                If KsurfFlux(k, 1) >= 0 Then NrestD = NrestD + 1
                Pnorm(k) = Val(Dtx.Rows(n).Item(3))
            Next
        End If
        '
        k = Val(Dtx.Rows(Ndata).Item(1))
        ' A new flux entry is appended when the blank row's element is above 0. Its face and value
        ' are taken from columns 2 and 3 of row Ndata.
        If k > 0 Then
            Dim Ksurfb(,) As Integer
            Dim Pnormb() As Single
            Nwork = Nflux
            ' The same copy-out, ReDim, copy-back step is used because the first bound of
            ' KsurfFlux changes.
            ReDim Ksurfb(Nwork, 2), Pnormb(Nwork)
            For m = 1 To Nwork
                For j = 1 To 2
                    Ksurfb(m, j) = KsurfFlux(m, j)
                Next
                Pnormb(m) = Pnorm(m)
            Next
            Nwork = Nflux + 1
            ReDim KsurfFlux(Nwork, 2), Pnorm(Nwork)
            For m = 1 To Nflux
                For j = 1 To 2
                    KsurfFlux(m, j) = Ksurfb(m, j)
                Next
                Pnorm(m) = Pnormb(m)
            Next
            KsurfFlux(Nwork, 1) = k : KsurfFlux(Nwork, 2) = Val(Dtx.Rows(Ndata).Item(2))
            Pnorm(Nwork) = Val(Dtx.Rows(Ndata).Item(3))
            ' With Nflux 2 and a valid blank row, entry 3 is added and Nflux and Nfluxb both
            ' become 3.
            Nflux = Nwork : Nfluxb = Nwork
        End If
        '
        '   削除データのチェックと処理
        '
        NrestD = 0
        ' Entries with a negative element number are dropped; an element number of 0 is kept.
        For m = 1 To Nflux
            If KsurfFlux(m, 1) >= 0 Then NrestD = NrestD + 1
        Next
        If NrestD < Nflux Then
            Dim Ksurfb(,) As Integer
            Dim Pnormb() As Single
            Nwork = Nflux
            ReDim Ksurfb(Nwork, 2), Pnormb(Nwork)
            For m = 1 To Nwork
                For j = 1 To 2
                    Ksurfb(m, j) = KsurfFlux(m, j)
                Next
                Pnormb(m) = Pnorm(m)
            Next
            ' The arrays shrink to NrestD. For example, 5 entries with entry 1 negative leave old
            ' entries 2 to 5 as 1 to 4.
            ReDim KsurfFlux(NrestD, 2), Pnorm(NrestD)
            NrestD = 0
            For m = 1 To Nwork
                If Ksurfb(m, 1) >= 0 Then
                    NrestD = NrestD + 1
                    For j = 1 To 2
                        KsurfFlux(NrestD, j) = Ksurfb(m, j)
                    Next
                    Pnorm(NrestD) = Pnormb(m)
                End If
            Next
            Nflux = NrestD : Nfluxb = NrestD
        End If
        '
    End Sub

    '------------------------------------------------------------------
    ' 流量境界（すでに設定されている場合）
    '               - データ変更部分の格納
    '   kind=0: 設定 kind=1: 一括削除
    '------------------------------------------------------------------
    '
    Private Sub FluxDatStoreS(ByVal kind As Integer)
        '
        Dim j, k, m, n As Integer
        ' Pset is the single value applied to every flagged side. n1 is later passed to
        ' FDatDupCheck; on the kind 0 path it is not assigned, so it holds 0.
        Dim NsidePmd, n1, n2 As Integer
        Dim Pset As Single
        '
        If KindElem = 0 Then NsidePmd = 6
        '
        If kind = 0 Then
            ' Row 0, column 0 is the only cell FluxDatDispS creates.
            Pset = Val(Dtx.Rows(0).Item(0))
            '
            '   新規追加個数の計算
            '
            n = Nflux
            ' This pass counts the flagged sides for sizing; KsurfFlux is copied out and back
            ' around the ReDim below.
            For k = 1 To Nelem
                For j = 1 To NsidePmd
                    If KAppSide(k, j) > 0 Then n = n + 1
                Next
            Next
            Dim TKsurfb(,) As Integer
            Dim Pnormb() As Single
            ReDim TKsurfb(Nflux, 2)
            ReDim Pnormb(Nflux)
            For k = 1 To Nflux
                For m = 1 To 2
                    TKsurfb(k, m) = KsurfFlux(k, m)
                Next
                Pnormb(k) = Pnorm(k)
            Next
            ReDim KsurfFlux(n, 2), Pnorm(n)
            For k = 1 To Nflux
                For m = 1 To 2
                    KsurfFlux(k, m) = TKsurfb(k, m)
                Next
                Pnorm(k) = Pnormb(k)
            Next
            '
            '   新規追加処理
            '
            n = Nflux
            ' Entries are appended in element-then-side order, each with Pnorm set to Pset.
            For k = 1 To Nelem
                For j = 1 To NsidePmd
                    If KAppSide(k, j) > 0 Then
                        n = n + 1
                        KsurfFlux(n, 1) = k : KsurfFlux(n, 2) = j
                        Pnorm(n) = Pset
                    End If
                Next
            Next
            ' FDatDupCheck follows on the enlarged list of Nflux entries.
            Nflux = n : Nfluxb = n
            '
            '   重複チェックと処理、配列サイズの縮小
            '
            FDatDupCheck(n1)
            Exit Sub
        End If
        '
        '   境界重複の場合の削除処理
        '
        For k = 1 To Nelem
            For j = 1 To NsidePmd
                ' An entry is cleared by setting its element to 0 when both its element and its
                ' face match a flagged side.
                If KAppSide(k, j) > 0 Then
                    For n = 1 To Nflux
                        n1 = KsurfFlux(n, 1) : n2 = KsurfFlux(n, 2)
                        If k = n1 And j = n2 Then KsurfFlux(n, 1) = 0
                    Next
                End If
            Next
        Next
        ' In-place compaction keeps element numbers above 0. The arrays keep their old size beyond
        ' the new Nflux.
        n = 0
        For k = 1 To Nflux
            If KsurfFlux(k, 1) > 0 Then
                n = n + 1
                KsurfFlux(n, 1) = KsurfFlux(k, 1) : KsurfFlux(n, 2) = KsurfFlux(k, 2)
                Pnorm(n) = Pnorm(k)
            End If
        Next
        Nflux = n : Nfluxb = n
        '
    End Sub

    '------------------------------------------------------------------
    ' 流束境界  - データの対象の設定
    '------------------------------------------------------------------
    '
    Private Sub FluxsetCheck()
        '
        Dim k, kk, n As Integer
        '
        '  ****  設定データタイプの節点十全点数カウント
        '
        n = 0
        ' Like BSsetCheck, this takes the first KsurfFlux entry matching the picked element and
        ' face, so Ndata is 0 or 1.
        If Nflux > 0 Then
            For k = 1 To Nflux
                If KsurfFlux(k, 1) = KmouseElem And KsurfFlux(k, 2) = KmouseSurf Then
                    n = 1 : kk = k : Exit For
                End If
            Next
        End If
        Ndata = n
        If Ndata > 0 Then
            ReDim KDset(Ndata)
            KDset(1) = kk
        End If

    End Sub


    '-----------------------------------------------------------------------
    '     温度境界の入力
    '-----------------------------------------------------------------------

    '------------------------------------------------------------------
    ' 節点温度固定境界  - データ画面表示
    '------------------------------------------------------------------
    '
    Private Sub TDatDisp()
        '
        Dim k, n As Integer
        '
        '  ****  条件設定
        '
        Label1.Text = "温度固定の節点の入力"
        ' Node temperature grid: index, node number (NTrestP) and temperature (TempFixP). It is
        ' only reached from the IncVisc-nonzero branch of the load handler.
        Label2.Text = ""
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        '
        '  ****  DataSetの作成
        '
        Dim TDtb As DataTable = New DataTable()
        TDtb.MinimumCapacity = Ndata + 1
        TDtb.Columns.Add("固定番号", GetType(String))
        TDtb.Columns.Add("節点番号", GetType(String))
        TDtb.Columns.Add("温度", GetType(String))
        '
        '  ****  DataTableのとりあえずのrow作成
        '
        Dim TDRow As DataRow
        If Ndata > 0 Then
            For k = 1 To Ndata
                TDRow = TDtb.NewRow()
                n = KDset(k)
                TDRow.Item(0) = Str(n)
                TDRow.Item(1) = Str(NTrestP(n))
                TDRow.Item(2) = Str(TempFixP(n))
                TDtb.Rows.Add(TDRow)
            Next
        End If
        TDRow = TDtb.NewRow()
        ' The blank row offers index NBtempP + 1. TDatStore appends it only when its node number
        ' is above 0.
        n = NBtempP + 1
        TDRow.Item(0) = Str(n)
        TDRow.Item(1) = Str(0)
        TDRow.Item(2) = Str(0)
        TDtb.Rows.Add(TDRow)
        Dtx = TDtb
        DataGrid1.DataSource = Dtx

    End Sub

    '------------------------------------------------------------------
    ' 節点温度固定境界  - データ画面表示（すでに設定されている場合）
    '------------------------------------------------------------------
    '
    Private Sub TDatDispS()
        '
        '  ****  条件設定
        '
        Label2.Text = ""
        ' One temperature cell at row 0, column 0, read by both TDatStoreS and TSDatStoreS. The
        ' load handler sets Label1 before calling this method.
        Label3.Text = ""
        Label4.Visible = False
        '
        '  ****  DataSetの作成
        '
        Dim TDtb As DataTable = New DataTable()
        TDtb.MinimumCapacity = 1
        TDtb.Columns.Add("温度", GetType(String))
        '
        '  ****  DataTableのとりあえずのrow作成
        '
        Dim TDRow As DataRow
        TDRow = TDtb.NewRow()
        TDRow.Item(0) = Str(0)
        TDtb.Rows.Add(TDRow)
        Dtx = TDtb
        DataGrid1.DataSource = Dtx

    End Sub

    '------------------------------------------------------------------
    ' 節点温度固定境界 - データ変更部分の格納
    '------------------------------------------------------------------
    '
    Private Sub TDatStore()
        '
        Dim j, k, m, n As Integer
        '
        If Ndata > 0 Then
            ' Grid row k-1 is written back to entry KDset(k), with the node from column 1 and the
            ' temperature from column 2.
            For k = 1 To Ndata
                j = k - 1 : n = KDset(k)
                NTrestP(n) = Val(Dtx.Rows(j).Item(1))
                TempFixP(n) = Val(Dtx.Rows(j).Item(2))
            Next
        End If
        '
        m = Val(Dtx.Rows(Ndata).Item(1))
        ' m is the node number from the blank row. Above 0 appends a new entry at NBtempP + 1 with
        ' the temperature from column 2.
        If m > 0 Then
            Dim NTrestPb() As Integer
            Dim TempFixPb() As Single
            ' One-dimensional arrays, but ReDim without Preserve still clears them, hence the copy
            ' out and back.
            ReDim NTrestPb(NBtempP), TempFixPb(NBtempP)
            For k = 1 To NBtempP
                NTrestPb(k) = NTrestP(k)
                TempFixPb(k) = TempFixP(k)
            Next
            n = NBtempP + 1
            ReDim NTrestP(n), TempFixP(n)
            For k = 1 To NBtempP
                NTrestP(k) = NTrestPb(k)
                TempFixP(k) = TempFixPb(k)
            Next
            NTrestP(n) = m : TempFixP(n) = Val(Dtx.Rows(Ndata).Item(2))
            NBtempP = n : NBtempPb = n
        End If
        '
        '   削除データのチェックと処理
        '
        j = 0
        ' Node numbers below 0 mark deletion. For example, 3 entries with entry 2 set to -1 leave
        ' old 1 and 3 as entries 1 and 2.
        For k = 1 To NBtempP
            If NTrestP(k) >= 0 Then j = j + 1
        Next
        If j < NBtempP Then
            Dim NTrestPb() As Integer
            Dim TempFixPb() As Single
            ReDim NTrestPb(NBtempP), TempFixPb(NBtempP)
            For k = 1 To NBtempP
                NTrestPb(k) = NTrestP(k)
                TempFixPb(k) = TempFixP(k)
            Next
            ReDim NTrestP(j), TempFixP(j)
            j = 0
            For k = 1 To NBtempP
                If NTrestPb(k) >= 0 Then
                    j = j + 1
                    NTrestP(j) = NTrestPb(k)
                    TempFixP(j) = TempFixPb(k)
                End If
            Next
            NBtempP = j : NBtempPb = j
        End If
        '
    End Sub

    '------------------------------------------------------------------
    ' 節点温度固定境界（すでに設定されている場合）
    '               - データ変更部分の格納
    '   kind=0: 設定 kind=1: 一括削除
    '------------------------------------------------------------------
    '
    Private Sub TDatStoreS(ByVal kind As Integer)
        '
        Dim j, k, n As Integer
        ' Node temperature variant of BDatStoreS. Temp is the one temperature given to every node
        ' whose KAppPoint is above 0 (kind 0); kind 1 removes the entries for such nodes.
        Dim TCFmode As Integer
        Dim Temp As Single
        Dim TempFixPb() As Single
        Dim NTrestPb() As Integer
        '
        If kind = 0 Then
            ' Reads the single cell laid out by TDatDispS.
            Temp = Val(Dtx.Rows(0).Item(0))
            '
            '   新規追加個数の計算
            '
            n = NBtempP
            ' This pass counts the flagged nodes so NTrestP and TempFixP are re-dimensioned once
            ' to the final size.
            For k = 1 To Npoint
                If KAppPoint(k) > 0 Then n = n + 1
            Next
            ReDim NTrestPb(NBtempP), TempFixPb(NBtempP)
            For k = 1 To NBtempP
                NTrestPb(k) = NTrestP(k)
                TempFixPb(k) = TempFixP(k)
            Next
            ReDim NTrestP(n), TempFixP(n)
            For k = 1 To NBtempP
                NTrestP(k) = NTrestPb(k)
                TempFixP(k) = TempFixPb(k)
            Next
            '
            '   新規追加処理
            '
            n = NBtempP
            For k = 1 To Npoint
                If KAppPoint(k) > 0 Then
                    n = n + 1
                    NTrestP(n) = k : TempFixP(n) = Temp
                End If
            Next
            ' After appending, TDatDupCheck runs with TCFmode at its default 0, and Exit Sub skips
            ' the removal path.
            NBtempP = n : NBtempPb = n
            '
            '   重複チェックと処理、配列サイズの縮小
            '
            TDatDupCheck(TCFmode)
            Exit Sub
        End If
        '
        '   境界重複の場合の削除処理
        '
        For k = 1 To Npoint
            ' Every entry holding a flagged node is set to node 0, which the compaction below
            ' drops.
            If KAppPoint(k) > 0 Then
                For j = 1 To NBtempP
                    If k = NTrestP(j) Then NTrestP(j) = 0
                Next
            End If
        Next
        ' In-place compaction keeps node numbers above 0. The arrays are not shrunk, so slots past
        ' NBtempP keep old values.
        n = 0
        For k = 1 To NBtempP
            If NTrestP(k) > 0 Then
                n = n + 1
                NTrestP(n) = NTrestP(k) : TempFixP(n) = TempFixP(k)
            End If
        Next
        NBtempP = n : NBtempPb = n
        '
    End Sub

    '------------------------------------------------------------------
    ' 節点温度固定境界  - データの対象の設定
    '------------------------------------------------------------------
    '
    Private Sub TsetCheck()
        '
        Dim NBPmd As Integer
        ' Same two-pass lookup as BsetCheck, applied to NTrestP. NBPmd is 8 only for KindElem 0;
        ' otherwise the inner loop never runs and Ndata ends 0.
        Dim k, m, n As Integer
        '
        '  ****  データ選択要素の境界有無チェック
        '
        If KindElem = 0 Then
            NBPmd = 8
            Call SurfaceSet(KmouseElem, KmouseSurf, KsurfPoint)
        End If
        '
        '  ****  設定データタイプの節点十全点数カウント
        '
        n = 0
        If NBtempP > 0 Then
            For k = 1 To NBtempP
                For m = 1 To NBPmd
                    If KsurfPoint(m) = NTrestP(k) Then
                        n = n + 1 : Exit For
                    End If
                Next
            Next
        End If
        '
        Ndata = n
        ' KDset lists the matching temperature entries in ascending order. For example, entries 1
        ' and 4 matching give Ndata 2 and rows 0 and 1.
        If Ndata > 0 Then
            ReDim KDset(Ndata)
            n = 0
            For k = 1 To NBtempP
                For m = 1 To NBPmd
                    If KsurfPoint(m) = NTrestP(k) Then
                        n = n + 1 : KDset(n) = k : Exit For
                    End If
                Next
            Next
        End If

    End Sub

    '------------------------------------------------------------------
    ' 面温度固定境界  - データ画面表示
    '------------------------------------------------------------------
    '
    Private Sub TSDatDisp()
        '
        Dim k, n As Integer
        '
        '  ****  条件設定
        '
        Label1.Text = "温度固定の面の入力"
        ' Face temperature grid: index, element, face (KsurfTrest) and temperature (TempFixS) in
        ' columns 0 to 3.
        Label2.Text = ""
        Label3.Text = "要素番号に-1を入力すると、その行を削除・前詰めします。"
        '
        '  ****  DataSetの作成
        '
        Dim TDtb As DataTable = New DataTable()
        TDtb.MinimumCapacity = Ndata + 1
        TDtb.Columns.Add("固定番号", GetType(String))
        TDtb.Columns.Add("要素番号", GetType(String))
        TDtb.Columns.Add("面番号", GetType(String))
        TDtb.Columns.Add("温度", GetType(String))
        '
        '  ****  DataTableのとりあえずのrow作成
        '
        Dim TDRow As DataRow
        If Ndata > 0 Then
            For k = 1 To Ndata
                TDRow = TDtb.NewRow()
                n = KDset(k)
                TDRow.Item(0) = Str(n)
                TDRow.Item(1) = Str(KsurfTrest(n, 1))
                TDRow.Item(2) = Str(KsurfTrest(n, 2))
                TDRow.Item(3) = Str(TempFixS(n))
                TDtb.Rows.Add(TDRow)
            Next
        End If
        TDRow = TDtb.NewRow()
        n = NBtempS + 1
        TDRow.Item(0) = Str(n)
        TDRow.Item(1) = Str(0)
        TDRow.Item(2) = Str(0)
        TDRow.Item(3) = Str(0)
        TDtb.Rows.Add(TDRow)
        Dtx = TDtb
        DataGrid1.DataSource = Dtx

    End Sub

    '------------------------------------------------------------------
    ' 面温度固定境界 - データ変更部分の格納
    '------------------------------------------------------------------
    '
    Private Sub TSDatStore()
        '
        Dim j, k, m, n As Integer
        '
        If Ndata > 0 Then
            ' Grid row k-1 is written back to entry KDset(k) with the same column order as
            ' TSDatDisp.
            For k = 1 To Ndata
                j = k - 1 : n = KDset(k)
                KsurfTrest(n, 1) = Val(Dtx.Rows(j).Item(1))
                KsurfTrest(n, 2) = Val(Dtx.Rows(j).Item(2))
                TempFixS(n) = Val(Dtx.Rows(j).Item(3))
            Next
        End If
        '
        k = Val(Dtx.Rows(Ndata).Item(1))
        ' A new face temperature entry is appended when the blank row's element is above 0. The
        ' face is taken as entered.
        If k > 0 Then
            Dim KsurfTb(,) As Integer
            Dim TempFixSb() As Single
            ReDim KsurfTb(NBtempS, 2), TempFixSb(NBtempS)
            For j = 1 To NBtempS
                For m = 1 To 2
                    KsurfTb(j, m) = KsurfTrest(j, m)
                Next
                TempFixSb(j) = TempFixS(j)
            Next
            n = NBtempS + 1
            ReDim KsurfTrest(n, 2), TempFixS(n)
            For j = 1 To NBtempS
                For m = 1 To 2
                    KsurfTrest(j, m) = KsurfTb(j, m)
                Next
                TempFixS(j) = TempFixSb(j)
            Next
            KsurfTrest(n, 1) = k
            KsurfTrest(n, 2) = Val(Dtx.Rows(Ndata).Item(2))
            TempFixS(n) = Val(Dtx.Rows(Ndata).Item(3))
            NBtempS = n : NBtempSb = n
        End If
        '
        '   削除データのチェックと処理
        '
        n = 0
        ' Only a negative element number deletes a face temperature entry; the arrays are rebuilt
        ' at the kept count n.
        For k = 1 To NBtempS
            If KsurfTrest(k, 1) >= 0 Then n = n + 1
        Next
        If n < NBtempS Then
            Dim KsurfTb(,) As Integer
            Dim TempFixSb() As Single
            ReDim KsurfTb(NBtempS, 2), TempFixSb(NBtempS)
            For j = 1 To NBtempS
                For m = 1 To 2
                    KsurfTb(j, m) = KsurfTrest(j, m)
                Next
                TempFixSb(j) = TempFixS(j)
            Next
            ReDim KsurfTrest(n, 2), TempFixS(n)
            n = 0
            For j = 1 To NBtempS
                If KsurfTb(j, 1) >= 0 Then
                    n = n + 1
                    For m = 1 To 2
                        KsurfTrest(n, m) = KsurfTb(j, m)
                    Next
                    TempFixS(n) = TempFixSb(j)
                End If
            Next
            NBtempS = n : NBtempSb = n
        End If
        '
    End Sub

    '------------------------------------------------------------------
    ' 面温度固定境界（すでに設定されている場合）
    '               - データ変更部分の格納
    '   kind=0: 設定 kind=1: 一括削除
    '------------------------------------------------------------------
    '
    Private Sub TSDatStoreS(ByVal kind As Integer)
        '
        Dim j, k, m, n As Integer
        ' Face temperature variant of BSDatStoreS. TSfix is the single temperature read from the
        ' one-cell grid. n1 is passed to TSDatDupCheck without being assigned, so it holds 0.
        Dim n1, n2, NsidePmd, n3 As Integer
        Dim TSfix As Single
        '
        If KindElem = 0 Then NsidePmd = 6
        '
        If kind = 0 Then
            ' Row 0, column 0 is the only cell TDatDispS creates.
            TSfix = Val(Dtx.Rows(0).Item(0))
            '
            '   新規追加個数の計算
            '
            n = NBtempS
            ' Sides are only counted when NsidePmd is set, which happens for KindElem 0.
            For k = 1 To Nelem
                For j = 1 To NsidePmd
                    If KAppSide(k, j) > 0 Then n = n + 1
                Next
            Next
            Dim KsurfTrestb(,) As Integer
            Dim TempFixSb() As Single
            ReDim KsurfTrestb(NBtempS, 2)
            ReDim TempFixSb(NBtempS)
            For k = 1 To NBtempS
                For m = 1 To 2
                    KsurfTrestb(k, m) = KsurfTrest(k, m)
                Next
                TempFixSb(k) = TempFixS(k)
            Next
            ReDim KsurfTrest(n, 2), TempFixS(n)
            For k = 1 To NBtempS
                For m = 1 To 2
                    KsurfTrest(k, m) = KsurfTrestb(k, m)
                Next
                TempFixS(k) = TempFixSb(k)
            Next
            '
            '   新規追加処理
            '
            n = NBtempS
            ' Each flagged side k, j is appended with TSfix, in element-then-side order.
            For k = 1 To Nelem
                For j = 1 To NsidePmd
                    If KAppSide(k, j) > 0 Then
                        n = n + 1
                        KsurfTrest(n, 1) = k : KsurfTrest(n, 2) = j
                        TempFixS(n) = TSfix
                    End If
                Next
            Next
            ' TSDatDupCheck follows the append; Exit Sub keeps kind 0 out of the removal path.
            NBtempS = n : NBtempSb = n
            '
            '   重複チェックと処理、配列サイズの縮小
            '
            TSDatDupCheck(n1)
            Exit Sub
        End If
        '
        '   境界重複の場合の削除処理
        '
        For k = 1 To Nelem
            For j = 1 To NsidePmd
                ' An entry is cleared by setting its element to 0 only when both element and face
                ' match the flagged side.
                If KAppSide(k, j) > 0 Then
                    For n = 1 To NBtempS
                        n2 = KsurfTrest(n, 1) : n3 = KsurfTrest(n, 2)
                        If k = n2 And j = n3 Then KsurfTrest(n, 1) = 0
                    Next
                End If
            Next
        Next
        ' Compaction keeps element numbers above 0 and leaves the arrays at their old size.
        n = 0
        For k = 1 To NBtempS
            If KsurfTrest(k, 1) > 0 Then
                n = n + 1
                KsurfTrest(n, 1) = KsurfTrest(k, 1) : KsurfTrest(n, 2) = KsurfTrest(k, 2)
                TempFixS(n) = TempFixS(k)
            End If
        Next
        NBtempS = n : NBtempSb = n
        '
    End Sub

    '------------------------------------------------------------------
    ' 面温度固定境界  - データの対象の設定
    '------------------------------------------------------------------
    '
    Private Sub TSsetCheck()
        '
        Dim k, kk, n As Integer
        '
        '  ****  設定データタイプの節点十全点数カウント
        '
        n = 0
        ' Takes the first KsurfTrest entry matching the picked element and face, so at most one
        ' row is shown.
        If NBtempS > 0 Then
            For k = 1 To NBtempS
                If KsurfTrest(k, 1) = KmouseElem And KsurfTrest(k, 2) = KmouseSurf Then
                    n = 1 : kk = k : Exit For
                End If
            Next
        End If
        Ndata = n
        If Ndata > 0 Then
            ReDim KDset(Ndata)
            KDset(1) = kk
        End If

    End Sub


    '-----------------------------------------------------------------------
    '     終了処理
    '-----------------------------------------------------------------------
    '
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        DataGrid1.EndEdit()   'Mono では編集中のセルがボタンのクリックで確定しないことがある
        ' KmouseDset numbering depends on IncVisc: with IncVisc 0, 3 is the flux case; otherwise 3
        ' and 4 are temperatures and 5 is the flux. KDrawDatMod 0 writes back the edited grid rows
        ' through the Store methods; otherwise the StoreS(0) methods apply the single row to the
        ' flagged nodes or sides.
        If IncVisc = 0 Then
            If KDrawDatMod = 0 Then
                Select Case KmouseDset
                    Case 1 : BDatStore()  '   速度固定の節点の入力
                    Case 2 : BSDatStore()  '   速度固定の面の入力
                    Case 3 : FluxDatStore()  '   流境界の入力
                End Select
            Else
                Select Case KmouseDset
                    Case 1 : BDatStoreS(0)  '   速度固定の節点の入力
                    Case 2 : BSDatStoreS(0)  '   速度固定の面の入力
                    Case 3 : FluxDatStoreS(0)  '   流境界の入力
                End Select
            End If
        Else
            If KDrawDatMod = 0 Then
                Select Case KmouseDset
                    Case 1 : BDatStore()  '   速度固定の節点の入力
                    Case 2 : BSDatStore()  '   速度固定の面の入力
                    Case 3 : TDatStore()  '   温度の節点の入力
                    Case 4 : TSDatStore()  '   温度の面の入力
                    Case 5 : FluxDatStore()  '   流境界の入力
                End Select
            Else
                Select Case KmouseDset
                    Case 1 : BDatStoreS(0)  '   速度固定の節点の入力
                    Case 2 : BSDatStoreS(0)  '   速度固定の面の入力
                    Case 3 : TDatStoreS(0)  '   温度の節点の入力
                    Case 4 : TSDatStoreS(0)  '   温度の面の入力
                    Case 5 : FluxDatStoreS(0)  '   流境界の入力
                End Select
            End If
        End If
        '
        '
        MsgBox("データ変更を終了しました。", MsgBoxStyle.OkOnly, "処理終了")
        ' KmouseDchange is set only on the paths that stored data (Button1, Button3, Button4).
        ' Button2 closes without setting it.
        KmouseDchange = 1
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without reading Dtx, so grid edits never reach the boundary arrays, and KmouseDchange
    ''' is left as it was.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        Me.Close()

    End Sub

    '-----------------------------------------------------------------------
    '     繰り返し処理
    '-----------------------------------------------------------------------
    Private Sub FL3DDraw2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        Dim str0 As String
        '
        If IncVisc = 0 Then
            ' With KDrawDatMod 0, the setCheck call must come first, because the Disp method and
            ' the later Store method read the Ndata and KDset it sets.
            If KDrawDatMod = 0 Then
                Select Case KmouseDset
                    Case 1
                        Call BsetCheck()
                        Call BDatDisp()  '   速度固定の節点の入力
                    Case 2
                        Call BSsetCheck()
                        Call BSDatDisp()  '   速度固定の面の入力
                    Case 3
                        Call FluxsetCheck()
                        Call FluxDatDisp()  '   流境界の入力
                End Select
            Else
                Select Case KmouseDset
                    Case 1
                        Label1.Text = "速度ポテンシャル固定の節点の入力"
                        Label2.Text = "速度ポテンシャルのφ値が小さい方から大きい方へ流れます。"
                        Call BDatDispS()  '   速度固定の節点の入力
                    Case 2
                        Label1.Text = "速度ポテンシャル固定の面の入力"
                        Label2.Text = "速度ポテンシャルのφ値が小さい方から大きい方へ流れます。"
                        ' The face case reuses BDatDispS: BSDatStoreS reads the same single-row
                        ' layout, with the pair for component m at 2*(m-1), or one φ cell.
                        Call BDatDispS()  '   速度固定の面の入力
                    Case 3
                        Call FluxDatDispS()  '   流境界の入力
                End Select
            End If
        Else
            If KDrawDatMod = 0 Then
                Select Case KmouseDset
                    Case 1
                        Call BsetCheck()
                        Call BDatDisp()  '   速度固定の節点の入力
                    Case 2
                        Call BSsetCheck()
                        Call BSDatDisp()  '   速度固定の面の入力
                    Case 3
                        Call TsetCheck()
                        Call TDatDisp()  '   温度の節点の入力
                    Case 4
                        Call TSsetCheck()
                        Call TSDatDisp()  '   温度の面の入力
                    Case 5
                        Call FluxsetCheck()
                        Call FluxDatDisp()  '   流境界の入力
                End Select
            Else
                Select Case KmouseDset
                    Case 1
                        Label1.Text = "速度・圧力固定の節点の入力"
                        Label2.Text = "［拘束値］0：固定しない、 1：固定する"
                        Call BDatDispS()  '   速度固定の節点の入力
                    Case 2
                        Label1.Text = "速度・圧力固定の面の入力"
                        str0 = "［拘束値］0：固定しない、 1：固定する、-1：固定する"
                        Label2.Text = str0 + "（強制非壁面、速度固定のみ）"
                        Call BDatDispS()  '   速度固定の面の入力
                    Case 3
                        Label1.Text = "温度固定の節点の入力"
                        ' Both temperature cases use TDatDispS; TDatStoreS and TSDatStoreS each
                        ' read its one cell.
                        Call TDatDispS()  '   温度の節点の入力
                    Case 4
                        Label1.Text = "温度固定の面の入力"
                        Call TDatDispS()  '   温度の面の入力
                    Case 5
                        Call FluxDatDispS()  '   流境界の入力
                End Select
            End If
        End If
        ' Button4 is offered only when editing the picked face with KmouseDset = 3, nodal
        ' temperatures, which needs viscosity (with IncVisc 0, 3 is the flux). Its handler also
        ' acts only for KmouseDset = 3.
        If KDrawDatMod = 0 And KmouseDset = 3 And IncVisc <> 0 Then
            Button4.Visible = True
            Button4.Enabled = True
        Else
            Button4.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Sets KdataChange on any mouse release over the grid, whether or not a cell value was
    ''' changed.
    ''' </summary>
    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp

        KdataChange = 1

    End Sub

    ''' <summary>
    ''' Runs the StoreS(1) removal for the current KmouseDset without reading the grid and without
    ''' checking KDrawDatMod. It uses the same KmouseDset numbering per IncVisc as Button1.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '
        If IncVisc = 0 Then
            Select Case KmouseDset
                Case 1 : BDatStoreS(1)  '   速度固定の節点の入力
                Case 2 : BSDatStoreS(1)  '   速度固定の面の入力
                Case 3 : FluxDatStoreS(1)  '   流境界の入力
            End Select
        Else
            Select Case KmouseDset
                Case 1 : BDatStoreS(1)  '   速度固定の節点の入力
                Case 2 : BSDatStoreS(1)  '   速度固定の面の入力
                Case 3 : TDatStoreS(1)  '   温度の節点の入力
                Case 4 : TSDatStoreS(1)  '   温度の面の入力
                Case 5 : FluxDatStoreS(1)  '   流境界の入力
            End Select
        End If
        '
        '
        MsgBox("データ変更を終了しました。", MsgBoxStyle.OkOnly, "処理終了")
        KmouseDchange = 1
        Me.Close()

    End Sub

    '------------------------------------------------------------------
    ' 節点温度固定境界  - 要素節点のすべてに入力したい場合の処理
    '------------------------------------------------------------------
    '
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '
        Dim k, m, n As Integer
        ' Appends one temperature entry for each m from 1 to Nadd, taking the node number from
        ' NNelem(KmouseElem, m). The temperature comes from an InputBox; an empty reply, which
        ' Cancel also returns, leaves the data unchanged and the form open. Non-numeric text
        ' becomes 0 through Val.
        Dim TCFmode As Integer
        '
        If KmouseDset = 3 Then
            Dim Temp As Single
            Dim str As String
            '
            str = InputBox("一括の温度を入力してください", "温度入力")
            If str <> "" Then
                Temp = Val(str)
                ' NTrestPb and TempFixPb hold the old entries while NTrestP and TempFixP are
                ' re-dimensioned to NBtempP + Nadd.
                Dim NstP, NTrestPb(), Nadd As Integer, TempFixPb() As Single
                ' Nadd stays 0 unless KindElem = 0. With Nadd = 0 nothing is appended, but the
                ' duplicate check still runs and the window closes.
                If KindElem = 0 Then Nadd = 20
                NstP = NBtempP
                ReDim NTrestPb(NBtempP), TempFixPb(NBtempP)
                For k = 1 To NBtempP
                    NTrestPb(k) = NTrestP(k) : TempFixPb(k) = TempFixP(k)
                Next
                NstP = NBtempP + Nadd
                ReDim NTrestP(NstP), TempFixP(NstP)
                For k = 1 To NBtempP
                    NTrestP(k) = NTrestPb(k) : TempFixP(k) = TempFixPb(k)
                Next
                NstP = NBtempP
                For m = 1 To Nadd
                    ' NstP runs from NBtempP + 1 upward, so the new entries follow the existing
                    ' ones in order of m.
                    NstP = NstP + 1 : n = NNelem(KmouseElem, m)
                    NTrestP(NstP) = n : TempFixP(NstP) = Temp
                Next
                NBtempP = NstP
                ' TDatDupCheck runs on the enlarged list before the form reports completion and
                ' closes.
                Call TDatDupCheck(TCFmode)
                MsgBox("データ変更を終了しました。", MsgBoxStyle.OkOnly, "処理終了")
                KmouseDchange = 1
                Me.Close()
            End If
        End If

    End Sub
End Class
