Imports System.IO

''' <summary>
''' Writes the structure model of a data file as an X3D (XML) scene: each outer face of the
''' 20-node elements is one polygon through its eight nodes in SurfaceSet order, drawn filled and
''' outlined, with every node's coordinates and a viewpoint that looks at the whole model.
''' </summary>
Public Class X3DoutS

    ''' <summary>
    ''' The output path, taken from TextBox2 when the run starts.
    ''' </summary>
    Dim Fx As String

    Private Sub X3DFileOut()
        Dim f As StreamWriter
        Dim I, J, K, Node(8) As Integer
        Dim Buf, Fbuf, Lbuf As String
        Dim Pmin(3), Pmax(3), Cpos(3), Rlen As Single
        '
        '   外表面（内部面でない面）
        '
        ReDim KdrawElem(Nelem)
        ReDim KSelem(Nelem, 6)
        For I = 1 To Nelem
            KdrawElem(I) = 1
        Next I
        Call InnerCheck2(1, Nelem)
        '
        '   面の節点（番号は 0 から）：面は -1 で区切り、輪郭線は始点に戻して閉じる
        '
        Dim Fsb As New System.Text.StringBuilder
        Dim Lsb As New System.Text.StringBuilder
        For I = 1 To Nelem
            For J = 1 To 6
                If KSelem(I, J) <> 0 Then Continue For
                Call SurfaceSet(I, J, Node)
                For K = 1 To 8
                    ' Node numbers are 1-based while X3D indices are 0-based, so node 1 becomes
                    ' index 0.
                    Fsb.Append(LTrim(Str(Node(K) - 1)) & " ")
                    Lsb.Append(LTrim(Str(Node(K) - 1)) & " ")
                Next K
                Fsb.Append("-1 ")
                ' The outline repeats the first index to close the loop. Example: nodes 1 to 8
                ' give "0 1 2 3 4 5 6 7 0 -1".
                Lsb.Append(LTrim(Str(Node(1) - 1)) & " -1 ")
            Next J
        Next I
        ' TrimEnd drops the trailing space left by the last Append.
        Fbuf = Fsb.ToString.TrimEnd
        Lbuf = Lsb.ToString.TrimEnd
        '
        '   節点座標とモデルの範囲
        '
        Dim Psb As New System.Text.StringBuilder
        ' The range is seeded from node 1, so at least one node must have been read.
        Pmin(1) = Xdata(1) : Pmin(2) = Ydata(1) : Pmin(3) = Zdata(1)
        Pmax(1) = Xdata(1) : Pmax(2) = Ydata(1) : Pmax(3) = Zdata(1)
        For I = 1 To Npoint
            If I > 1 Then Psb.Append(", ")
            Psb.Append(LTrim(Str(Xdata(I))) & " " & LTrim(Str(Ydata(I))) & " " & LTrim(Str(Zdata(I))))
            Pmin(1) = Math.Min(Pmin(1), Xdata(I)) : Pmax(1) = Math.Max(Pmax(1), Xdata(I))
            Pmin(2) = Math.Min(Pmin(2), Ydata(I)) : Pmax(2) = Math.Max(Pmax(2), Ydata(I))
            Pmin(3) = Math.Min(Pmin(3), Zdata(I)) : Pmax(3) = Math.Max(Pmax(3), Zdata(I))
        Next I
        ' Rlen is the largest extent of the bounding box. Example: a 10 × 4 × 2 box gives 10.
        Rlen = Math.Max(Math.Max(Pmax(1) - Pmin(1), Pmax(2) - Pmin(2)), Pmax(3) - Pmin(3))
        For K = 1 To 3
            Cpos(K) = 0.5 * (Pmin(K) + Pmax(K))
        Next K
        '
        '   X3D ファイルの出力
        '
        f = New StreamWriter(Fx)
        f.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
        f.WriteLine("<X3D profile=""Interchange"" version=""3.3"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema-instance"" xsd:noNamespaceSchemaLocation=""http://www.web3d.org/specifications/x3d-3.3.xsd"">")
        f.WriteLine("  <head>")
        ' Escape replaces XML special characters, so a title or path containing & or quotes keeps
        ' the attribute well formed.
        f.WriteLine("    <meta name=""title"" content=""" & System.Security.SecurityElement.Escape(Title) & """/>")
        f.WriteLine("    <meta name=""source"" content=""" & System.Security.SecurityElement.Escape(Fm) & """/>")
        f.WriteLine("  </head>")
        f.WriteLine("  <Scene>")
        Buf = LTrim(Str(Cpos(1))) & " " & LTrim(Str(Cpos(2))) & " "
        ' The viewpoint sits on the Z line through the centre, 2.5 × Rlen away, and looks along -Z
        ' by default. Example: centre z 1 and Rlen 10 give z 26.
        f.WriteLine("    <Viewpoint description=""全体"" centerOfRotation=""" & Buf & LTrim(Str(Cpos(3))) & """ position=""" & Buf & LTrim(Str(CSng(Cpos(3) + 2.5 * Rlen))) & """/>")
        '   外表面
        f.WriteLine("    <Shape>")
        f.WriteLine("      <Appearance><Material diffuseColor=""0.6 0.8 1""/></Appearance>")
        ' solid false draws both sides of each face, and convex false allows eight-point faces
        ' that are not convex polygons.
        f.WriteLine("      <IndexedFaceSet solid=""false"" convex=""false"" coordIndex=""" & Fbuf & """>")
        ' DEF names the node list, so the outline shape reuses it with USE instead of writing the
        ' coordinates twice.
        f.WriteLine("        <Coordinate DEF=""Nodes"" point=""" & Psb.ToString & """/>")
        f.WriteLine("      </IndexedFaceSet>")
        f.WriteLine("    </Shape>")
        '   面の輪郭線
        f.WriteLine("    <Shape>")
        f.WriteLine("      <Appearance><Material emissiveColor=""0 0 0""/></Appearance>")
        f.WriteLine("      <IndexedLineSet coordIndex=""" & Lbuf & """>")
        f.WriteLine("        <Coordinate USE=""Nodes""/>")
        f.WriteLine("      </IndexedLineSet>")
        f.WriteLine("    </Shape>")
        f.WriteLine("  </Scene>")
        f.WriteLine("</X3D>")
        f.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        '   出力の実行
        '
        Dim f As StreamReader
        Dim ierr As Integer

        Fm = TextBox1.Text
        Fx = TextBox2.Text
        '
        '   入力ファイルのオープンチェック
        '
        Try
            ' The input file is only opened and closed here, to report a missing or locked file
            ' before reading starts.
            f = New StreamReader(Fm)
            f.Close()
        Catch
            KfileOK = 0
            MsgBox("構造ファイルが開けません！", MsgBoxStyle.OkOnly, "オープンエラー")
            Exit Sub
        End Try
        '
        '   入力データの読み込み
        '
        ierr = 0
        ' Any exception thrown while reading becomes a single error message, and no output is
        ' written.
        Try
            Call DfileInputU(Fm)
        Catch ex As Exception
            ierr = -1
        End Try
        If (ierr < 0) Then
            KfileOK = 0
            MsgBox("入力データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End If
        '
        '   X3D ファイルの出力
        '
        Try
            Call X3DFileOut()
        Catch ex As Exception
            MsgBox("X3Dファイルに出力できません！" & vbCrLf & Fx, MsgBoxStyle.OkOnly, "出力エラー")
            Exit Sub
        End Try
        MsgBox("X3Dファイルを出力しました。" & vbCrLf & Fx, MsgBoxStyle.OkOnly, "出力確認")
        '
        '   終了
        '
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        '   終了する
        '
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '
        '   入力ファイル指定
        '
        Dim Fname As String = ""

        ' KfileOK is cleared first and only FileOk sets it, so a cancelled dialog leaves both
        ' paths unchanged.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()

        If (KfileOK > 0) Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If (Fm <> "") Then
                ' The output name follows the input: the name FileName returns with ".x3d"
                ' appended.
                Call FileName(Fm, Fname)
                Fx = Fname & ".x3d"
                TextBox2.Text = Fx
            End If
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '
        '   出力ファイル指定
        '
        KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|X3Dファイル(*.x3d)|*.x3d"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = TextBox2.Text
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()

        If (KfileOK > 0) Then
            Fx = SaveFileDialog1.FileName
            TextBox2.Text = Fx
        End If
    End Sub

    Private Sub X3DoutS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '   フォームをロードする
        '
        Dim Fname As String = ""

        ' When no file has been chosen yet, TmpFileIn is called to fill Fm before the boxes are
        ' set.
        If (Fm = "") Then
            Call TmpFileIn()
        End If

        TextBox1.Text = Fm
        If (Fm <> "") Then
            Call FileName(Fm, Fname)
            Fx = Fname & ".x3d"
            TextBox2.Text = Fx
        Else
            TextBox2.Text = ""
        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
