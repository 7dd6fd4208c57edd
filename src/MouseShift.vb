''' <summary>
''' 作画画面（構造の作画、等高線図、ベクトル図、外部面作用力）のマウス操作の説明。
''' </summary>
Public Class MouseShift

    Private Sub MouseShift_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '操作説明の表示
        Dim stbf As String
        ' The help text is built as one string with vbCrLf breaks and shown whole in Label1, so
        ' any change to the mouse or button handling of the drawing forms has to be matched here
        ' by hand.
        stbf = "【マウスによる操作】" & vbCrLf
        stbf = stbf & "・左ボタンの矩形ドラッグ" & vbCrLf
        stbf = stbf & "　　「選択領域を拡大しますか？」で「はい」とすると、矩形内の要素を拡大表示します。" & vbCrLf
        stbf = stbf & "・Shiftキー＋左ボタンのドラッグ（縦又は横に50画素を超える場合）" & vbCrLf
        stbf = stbf & "　　図の上下の帯（高さの20%）で横にドラッグ：Z軸回りに回転" & vbCrLf
        stbf = stbf & "　　図の左右の帯（幅の20%）で縦にドラッグ：水平軸回りに回転" & vbCrLf
        stbf = stbf & "　　その他の位置：図の中心の回りに回す向きに、視線回りに回転" & vbCrLf
        stbf = stbf & "　　回転角はドラッグ50画素で3°です。" & vbCrLf
        stbf = stbf & "・中ボタンのドラッグ：図を移動します。（＊）" & vbCrLf
        stbf = stbf & "・ホイール：カーソル位置を中心に拡大・縮小します。（＊）" & vbCrLf
        stbf = stbf & "・Ctrlキー＋左ボタンの矩形ドラッグ：外部面の領域を指定します。（＊）" & vbCrLf
        stbf = stbf & "　　外部面作用力の画面では作用力を計算し、構造の作画では" & vbCrLf
        stbf = stbf & "　　矩形内の節点又は外部面に境界条件を一括設定します。" & vbCrLf
        stbf = stbf & "・左クリック（構造の作画）：その面の境界条件を入力します。" & vbCrLf
        stbf = stbf & "・Escキー：面の選択を取り消します。（＊）" & vbCrLf
        stbf = stbf & "　（＊）構造の作画と外部面作用力の画面の操作です。" & vbCrLf & vbCrLf
        stbf = stbf & "【ボタン】" & vbCrLf
        stbf = stbf & "・全要素描画：全要素をZ軸回り30°の向きで表示します。" & vbCrLf
        stbf = stbf & "・再描画：表示パラメーターを読み直して描き直します。" & vbCrLf
        stbf = stbf & "・前の描画：一つ前の表示に戻します（8回まで）。" & vbCrLf
        stbf = stbf & "・ホーム：Z軸回り30°の初期方向に戻します。" & vbCrLf
        stbf = stbf & "・面切断設定：座標軸に垂直な面で切断し、片側の要素だけを表示します。"
        Label1.Text = stbf
    End Sub

    ''' <summary>
    ''' Closing only dismisses this help window; the drawing form that opened it is not affected.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '閉じる
        Me.Close()
    End Sub

End Class
