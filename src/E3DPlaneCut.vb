''' <summary>
''' 面切断設定: 座標軸に垂直な切断面を選び、中心がその片側にある要素だけを作画要素（KdrawElem,
''' KE1～KE2）とする。KE3DCut(1) = 1 により、開いている作画画面が再表示時に作り直す。
''' </summary>
Public Class E3DPlaneCut

    ''' <summary>
    ''' Filled in Load over all nodes; indices 1 to 3 are X, Y and Z, and CenterDisp reads them for
    ''' the default cut position.
    ''' </summary>
    Dim Pmin(3), Pmax(3) As Single   '全節点の座標範囲

    Private Sub E3DPlaneCut_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '座標範囲の表示
        Dim i, k As Integer
        Dim v As Single
        Dim stbf As String
        For i = 1 To Npoint
            For k = 1 To 3
                v = AxisValue(i, k)
                ' The first node seeds both min and max; with no nodes the loop never runs and
                ' every range stays 0.
                If i = 1 Then
                    Pmin(k) = v : Pmax(k) = v
                Else
                    If v < Pmin(k) Then Pmin(k) = v
                    If v > Pmax(k) Then Pmax(k) = v
                End If
            Next k
        Next i
        stbf = "X座標 " & Str(Pmin(1)) & "～" & Str(Pmax(1)) & vbCrLf
        stbf = stbf & "Y座標 " & Str(Pmin(2)) & "～" & Str(Pmax(2)) & vbCrLf
        stbf = stbf & "Z座標 " & Str(Pmin(3)) & "～" & Str(Pmax(3))
        Label2.Text = stbf
        ' Starts on the X axis, keeping the side at or above the cut.
        RadioButton1.Checked = True
        RadioButton4.Checked = True
        Call CenterDisp()
    End Sub

    Private Sub Axis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles RadioButton1.Click, RadioButton2.Click, RadioButton3.Click
        '軸を変えたら切断位置の初期値をその軸の中央にする
        Call CenterDisp()
    End Sub

    Private Sub CenterDisp()
        Dim k As Integer = AxisNo()
        ' Midpoint of the range: Pmin 0 and Pmax 10 give "5"; LTrim drops the leading space that
        ' Str puts before non-negative numbers.
        TextBox1.Text = LTrim(Str(CSng(0.5 * (Pmin(k) + Pmax(k)))))
    End Sub

    Private Function AxisNo() As Integer
        If RadioButton2.Checked Then Return 2
        If RadioButton3.Checked Then Return 3
        ' Any state other than the Y or Z button means the X axis.
        Return 1
    End Function

    Private Function AxisValue(ByVal ip As Integer, ByVal k As Integer) As Single
        Select Case k
            Case 1 : Return Xdata(ip)
            Case 2 : Return Ydata(ip)
            Case Else : Return Zdata(ip)
        End Select
    End Function

    '-----------------------------------------------------------------------
    '     設定
    '-----------------------------------------------------------------------
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ke, j, k, n, k1, k2 As Integer
        Dim cpos, g As Single
        ' A fresh array each click, so every element not kept ends with flag 0; indices 1 to Nelem
        ' are used.
        Dim keep(Nelem) As Integer

        k = AxisNo()
        cpos = Val(TextBox1.Text)
        n = 0 : k1 = 0 : k2 = 0
        For ke = 1 To Nelem
            '要素の中心（20節点の平均）
            g = 0.0#
            ' The centre is the plain mean of the element's 20 node coordinates on the chosen
            ' axis, for example all nodes at 4 gives 4.
            For j = 1 To 20
                g = g + AxisValue(NNelem(ke, j), k) / 20.0#
            Next j
            ' Both tests include equality, so a centre exactly on the cut is kept on either side.
            If (RadioButton4.Checked And g >= cpos) Or (RadioButton5.Checked And g <= cpos) Then
                keep(ke) = 1
                n = n + 1
                ' k1 is the first kept element and k2 the last; elements between them may still be
                ' unkept, which their KdrawElem flag shows.
                If k1 = 0 Then k1 = ke
                k2 = ke
            End If
        Next ke
        ' On an empty result nothing shared is written, so the previous drawing selection stays
        ' and the form remains open.
        If n = 0 Then
            MsgBox("表示する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If
        For ke = 1 To Nelem
            KdrawElem(ke) = keep(ke)
        Next ke
        KE1 = k1
        KE2 = k2
        KE3DCut(1) = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '中止
        Me.Close()
    End Sub

End Class
