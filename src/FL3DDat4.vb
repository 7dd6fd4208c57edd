''' <summary>
''' Rebuilds the current model's inlet boundary conditions from a finished steady viscous run.
''' Button1_Click checks both files, then DfileInput2U reads the earlier input file into the ...2
''' fields, and EntrancePrep merges its point and face fixes per node and picks the inlet nodes
''' whose fourth component is fixed with a positive value. CfileInput2U copies those nodes' computed
''' values from the result file, and EntranceTreat writes them into the shared
''' NboundP/NrestP/JfixP/VfixP point fixes while dropping face fixes of the same kind. The calls
''' must run in that order, since each fills arrays (NBfix, KBfix, Kapp, VfixP2) that the next one
''' indexes.
''' </summary>
Public Class FL3DDat4
    Dim Fm2, Fy2 As String '入力データファイル・結果ファイル
    Dim Npoint2, Nelem2, NboundP2, NboundS2, NBfix As Integer
    ''' <summary>
    ''' Kapp(node) gives the node's slot among the inlet nodes (0 if it is not one), and KBfix(slot)
    ''' gives the node back; EntrancePrep builds both and sizes them by NBfix.
    ''' </summary>
    Dim JfixP2(,), JfixS2(,), Kapp(), KBfix() As Integer
    Dim NNelem2(,), NrestP2(), KsurfRest2(,) As Integer
    ''' <summary>
    ''' VfixP2 holds the point fix values read by DfileInput2U until EntrancePrep has used them;
    ''' CfileInput2U then resizes it to hold result values per inlet slot.
    ''' </summary>
    Dim VfixP2(,), VfixS2(,) As Single

    ''' <summary>
    ''' Returns True only when the marker line is found and there is one line for each of the
    ''' Npoint2 nodes; an early Exit Function returns the default False. Row Kapp(node) of VfixP2
    ''' gets fields 1..NN of that node's line, so row k belongs to node KBfix(k).
    ''' </summary>
    Private Function CfileInput2U(ByVal fxx As String) As Boolean
        Dim ff As System.IO.StreamReader
        Dim aa As String, KK, II, JJ, NN As Integer
        Dim CC() As String

        ReDim VfixP2(NBfix, 5) '入口固定節点数

        ' The number of result columns copied per node depends on KindTherm; columns beyond NN are
        ' ignored.
        If KindTherm = 0 Then
            NN = 4
        Else
            NN = 5
        End If
        ff = New System.IO.StreamReader(fxx)
        '＊＊ 速度・圧力等の出力 ＊＊ まで飛ばす
        Do
            aa = ff.ReadLine
        Loop Until aa = "＊＊ 速度・圧力等の出力 ＊＊" Or aa Is Nothing
        If aa Is Nothing Then
            ff.Close()
            MsgBox("解析結果ファイルに速度・圧力等の出力がありません！", , "データエラー")
            Exit Function
        End If
        ' The line right after the marker is skipped before the node lines start.
        aa = ff.ReadLine

        For II = 1 To Npoint2 '節点データの読込み
            aa = ff.ReadLine
            If aa Is Nothing Then
                ff.Close()
                MsgBox("解析結果ファイルの節点数が足りません！", , "データエラー")
                Exit Function
            End If
            CC = aa.Split(",")
            ' Only inlet nodes are stored; field 0 of each line is not used.
            If Kapp(II) > 0 Then
                KK = Kapp(II)
                For JJ = 1 To NN
                    VfixP2(KK, JJ) = CC(JJ)
                Next
            End If
        Next
        ff.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads the earlier input file and returns True only after every header check passes; each
    ''' failed check shows a message and leaves the default False. Field 1 of each count line holds
    ''' the value, and both the element type and a nonzero analysis mode must match what this
    ''' conversion needs.
    ''' </summary>
    Private Function DfileInput2U(ByVal fxx As String) As Boolean
        Dim ff As System.IO.StreamReader
        Dim aa As String
        Dim KK, II, JJ, NMM As Integer
        Dim CC() As String
        Dim SSJ As Integer

        ff = New System.IO.StreamReader(fxx)
        aa = ""
        CC = ff.ReadLine.Split(",")
        If CC(0) <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", , "データエラー")
            ff.Close()
            Exit Function
        End If
        If CC(1) <> "Flow3DLiq" Then
            MsgBox("データファイルが違います！", , "データエラー")
            ff.Close()
            Exit Function
        End If

        CC = ff.ReadLine.Split(",") '要素種類
        KK = CC(1) '要素種類(0:20節点六面体)
        ff.ReadLine() '要素名
        If KK <> KindElem Then
            MsgBox("要素種類が異なります！", , "データエラー")
            ff.Close()
            ' Me.Close also closes this form, and Button1_Click then stops on the False result.
            Me.Close()
            Exit Function
        End If

        ' NMM and the element header text aa are set only for element type 0, the 20-node
        ' hexahedron.
        If KindElem = 0 Then
            NMM = 20  '20節点六面体要素
            aa = "要素データ (要素番号、20節点番号)"
        End If
        CC = ff.ReadLine.Split(",") '解析モード名
        If CInt(CC(1)) = 0 Then
            MsgBox("粘性なしの結果ファイルは使用できません！", , "データエラー")
            ff.Close()
            Me.Close()
            Exit Function
        End If
        CC = ff.ReadLine.Split(",")
        Npoint2 = CC(1) '節点数
        CC = ff.ReadLine.Split(",")
        Nelem2 = CC(1) '要素数
        CC = ff.ReadLine.Split(",")
        NboundP2 = CC(1) '速度・圧力固定点数
        CC = ff.ReadLine.Split(",")
        NboundS2 = CC(1) '速度・圧力固定面数

        ReDim NNelem2(Nelem2, NMM) '要素の構成節点番号

        ReDim NrestP2(NboundP2)
        ReDim JfixP2(NboundP2, 4)
        ReDim VfixP2(NboundP2, 4)
        ReDim KsurfRest2(NboundS2, 2)
        ReDim JfixS2(NboundS2, 4)
        ReDim VfixS2(NboundS2, 4)

        ' Lines are skipped until the element header. Each element then spans two lines: the first
        ' has nodes 1-10 in fields 1-10, and the second has nodes 11-20 in fields 0-9.
        Do
        Loop Until ff.ReadLine = aa
        For II = 1 To Nelem2
            CC = ff.ReadLine.Split(",")
            For JJ = 1 To 10
                NNelem2(II, JJ) = CC(JJ)
            Next
            If NMM > 10 Then
                CC = ff.ReadLine.Split(",")
                For JJ = 11 To NMM
                    NNelem2(II, JJ) = CC(JJ - 11)
                Next
            End If
        Next

        If NboundP2 > 0 Then
            Do
            Loop Until ff.ReadLine = "速度・圧力固定の節点データ"
            aa = ff.ReadLine
            For II = 1 To NboundP2
                CC = ff.ReadLine.Split(",")
                NrestP2(II) = CC(1)
                ' Each point fix line holds the node number in field 1 and one flag/value pair per
                ' component, so component 2 uses fields 4 and 5.
                For JJ = 1 To Ndim
                    SSJ = 2 * JJ
                    JfixP2(II, JJ) = CC(SSJ)
                    VfixP2(II, JJ) = CC(SSJ + 1)
                Next
            Next
        End If
        If NboundS2 > 0 Then
            Do
            Loop Until ff.ReadLine = "速度・圧力固定の面のデータ"
            aa = ff.ReadLine
            For II = 1 To NboundS2
                CC = ff.ReadLine.Split(",")
                KsurfRest2(II, 1) = CC(1)
                KsurfRest2(II, 2) = CC(2)
                ' Face lines hold the element in field 1 and the face in field 2, so the pairs
                ' shift by one: component 2 uses fields 5 and 6.
                For JJ = 1 To Ndim
                    SSJ = 2 * JJ
                    JfixS2(II, JJ) = CC(SSJ + 1)
                    VfixS2(II, JJ) = CC(SSJ + 2)
                Next
            Next
        End If
        ff.Close()
        Return True
    End Function

    Private Sub EntrancePrep()
        '入力データの節点の速度・圧力固定処理（入口）
        Dim AA(8), KK, LL, II, JJ, KapI, KapJ, KapK As Integer
        Dim DJfix(,) As Integer
        Dim DVfix(,) As Single
        Dim NNelem9 As Integer

        ReDim DJfix(Npoint2, Ndim)
        ReDim DVfix(Npoint2, Ndim)

        If KindElem = 0 Then
            NNelem9 = 8
        End If
        ' Point fixes are entered first, directly by node number.
        If NboundP2 > 0 Then
            For II = 1 To NboundP2
                KK = NrestP2(II)
                For JJ = 1 To Ndim
                    DJfix(KK, JJ) = JfixP2(II, JJ)
                    DVfix(KK, JJ) = VfixP2(II, JJ)
                Next
            Next
        End If
        If NboundS2 > 0 Then
            For II = 1 To NboundS2
                KapI = KsurfRest2(II, 1) '要素再格納番号
                KapK = KsurfRest2(II, 2) '面番号
                If KindElem = 0 Then
                    ' SurfaceSet fills AA with the face's nodes, and entries 1..8 are used below.
                    FL3DCom.SurfaceSet(KapI, KapK, AA)
                End If
                For JJ = 1 To NNelem9
                    KK = AA(JJ)
                    For LL = 1 To Ndim
                        KapJ = JfixS2(II, LL)
                        ' A positive face flag only fills a component that is still unfixed, so
                        ' point fixes and earlier faces take precedence; a negative flag always
                        ' overwrites.
                        If KapJ > 0 Then
                            If DJfix(KK, LL) = 0 Then
                                DJfix(KK, LL) = KapJ
                                DVfix(KK, LL) = VfixS2(II, LL)
                            End If
                        ElseIf KapJ < 0 Then
                            DJfix(KK, LL) = KapJ
                            DVfix(KK, LL) = VfixS2(II, LL)
                        End If
                    Next
                Next
            Next
        End If
        ' Two passes are made. The first counts the nodes whose component 4 has a positive flag
        ' and a positive value, to size the arrays; the second numbers them. Example: if only
        ' nodes 5 and 9 qualify, NBfix is 2, KBfix(1)=5, KBfix(2)=9, Kapp(5)=1, Kapp(9)=2, and
        ' every other Kapp is 0.
        KapJ = 0
        For II = 1 To Npoint2
            If DJfix(II, 4) > 0 And DVfix(II, 4) > 0 Then
                KapJ = KapJ + 1
            End If
        Next
        ReDim KBfix(KapJ)
        ReDim Kapp(Npoint2)
        NBfix = KapJ
        KapJ = 0
        For II = 1 To Npoint2
            If DJfix(II, 4) > 0 And DVfix(II, 4) > 0 Then
                KapJ = KapJ + 1
                KBfix(KapJ) = II
                Kapp(II) = KapJ
            End If
        Next
    End Sub
    Private Sub EntranceTreat()
        Dim II, JJ, KK As Integer
        Dim JadP(), KadP(,) As Integer
        Dim VadP(,) As Single
        Dim Kapa() As Integer
        Dim NNNP, NNNS As Integer
        Dim JadS(,), KadS(,) As Integer
        Dim VadS(,) As Single

        ' Kapa marks which inlet slots already have a point fix in the current model.
        ReDim Kapa(NBfix)

        If NboundP > 0 Then
            For II = 1 To NboundP
                For JJ = 1 To NBfix
                    ' A matching node gets all four components fixed to the result values; Exit
                    ' For stops at the first matching slot.
                    If NrestP(II) = KBfix(JJ) Then
                        Kapa(JJ) = 1
                        For KK = 1 To 4
                            JfixP(II, KK) = 1
                            VfixP(II, KK) = VfixP2(JJ, KK)
                        Next
                        Exit For
                    End If
                Next
            Next
        End If
        NNNP = 0
        For II = 1 To NBfix
            If Kapa(II) = 0 Then
                NNNP = NNNP + 1
            End If
        Next
        ' Unmatched inlet nodes are appended. The existing entries are copied aside, the arrays
        ' are resized larger and restored, and the new entries follow in KBfix order. Example:
        ' with NboundP 3, NBfix 5 and two matches, NNNP is 3 and NboundP becomes 6, with rows 4-6
        ' holding the three unmatched nodes.
        If NNNP > 0 Then
            NboundPb = NboundP
            ReDim JadP(NboundPb)
            ReDim KadP(NboundPb, Ndim)
            ReDim VadP(NboundPb, Ndim)
            For II = 1 To NboundPb
                JadP(II) = NrestP(II)
                For JJ = 1 To Ndim
                    KadP(II, JJ) = JfixP(II, JJ)
                    VadP(II, JJ) = VfixP(II, JJ)
                Next
            Next
            NboundP = NboundP + NNNP
            ReDim NrestP(NboundP)
            ReDim JfixP(NboundP, Ndim)
            ReDim VfixP(NboundP, Ndim)
            For II = 1 To NboundPb
                NrestP(II) = JadP(II)
                For JJ = 1 To Ndim
                    JfixP(II, JJ) = KadP(II, JJ)
                    VfixP(II, JJ) = VadP(II, JJ)
                Next
            Next
            NNNP = NboundPb
            For II = 1 To NBfix
                If Kapa(II) = 0 Then
                    NNNP = NNNP + 1
                    NrestP(NNNP) = KBfix(II)
                    For JJ = 1 To Ndim
                        JfixP(NNNP, JJ) = 1
                        VfixP(NNNP, JJ) = VfixP2(II, JJ)
                    Next
                End If
            Next
        End If
        ' Face fixes whose component 4 has a positive flag and a positive value are removed,
        ' because their nodes now carry point fixes; the rest are compacted in their original
        ' order. Example: of four faces, if the second and third qualify, NboundS becomes 2 and
        ' holds old faces 1 and 4.
        If NboundS > 0 Then
            ' Kapa is reused here as a removal mark per face.
            ReDim Kapa(NboundS)
            NNNS = 0
            For II = 1 To NboundS
                If JfixS(II, 4) > 0 And VfixS(II, 4) > 0 Then
                    NNNS = NNNS + 1
                    Kapa(II) = 1
                End If
            Next
            If NNNS > 0 Then
                NboundSb = NboundS
                ReDim JadS(NboundSb, 2)
                ReDim KadS(NboundSb, Ndim)
                ReDim VadS(NboundSb, Ndim)
                For II = 1 To NboundSb
                    For JJ = 1 To 2
                        JadS(II, JJ) = KsurfRest(II, JJ)
                    Next
                    For JJ = 1 To Ndim
                        KadS(II, JJ) = JfixS(II, JJ)
                        VadS(II, JJ) = VfixS(II, JJ)
                    Next
                Next
                NboundS = NboundS - NNNS
                ReDim KsurfRest(NboundS, 2) '速度・圧力固定の面（結果）
                ReDim JfixS(NboundS, Ndim) '速度・圧力固定の情報
                ReDim VfixS(NboundS, Ndim) '速度・圧力固定値
                NNNS = 0
                For II = 1 To NboundSb
                    If Kapa(II) = 0 Then
                        NNNS = NNNS + 1
                        For JJ = 1 To 2
                            KsurfRest(NNNS, JJ) = JadS(II, JJ)
                        Next
                        For JJ = 1 To Ndim
                            JfixS(NNNS, JJ) = KadS(II, JJ)
                            VfixS(NNNS, JJ) = VadS(II, JJ)
                        Next
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the whole conversion; any failing step exits before KdataChange is set.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '設定
        Dim ff As System.IO.StreamReader
        Dim aa As String, KK As Integer

        aa = ""
        Fm2 = TextBox1.Text
        Fy2 = TextBox2.Text

        ' Both files are opened once to check they exist. For the result file, field 1 of the
        ' fourth line is read into Mstat, and a read or parse failure also ends up in Catch.
        For KK = 1 To 2
            If KK = 1 Then
                aa = Fm2
            Else
                aa = Fy2
            End If
            Try
                '存在チェック
                ff = New System.IO.StreamReader(aa)
                If KK = 2 Then
                    aa = ff.ReadLine
                    aa = ff.ReadLine
                    aa = ff.ReadLine
                    aa = ff.ReadLine
                    Mstat = CInt(aa.Split(",")(1))
                End If
                'ファイル閉鎖
                ff.Close()
            Catch
                '例外が発生した時の処理
                If ff IsNot Nothing Then ff.Close()
                If KK = 1 Then
                    aa = "入力"
                Else
                    aa = "結果"
                End If
                aa = aa + "データファイルが開けません！"
                MsgBox(aa, , "オープンエラー")
                Exit Sub
            End Try
            If KK = 2 Then
                ' Only results with Mstat 0 or less are accepted; a positive Mstat is rejected as
                ' an unsteady run.
                If Mstat > 0 Then
                    aa = "非定常解析の結果は使用できません！"
                    MsgBox(aa, , "データエラー")
                    Exit Sub
                End If
            End If
        Next

        If Not DfileInput2U(Fm2) Then Exit Sub
        Label5.Visible = True

        ' EntrancePrep must run before CfileInput2U, which relies on the NBfix and Kapp it builds.
        EntrancePrep()
        FL3DCom.CfileIn1U(Fy2)
        If Not CfileInput2U(Fy2) Then
            Label5.Visible = False
            Exit Sub
        End If
        EntranceTreat()
        ' KdataChange is set to 1 only after the shared boundary arrays have been rewritten, and
        ' InOut is set to 1 before AnalDat6 is shown.
        KdataChange = 1
        Label5.Visible = False
        '保存
        aa = "新しい構造データをファイルへ出力しますか？"
        If MsgBox(aa, MsgBoxStyle.YesNo, "計算終了確認") = MsgBoxResult.Yes Then
            InOut = 1
            Dim XX As New AnalDat6
            XX.Show()
        End If
        Me.Close()
        Exit Sub
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '中止
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '入力ファイル
        Dim aa As String = ""
        ' KfileOK is reset before the dialog and set to 1 only by OpenFileDialog1_FileOk, so it
        ' stays 0 if the dialog is cancelled.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|" & "データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        'はじめのファイル名を指定する
        OpenFileDialog1.FileName = Fm2
        'ダイアログを表示する
        OpenFileDialog1.ShowDialog()
        '何も選択されなかった場合は、何もしない
        If KfileOK > 0 Then '操作キャンセルならゼロ
            Fm2 = OpenFileDialog1.FileName
            TextBox1.Text = Fm2
            If Fm2 <> "" Then
                ' Choosing an input file also resets the result file name to the name
                ' FL3DCom.FileName returns in aa, plus .rep.
                FL3DCom.FileName(Fm2, aa)
                Fy2 = aa + ".rep"
                TextBox2.Text = Fy2
            End If
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '解析結果ファイル
        Dim aa As String
        ' Uses the same cancel check as Button3; choosing a result file does not change the input
        ' file.
        KfileOK = 0
        aa = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        OpenFileDialog1.Filter = aa + "rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2
        If TextBox2.Text <> "" Then
            OpenFileDialog1.FileName = TextBox2.Text
        End If
        OpenFileDialog1.ShowDialog()
        '何も選択されなかった場合は、何もしない
        If KfileOK > 0 Then '操作キャンセルならゼロ
            Fy2 = OpenFileDialog1.FileName
            TextBox2.Text = Fy2
        End If
    End Sub

    Private Sub FL3DDat4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label5.Visible = False
        Dim aa As String = ""
        '入力データファイル名処理
        If Fm2 = "" Then
            Fm2 = Fm
        End If
        TextBox1.Text = Fm2
        '結果ファイル名処理
        If Fm2 <> "" And Fy2 = "" Then
            FL3DCom.FileName(Fm2, aa)
            Fy2 = aa + ".rep"
        End If
        TextBox2.Text = Fy2
    End Sub

    ''' <summary>
    ''' Sets the shared flag that the button handlers test after ShowDialog.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        '[開く]ボタンクリックでこのイベントが発行される
        FL3DCom.KfileOK = 1
    End Sub
End Class
