''' <summary>
''' Main menu form that opens the data, solver and post-processing windows. Before showing each
''' window, it sets shared variables (Kreverse, Mstat, KindPost, InOut, Fm) so the window knows
''' which job to do. On load it reads the startup folder, the option flags and the recently used
''' file list, and creates the two parameter files when the first one is missing. Entries that load,
''' compute, export or exit first call DataStoreCheck. Entries that edit an existing model check
''' instead that both element and point counts are positive. Option toggles save all flags right
''' away, and the recent-file submenu is rebuilt on popup only while KnewUFileA is set.
''' </summary>
Public Class FL3DMenu

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    '***** Form Load *****
    Private Sub FL3DMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim j As Integer

        '----- ファイル環境条件入力 -----
        DirOpen = System.Windows.Forms.Application.StartupPath
        Cr = vbCrLf

        '----- オプション入力 -----
        Ndim = 4
        ' All three options default to 1 before OptFileIn runs, so they stay on unless the option
        ' file gives other values.
        For j = 1 To 3
            Koption(j) = 1
        Next j
        OptFileIn()

        ' Only a positive flag checks its menu item; a 0 leaves the item as the designer set it.
        If Koption(1) > 0 Then Me.MenuOpt1.Checked = True
        If Koption(2) > 0 Then Me.MenuOpt2.Checked = True
        If Koption(3) > 0 Then Me.MenuOpt3.Checked = True

        '----- 最近使用したファイル入力 -----
        UseFileAIn()
        ' Fills the six recent-file items from UFileA and clears KnewUFileA, so the first popup
        ' does not rebuild them again.
        Call UFileAtreat()

        '----- AI調整用ファイル名設定／初期値設定 -----
        Fpara(1) = DirOpen + "\FL3DPara.tmp"
        ' Both parameter files live in the startup folder, so every run from the same folder
        ' shares them.
        Fpara(2) = DirOpen + "\FL3DParaT.tmp"

        ' Only the first file is tested; if it exists, both files are left as they are, even when
        ' the second one is absent.
        If System.IO.File.Exists(Fpara(1)) = False Then
            Call ParaFileInit2()
        End If
    End Sub

    '***** メニュー／計算／定常解析 *****
    Private Sub menuCal0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCal0.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        ' A Kstore of 7 from DataStoreCheck cancels the action; any other value lets it go on. The
        ' same test guards every solver and post-processing entry and the volume, file load,
        ' recent file, merge, X3D and exit entries; the inlet velocity reading (MenuVelE) has none.
        If Kstore = 7 Then Exit Sub

        ' FL3DCalc receives two flags: this entry sends Kreverse 0 with Mstat 0, MenuCal1 sends
        ' Mstat 1 and MenuCal2 sends Kreverse 1.
        Kreverse = 0
        Mstat = 0
        ' Show is modeless, so the handler returns at once and the menu stays usable while the
        ' calculation window is open.
        Dim targetform As FL3DCalc = New FL3DCalc()
        targetform.Show()
    End Sub

    '***** メニュー／計算／非定常解析 *****
    Private Sub menuCal1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCal1.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        Kreverse = 0
        ' Same as the steady entry except Mstat is 1.
        Mstat = 1
        Dim targetform As FL3DCalc = New FL3DCalc()
        targetform.Show()
    End Sub

    '***** メニュー／後処理／速度ベクトルの作図 *****
    Private Sub menuVector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuVector.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' KindPost chooses the FL3DPost job, one value per entry: 0 vector plot, 1 contour plot, 2
        ' vector slide show, 3 contour slide show, 4 rounding of results, 5 main values, 6 force
        ' on the outer region.
        KindPost = 0
        Dim targetform As FL3DPost = New FL3DPost()
        targetform.Show()
    End Sub

    '***** メニュー／後処理／等高線図の作図 *****
    Private Sub menuContour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuContour.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' Contour plotting uses the same form with KindPost 1.
        KindPost = 1
        Dim targetform As FL3DPost = New FL3DPost()
        targetform.Show()
    End Sub

    '***** メニュー／後処理／速度ベクトル図スライドショー *****
    Private Sub MenuVSlide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVSlide.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' Slide-show entries reuse FL3DPost with KindPost 2 and 3.
        KindPost = 2
        Dim targetform As FL3DPost = New FL3DPost()
        targetform.Show()
    End Sub

    '***** メニュー／後処理／等高線図スライドショー *****
    Private Sub MenuContSlide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuContSlide.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        KindPost = 3
        Dim targetform As FL3DPost = New FL3DPost()
        targetform.Show()
    End Sub

    '***** メニュー／後処理／解析結果の端数処理 *****
    Private Sub MenuPostM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostM.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' KindPost 4 selects rounding of the result values.
        KindPost = 4
        Dim targetform As FL3DPost = New FL3DPost()
        targetform.Show()
    End Sub

    '***** メニュー／後処理／解析結果の主要値表示 *****
    Private Sub MenuPostKD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostKD.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' KindPost 5 selects the display of main result values.
        KindPost = 5
        Dim targetform As FL3DPost = New FL3DPost()
        targetform.Show()
    End Sub

    '***** メニュー／終了 *****
    Private Sub menuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuEnd.Click
        Dim Kstore As Integer

        ' After the check passes, End stops the whole process at once, without closing the other
        ' open forms one by one.
        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        End
    End Sub

    '***** 解析データ／ファイル読み込み *****
    Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' InOut 0 opens AnalDat6 for reading; MenuFile3 sets 1 for saving, and UFileAOpen uses 0
        ' with Fm already set to a path.
        InOut = 0
        Dim targetform As AnalDat6 = New AnalDat6()
        targetform.Show()
    End Sub

    '***** 解析データ／データ入力・修正 *****
    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click
        ' Opens the input and edit form with no store check or structure check, so it works on
        ' whatever model is in memory, including an empty one.
        Dim targetform As FL3DDat1 = New FL3DDat1()
        targetform.Show()
    End Sub

    '***** 解析データ／ファイルへ保存 *****
    Private Sub MenuFile3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile3.Click
        ' Saving replaces nothing in memory, so this entry skips DataStoreCheck.
        InOut = 1
        Dim targetform As AnalDat6 = New AnalDat6()
        targetform.Show()
    End Sub

    '***** 解析データ／構造の作画 *****
    Private Sub MenuFile5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile5.Click
        ' Or evaluates both counts; if either count is zero or less, the entry shows the error and
        ' stops. The move, boundary, inlet and delete entries use the same guard.
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If

        ' Elem3DPrep runs before FL3DDraw is created, so the drawing form starts from prepared
        ' element data.
        Call Elem3DPrep()
        Dim targetform As FL3DDraw = New FL3DDraw()
        targetform.Show()
    End Sub

    '***** 解析データ／構造モデルの移動 *****
    Private Sub MenuFile6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile6.Click
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If

        ' Moving the model edits it in place, so only the structure guard applies.
        Dim targetform As AnalDat8 = New AnalDat8()
        targetform.Show()
    End Sub

    '***** 解析データ／構造の合成 *****
    Private Sub MenuFile7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile7.Click
        Dim Kstore As Integer

        ' The merge reads the base and added files into the model, so it is a load as well.
        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        Dim targetform As FL3DDat9 = New FL3DDat9()
        targetform.Show()
    End Sub

    '***** 解析データ／データチェック *****
    Private Sub MenuFile8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile8.Click
        Dim Kstore As Integer

        ' Runs the data check directly with first argument 1; no form is opened.
        Call DataCheck(1, Kstore)

    End Sub

    '***** 解析データ／X3Dファイルの出力 *****
    Private Sub MenuFile9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile9.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' The X3D export window opens only after the store check passes.
        Dim targetform As X3DoutS = New X3DoutS()
        targetform.Show()
    End Sub

    '***** 解析データ／最近使用したファイル／ *****
    Private Sub UseFileA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA1.Click
        ' Each of the six handlers passes its own slot number to UFileAOpen.
        Call UFileAOpen(1)
    End Sub
    Private Sub UseFileA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA2.Click
        Call UFileAOpen(2)
    End Sub
    Private Sub UseFileA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA3.Click
        Call UFileAOpen(3)
    End Sub
    Private Sub UseFileA4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA4.Click
        Call UFileAOpen(4)
    End Sub
    Private Sub UseFileA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA5.Click
        Call UFileAOpen(5)
    End Sub
    Private Sub UseFileA6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA6.Click
        Call UFileAOpen(6)
    End Sub
    ''' <summary>
    ''' Loads recent file i the same way as MenuFile0, except Fm is preset to the stored path. Empty
    ''' slots cannot reach here, because UFileAtreat disables their items.
    ''' </summary>
    Private Sub UFileAOpen(ByVal i As Integer)
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        Fm = UFileA(i)
        InOut = 0
        Dim targetform As AnalDat6 = New AnalDat6()
        targetform.Show()
    End Sub
    ''' <summary>
    ''' Each slot with a non-empty path is enabled and labelled with its number, a colon and the
    ''' path, for example "3: " followed by UFileA(3). An empty slot is disabled and blanked so it
    ''' cannot be clicked.
    ''' </summary>
    Private Sub UFileAtreat()
        If UFileA(1) <> "" Then
            UseFileA1.Enabled = True
            UseFileA1.Text = "1: " + UFileA(1)
        Else
            UseFileA1.Enabled = False
            UseFileA1.Text = ""
        End If
        If UFileA(2) <> "" Then
            UseFileA2.Enabled = True
            UseFileA2.Text = "2: " + UFileA(2)
        Else
            UseFileA2.Enabled = False
            UseFileA2.Text = ""
        End If
        If UFileA(3) <> "" Then
            UseFileA3.Enabled = True
            UseFileA3.Text = "3: " + UFileA(3)
        Else
            UseFileA3.Enabled = False
            UseFileA3.Text = ""
        End If
        If UFileA(4) <> "" Then
            UseFileA4.Enabled = True
            UseFileA4.Text = "4: " + UFileA(4)
        Else
            UseFileA4.Enabled = False
            UseFileA4.Text = ""
        End If
        If UFileA(5) <> "" Then
            UseFileA5.Enabled = True
            UseFileA5.Text = "5: " + UFileA(5)
        Else
            UseFileA5.Enabled = False
            UseFileA5.Text = ""
        End If
        If UFileA(6) <> "" Then
            UseFileA6.Enabled = True
            UseFileA6.Text = "6: " + UFileA(6)
        Else
            UseFileA6.Enabled = False
            UseFileA6.Text = ""
        End If
        ' Marks the submenu as current; the Popup handler rebuilds it only after KnewUFileA
        ' becomes positive again.
        KnewUFileA = 0
    End Sub

    '***** 解析データ／最近使用したファイル／以下更新による各項目制御 *****
    Private Sub UseFileA_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA.Popup
        ' Rebuilds only when flagged, instead of resetting all six items every time the submenu
        ' opens.
        If KnewUFileA > 0 Then
            Call UFileAtreat()
        End If
    End Sub

    '***** メニュー／計算／体積計算 *****
    Private Sub MenuVolume_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVolume.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        Dim targetform As FL3DVol = New FL3DVol()
        targetform.Show()
    End Sub

    '***** 解析データ／各種境界面の一括設定 *****
    Private Sub MenuBoundS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBoundS.Click

        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If

        ' ReDim without Preserve discards earlier values and allocates indices 0 to 4 by 0 to 2,
        ' so FL3DDat3 starts from a fresh array each time.
        ReDim BoundSVal(4, 2)
        Dim targetform As FL3DDat3 = New FL3DDat3()
        targetform.Show()
    End Sub

    '***** オプション／バックアップファイル作成 *****
    Private Sub MenuOpt1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt1.Click
        ' Flips the check mark and copies it into Koption(1) as 0 or 1, then writes all options at
        ' once so the choice survives a restart.
        If MenuOpt1.Checked = True Then
            MenuOpt1.Checked = False
            Koption(1) = 0
        Else
            MenuOpt1.Checked = True
            Koption(1) = 1
        End If

        Call OptFileOut()
    End Sub

    '***** オプション／要素入力画面の表示 *****
    Private Sub MenuOpt2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt2.Click
        ' Same toggle for the second option flag.
        If MenuOpt2.Checked = True Then
            MenuOpt2.Checked = False
            Koption(2) = 0
        Else
            MenuOpt2.Checked = True
            Koption(2) = 1
        End If

        Call OptFileOut()
    End Sub

    '***** オプション／節点入力画面の表示 *****
    Private Sub MenuOpt3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt3.Click
        ' Same toggle for the third option flag.
        If MenuOpt3.Checked = True Then
            MenuOpt3.Checked = False
            Koption(3) = 0
        Else
            MenuOpt3.Checked = True
            Koption(3) = 1
        End If

        Call OptFileOut()
    End Sub

    '***** メニュー／計算／入口速度対応逆解析 *****
    Private Sub MenuCal2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCal2.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' The inverse analysis differs from the steady entry only by Kreverse 1; Mstat stays 0.
        Kreverse = 1
        Mstat = 0
        Dim targetform As FL3DCalc = New FL3DCalc()
        targetform.Show()
    End Sub
    '***** 解析データ／入口速度・圧力の読み込み *****
    Private Sub MenuVelE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnt.Click
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If

        ' With IncVisc 0 this entry is refused even when the structure exists.
        If IncVisc = 0 Then
            MsgBox("粘性なしでは、入口速度・圧力の読み込みはありません！", , "データエラー")
            Exit Sub
        End If
        Dim targetform As FL3DDat4 = New FL3DDat4()
        targetform.Show()
    End Sub

    '***** 後処理／外部領域への作用力計算 *****
    Private Sub MenuOutForce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOutForce.Click
        Dim Kstore As Integer

        Call DataStoreCheck(Kstore)
        If Kstore = 7 Then Exit Sub

        ' KindPost 6 selects the force calculation on the outer region in FL3DPost.
        KindPost = 6
        Dim targetform As FL3DPost = New FL3DPost()
        targetform.Show()
    End Sub

    '***** 要素の削除 *****
    Private Sub MenuFile11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile11.Click
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If

        ' Element deletion needs an existing structure, so it uses the count guard rather than
        ' DataStoreCheck.
        Dim targetform As FL3DDel1 = New FL3DDel1()
        targetform.Show()
    End Sub
    ''' <summary>
    ''' Deletes whichever of the two parameter files exist and skips missing ones, so it does not
    ''' fail when they were never created.
    ''' </summary>
    Private Sub ParaFileDelete()
        Dim i As Integer
        For i = 1 To 2
            If System.IO.File.Exists(Fpara(i)) = True Then
                System.IO.File.Delete(Fpara(i))
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Writes both files with NparaSet 0 and KAICalc 0. ParaSet is not resized here, so the set
    ''' count alone tells ParaOutS how many sets there are.
    ''' </summary>
    Private Sub ParaFileInit1()
        NparaSet = 0
        KAICalc = 0
        Call ParaOutS(Fpara(1))
        Call ParaOutS(Fpara(2))
    End Sub
    ''' <summary>
    ''' Writes seven sets of six values into each file. The first block is written to Fpara(1), then
    ''' every one of those 42 cells is overwritten before the same array is written to Fpara(2).
    ''' </summary>
    Private Sub ParaFileInit2()
        NparaSet = 0
        KAICalc = 0

        ' NparaSet is reset to 0 first and then set to 7, so 7 is the count ParaOutS sees for both
        ' files.
        NparaSet = 7
        ' ReDim allocates rows 0 to 7 and columns 0 to 6, clearing any earlier sets; the
        ' assignments below fill only rows 1 to 7 and columns 1 to 6.
        ReDim ParaSet(NparaSet, 6)

        ParaSet(1, 1) = 0.07046015
        ParaSet(1, 2) = 96
        ParaSet(1, 3) = 0.8397848
        ParaSet(1, 4) = 10
        ParaSet(1, 5) = 10
        ParaSet(1, 6) = 6.501607
        ParaSet(2, 1) = 0.04985468
        ParaSet(2, 2) = 96
        ParaSet(2, 3) = 20504.52
        ParaSet(2, 4) = 10
        ParaSet(2, 5) = 10
        ParaSet(2, 6) = 10
        ParaSet(3, 1) = 0.04368708
        ParaSet(3, 2) = 128
        ParaSet(3, 3) = 0.6430327
        ParaSet(3, 4) = 10
        ParaSet(3, 5) = 2.449205
        ParaSet(3, 6) = 7.216412
        ParaSet(4, 1) = 0.03970562
        ParaSet(4, 2) = 192
        ParaSet(4, 3) = 0.3095692
        ParaSet(4, 4) = 10
        ParaSet(4, 5) = 3.43451
        ParaSet(4, 6) = 0
        ParaSet(5, 1) = 0.01286737
        ParaSet(5, 2) = 448
        ParaSet(5, 3) = 6568.243
        ParaSet(5, 4) = 10
        ParaSet(5, 5) = 8.073767
        ParaSet(5, 6) = 10
        ParaSet(6, 1) = 0.05418054
        ParaSet(6, 2) = 128
        ParaSet(6, 3) = 10311.69
        ParaSet(6, 4) = 10
        ParaSet(6, 5) = 8.180821
        ParaSet(6, 6) = 10
        ParaSet(7, 1) = 0.02563135
        ParaSet(7, 2) = 448
        ParaSet(7, 3) = 0.09830067
        ParaSet(7, 4) = 10
        ParaSet(7, 5) = 10
        ParaSet(7, 6) = 7.150113

        ' Must come before the second block, because that block reuses the same ParaSet cells.
        Call ParaOutS(Fpara(1))

        ParaSet(1, 1) = 0.09555017
        ParaSet(1, 2) = 96
        ParaSet(1, 3) = 22799.21
        ParaSet(1, 4) = 10
        ParaSet(1, 5) = 10
        ParaSet(1, 6) = 10
        ParaSet(2, 1) = 0.02058374
        ParaSet(2, 2) = 128
        ParaSet(2, 3) = 11703.98
        ParaSet(2, 4) = 10
        ParaSet(2, 5) = 8.092634
        ParaSet(2, 6) = 10
        ParaSet(3, 1) = 0.06217877
        ParaSet(3, 2) = 448
        ParaSet(3, 3) = 0.09961066
        ParaSet(3, 4) = 10
        ParaSet(3, 5) = 10
        ParaSet(3, 6) = 7.078707
        ParaSet(4, 1) = 0.0205456
        ParaSet(4, 2) = 96
        ParaSet(4, 3) = 0.8449621
        ParaSet(4, 4) = 10
        ParaSet(4, 5) = 10
        ParaSet(4, 6) = 6.512835
        ParaSet(5, 1) = 0.01244165
        ParaSet(5, 2) = 128
        ParaSet(5, 3) = 0.6541911
        ParaSet(5, 4) = 10
        ParaSet(5, 5) = 3.954469
        ParaSet(5, 6) = 7.173465
        ParaSet(6, 1) = 0.09994776
        ParaSet(6, 2) = 192
        ParaSet(6, 3) = 0.3152369
        ParaSet(6, 4) = 10
        ParaSet(6, 5) = 6.018537
        ParaSet(6, 6) = 0
        ParaSet(7, 1) = 0.09724085
        ParaSet(7, 2) = 448
        ParaSet(7, 3) = 1897.941
        ParaSet(7, 4) = 10
        ParaSet(7, 5) = 8.340943
        ParaSet(7, 6) = 10

        ' The second file gets a different seven sets of the same shape.
        Call ParaOutS(Fpara(2))
    End Sub

    '***** AI初期化／予備データなし *****
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' Deletes first so the new files replace any old contents; then both are recreated with no
        ' sets.
        Call ParaFileDelete()

        Call ParaFileInit1()

    End Sub
    '***** AI初期化／予備データあり *****
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ' Same reset, but both files are recreated with the preset seven-set data from
        ' ParaFileInit2.
        Call ParaFileDelete()

        Call ParaFileInit2()

    End Sub
End Class
