' Builds and solves the banded linear systems of a 3D finite-element flow and temperature
' analysis, and writes nodal shear results and maximum-value tables to the output writer SwK and
' the text CalcRes. Matrices live in Tk, where row r keeps column c at Tk(r, mh + c - r), so mh is
' the diagonal column and a row spans 2*mh-1 columns; right-hand sides and solutions share Tf. The
' Store routines add element matrices into Tk, RestCond then imposes fixed values, and a Solver1
' variant eliminates forward before the matching Solver2 variant substitutes backward. The D and
' SD variants work on a block of rows held at local row numbers while Tf keeps global numbering.
' TempAnalysis runs the whole assembly-and-solve chain for temperature, and StressCalc fills the
' last three maximum slots that ResFile4 and ResFile4T print.
Option Strict Off
Option Explicit On

Partial Public Class FL3DCal4
    Inherits System.Windows.Forms.Form
    '
    ' Calculation part
    '  主要部


    Private Sub ResFile4()

        Dim Str2 As String
        Dim str0 As String
        Dim CVar(8) As String
        Dim K As Integer

        ' VarMax and KVarMax are indexed 1 to 8 in the same order as CVar, giving the largest
        ' absolute value and the node where it occurred; StressCalc fills slots 6 to 8.
        str0 = "-------------------------------------------------------"
        Str2 = "注）絶対値の最大。"
        SwK.WriteLine(str0)
        SwK.WriteLine("＜最大値データ＞")
        SwK.WriteLine(Str2)

        CalcRes = "＜最大値データ＞" & Cr & Str2
        Str2 = "変数項目、   最大値、         節点番号"
        SwK.WriteLine(Str2)
        CalcRes = CalcRes & Cr & Str2

        CVar(1) = "速度Ｕ"
        CVar(2) = "速度Ｖ"
        CVar(3) = "速度Ｗ"
        CVar(4) = "圧力"
        CVar(5) = "温度"
        CVar(6) = "剪断速度"
        CVar(7) = "粘度"                    'Liquid
        CVar(8) = "剪断応力"
        For K = 1 To 8
            '//Liquid
            If K <> 5 Or KindTherm > 0 Then
                Str2 = CVar(K) & ",  "
                ' Columns are aligned by padding to fixed character positions, the name part to 10
                ' characters and the value part to position 30; Str puts a leading space before
                ' non-negative numbers.
                Str2 = Str2 & Space(10 - Len(Str2)) & Str(VarMax(K)) & ",  "
                Str2 = Str2 & Space(30 - Len(Str2)) & Str(KVarMax(K))
                SwK.WriteLine(Str2)
                CalcRes = CalcRes & vbCrLf & Str2
            End If
        Next K

    End Sub

    ''' <summary>
    ''' Prints the same table as ResFile4 plus a fourth column from TimeVMax, the time stored when
    ''' each maximum was last raised, padded to start after position 42.
    ''' </summary>
    Private Sub ResFile4T()

        Dim Str2 As String
        Dim str0 As String
        Dim CVar(8) As String
        Dim K As Integer

        str0 = "-------------------------------------------------------"
        Str2 = "注）絶対値の最大。"
        SwK.WriteLine(str0)
        SwK.WriteLine("＜最大値データ＞")
        SwK.WriteLine(Str2)

        CalcRes = "＜最大値データ＞" & Cr & Str2
        Str2 = "変数項目、   最大値、         節点番号、   時間"
        SwK.WriteLine(Str2)
        CalcRes = CalcRes & Cr & Str2

        CVar(1) = "速度Ｕ"
        CVar(2) = "速度Ｖ"
        CVar(3) = "速度Ｗ"
        CVar(4) = "圧力"
        CVar(5) = "温度"
        CVar(6) = "剪断速度"
        CVar(7) = "粘度"                   '//Liquid
        CVar(8) = "剪断応力"
        For K = 1 To 8
            '//Liquid
            If K <> 5 Or KindTherm > 0 Then
                Str2 = CVar(K) & ",  "
                Str2 = Str2 & Space(10 - Len(Str2)) & Str(VarMax(K)) & ",  "
                Str2 = Str2 & Space(30 - Len(Str2)) & Str(KVarMax(K)) & ",  "
                Str2 = Str2 & Space(42 - Len(Str2)) & Str(TimeVMax(K))
                SwK.WriteLine(Str2)
                CalcRes = CalcRes & Cr & Str2
            End If
        Next K

    End Sub

    ''' <summary>
    ''' Fixes unknown k of the banded system to ub, keeping symmetric zeroing of its row and column.
    ''' It must run after every Store call for the system, because later additions would put values
    ''' back into the entries it clears.
    ''' </summary>
    Private Sub RestCond(ByVal k As Integer, ByVal mh As Integer, ByVal nx As Integer, ByVal ub As Double)

        Dim i As Integer
        Dim kk As Integer
        Dim kk2, k1 As Integer
        Dim j As Integer
        Dim jj, j2 As Integer

        If k > 1 Then
            ' Rows above k that reach column k within the band. Example mh=3, k=5: i runs 3 to 4,
            ' and for i=3, j=5 addresses entry (3,5) while kk=1 addresses entry (5,3).
            k1 = k - mh + 1
            If k1 < 1 Then k1 = 1
            For i = k1 To k - 1
                j = k - i + mh
                kk = mh - k + i
                ' The coupling to the known value moves to the right-hand side; this reads Tk(i,
                ' j), so it has to come before that entry is zeroed.
                If ub <> 0.0 Then
                    Tf(i) = Tf(i) - Tk(i, j) * ub
                End If
                Tk(i, j) = 0.0
                Tk(k, kk) = 0.0
            Next i
        End If

        If k < nx Then
            kk2 = mh
            ' Clips the rows below k at the last row: nx=10, k=9, mh=3 gives kk2=2, so only row 10
            ' is touched.
            If k + mh - 1 > nx Then kk2 = nx - k + 1
            For j = 2 To kk2
                i = k + j - 1
                jj = mh + j - 1
                j2 = mh - j + 1
                If ub <> 0.0 Then
                    Tf(i) = Tf(i) - Tk(i, j2) * ub
                End If
                Tk(k, jj) = 0.0
                Tk(i, j2) = 0.0
            Next j
        End If

        ' With the rest of row k zeroed, a unit diagonal and Tf(k)=ub make the solved value of
        ' unknown k equal ub.
        Tk(k, mh) = 1.0
        Tf(k) = ub

    End Sub

    ''' <summary>
    ''' Computes, at the current integration point, the velocity gradient from the nodal solution
    ''' Tff, returning through gd the shear rate and through bf the quantity TempAnalysis multiplies
    ''' by viscosity as a heat source.
    ''' </summary>
    Private Sub ShearRate(ByRef bf As Double, ByVal dj As Double, ByRef gd As Double)

        Dim i, j, k, mi, ns As Integer
        Dim ai, bi, ci, ae, be, ce As Double
        Dim Egf As Double
        Dim d1() As Double
        Dim d2() As Double
        Dim d3() As Double
        Dim dd1() As Double
        Dim dd2() As Double
        Dim dd3() As Double

        ReDim d1(3)
        ReDim d2(3)
        ReDim d3(3)
        ReDim dd1(3)
        ReDim dd2(3)
        ReDim dd3(3)

        ' ns is set only when KindElem is 0; for any other element kind both loops are skipped and
        ' gd and bf come out as 0.
        If KindElem = 0 Then ns = 20
        '//Liquid
        For k = 1 To ns
            ' Each node owns four consecutive NPrefer entries starting at 4k-3; j = 0 to 2 takes
            ' the first three components, and the fourth is not used here.
            mi = 4 * k - 3
            For j = 0 To 2
                i = NPrefer(mi + j)

                ' Ds, Dt and Du weight the nodal value to give derivatives along the three local
                ' coordinates; d1, d2 and d3 gather them for components 1, 2 and 3, starting from
                ' zero because of the ReDim on each call.
                ae = Ds(k) * Tff(i)
                be = Dt(k) * Tff(i)
                ce = Du(k) * Tff(i)
                Select Case j
                    Case 0
                        d1(1) = d1(1) + ae
                        d1(2) = d1(2) + be
                        d1(3) = d1(3) + ce
                    Case 1
                        d2(1) = d2(1) + ae
                        d2(2) = d2(2) + be
                        d2(3) = d2(3) + ce
                    Case 2
                        d3(1) = d3(1) + ae
                        d3(2) = d3(2) + be
                        d3(3) = d3(3) + ce
                End Select
            Next j
        Next k

        '//Liquid
        For k = 1 To 3
            ai = 0.0
            bi = 0.0
            ci = 0.0

            '//Liquid
            For j = 1 To 3
                ' Row k of RinvJ combined with the local derivatives, then divided by dj, gives
                ' dd1(k), dd2(k), dd3(k) as derivatives of each component along global direction
                ' k.
                ai = ai + d1(j) * RinvJ(k, j)
                bi = bi + d2(j) * RinvJ(k, j)
                ci = ci + d3(j) * RinvJ(k, j)
            Next j
            '//Liqiud
            dd1(k) = ai / dj
            dd2(k) = bi / dj
            dd3(k) = ci / dj
        Next k

        ' ai, bi and ci pair mixed derivatives symmetrically, and gd is the root of their squares,
        ' so only these shear terms enter gd. Example: only dd1(2)=2 nonzero gives ai=2, gd=2 and
        ' bf=4.
        ai = dd1(2) + dd2(1)
        bi = dd2(3) + dd3(2)
        ci = dd3(1) + dd1(3)
        '//Liquid
        Egf = ai * ai + bi * bi + ci * ci
        gd = Math.Sqrt(Egf)
        ae = 2.0 * (dd1(1) ^ 2 + dd2(2) ^ 2 + dd3(3) ^ 2)

        ' bf adds twice the squared diagonal derivatives to Egf; with only dd1(1)=1 nonzero, gd is
        ' 0 and bf is 2.
        bf = Egf + ae

    End Sub

    ''' <summary>
    ''' Forward elimination over rows 1 to nx-1: each pivot row's upper band is divided by the pivot
    ''' and stored back, then subtracted from the rows below it within the band. Row nx is not
    ''' scaled here, so callers divide Tf(nx) by its diagonal before Solver2. ierror becomes -1 when
    ''' a pivot is smaller than 1e-32 in magnitude.
    ''' </summary>
    Private Sub Solver1(ByRef ierror As Integer, ByVal mh As Integer, ByVal nx As Integer)

        Dim str1 As String
        Dim str0 As String
        Dim i, j, k, j0, k0, k1, k2 As Integer
        Dim ii As Integer
        Dim a0, b0 As Double
        Dim cc() As Double

        ReDim cc(mh)
        Dim g As System.Drawing.Graphics
        g = PictureBox2.CreateGraphics
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim TBrush As System.Drawing.Brush
        TBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        str0 = ""
        str1 = "ｿﾙﾊﾞｰ1 計算中   "
        TimCal(1, str0)
        str1 = str1 & str0
        g.Clear(Color.White)
        g.DrawString(str1, f, TBrush, 1, 1)

        ierror = 0
        k0 = 0
        b0 = 1.0E-32
        For i = 1 To nx - 1
            j0 = mh
            ' Clips the band at the last row; for i = nx-1, j0 is 2.
            If i + mh - 1 > nx Then j0 = nx - i + 1
            a0 = Tk(i, mh)
            If Math.Abs(a0) < b0 Then
                str1 = "ｿﾙﾊﾞｰ1でﾋﾟﾎﾞｯﾄが0になりました！"
                MsgBox(str1, , "計算エラー")
                ierror = -1
                g.Dispose()
                Exit Sub
            End If
            For k = 2 To j0
                k1 = mh + k - 1
                ' The scaled upper entries stay in Tk for Solver2 to read; Tk(i, mh) itself keeps
                ' the unscaled pivot, which Solver2 never reads.
                cc(k) = Tk(i, k1) / a0
                Tk(i, k1) = cc(k)
            Next k
            Tf(i) = Tf(i) / a0
            For j = 2 To j0
                ' Row ii = i+j-1 holds entry (ii, i) at column mh-j+1, and pivot-row entry (i,
                ' i+k-1) lands in row ii at column mh+k-j. Example mh=3, i=4, j=2, k=3: multiplier
                ' Tk(5,2) updates Tk(5,4).
                ii = j + i - 1
                k2 = mh - j + 1
                a0 = Tk(ii, k2)
                If a0 <> 0.0 Then
                    For k = 2 To j0
                        If cc(k) <> 0.0 Then
                            k1 = k - j + mh
                            Tk(ii, k1) = Tk(ii, k1) - a0 * cc(k)
                        End If
                    Next k
                    Tf(ii) = Tf(ii) - a0 * Tf(i)
                End If
            Next j
            ' Every 1000 rows the status text is redrawn and DoEvents lets the form repaint during
            ' long solves.
            If k0 < 999 Then
                k0 = k0 + 1
            Else
                str1 = "ｿﾙﾊﾞｰ1 計算中  k=" & Str(i) & "  "
                TimCal(1, str0)
                str1 = str1 & str0
                g.Clear(Color.White)
                g.DrawString(str1, f, TBrush, 1, 1)
                System.Windows.Forms.Application.DoEvents()
                k0 = 0
            End If
        Next i
        g.Dispose() : f.Dispose() : TBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Forward elimination on a block of rows: Tk local row kk stands for global row kk+k1-1, which
    ''' is where Tf is indexed. Scaling starts at the diagonal column, so the diagonal becomes 1 and
    ''' the lower entry of each updated row becomes zero. Rows up to nn receive updates, and an
    ''' exactly zero pivot sets ierror to -1.
    ''' </summary>
    Private Sub Solver1D(ByRef ierror As Integer, ByVal mh As Integer, ByVal k1 As Integer, ByVal k2 As Integer, ByVal nn As Integer)

        Dim str0, str1 As String
        Dim j1, j2, kk, i, j, k, kk0 As Integer
        Dim k0 As Integer
        Dim a0 As Double
        Dim cc() As Double

        Dim g As System.Drawing.Graphics
        g = PictureBox2.CreateGraphics
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim TBrush As System.Drawing.Brush
        TBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        str0 = ""
        str1 = "温度ｿﾙﾊﾞｰ1 計算中   "
        TimCal(1, str0)
        str1 = str1 & str0
        g.Clear(Color.White)
        g.DrawString(str1, f, TBrush, 1, 1)

        ierror = 0
        ' j2 = 2*mh-1 is the last band column; j1 drops below it when kk + j1 - mh would pass
        ' Npoint.
        j2 = mh * 2 - 1
        ReDim cc(j2)
        k0 = 0
        For kk = 1 To k2 - k1 + 1
            kk0 = kk + mh - 1
            If kk0 > nn Then kk0 = nn
            j1 = j2
            If kk + j1 - mh > Npoint Then j1 = Npoint - kk + mh
            a0 = Tk(kk, mh)
            If a0 = 0.0 Then
                str0 = "計算実行エラー"
                str1 = "温度解析の変数番号" & LTrim(Str(kk)) & "で" & _
                              "ピボット変数が０になりました。"
                MsgBox(str1, , str0)
                ierror = -1
                g.Dispose()
                Exit Sub
            End If

            For j = mh To j1
                cc(j) = Tk(kk, j) / a0
                Tk(kk, j) = cc(j)
            Next j
            Tf(kk + k1 - 1) = Tf(kk + k1 - 1) / a0

            ' Example mh=3, kk=1, nn=10: rows 2 and 3 are updated, and for row 2 (k=1) the
            ' multiplier is Tk(2,2) while targets shift one column left.
            For i = kk + 1 To kk0
                k = i - kk
                a0 = Tk(i, mh - k)
                If a0 <> 0.0 Then
                    For j = mh To j1
                        If cc(j) <> 0.0 Then
                            Tk(i, j - k) = Tk(i, j - k) - a0 * cc(j)
                        End If
                    Next j
                    Tf(i + k1 - 1) = Tf(i + k1 - 1) - a0 * Tf(kk + k1 - 1)
                End If
            Next i
            ' Only DoEvents runs every 1000 rows; the status text is drawn once at the start.
            If k0 < 999 Then
                k0 = k0 + 1
            Else
                System.Windows.Forms.Application.DoEvents()
                k0 = 0
            End If
        Next kk
        g.Dispose() : f.Dispose() : TBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Block forward elimination laid out like Solver1D, but a pivot below 1e-32 in magnitude is
    ''' the error, columns are clipped against nn instead of Npoint, and the status text is redrawn
    ''' every 1000 rows.
    ''' </summary>
    Private Sub Solver1SD(ByRef ierror As Integer, ByVal mh As Integer, ByVal k1 As Integer, ByVal k2 As Integer, _
                            ByVal nn As Integer)

        Dim i, j, k, j1, k0, kk0, j0 As Integer
        Dim kk, i0 As Integer
        Dim a0, b0 As Double
        Dim cc() As Double
        Dim str0 As String
        Dim str1 As String

        Dim g As System.Drawing.Graphics
        g = PictureBox2.CreateGraphics
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim TBrush As System.Drawing.Brush
        TBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        str0 = ""
        str1 = "流れｿﾙﾊﾞｰ1 計算中   "
        TimCal(1, str0)
        str1 = str1 & str0
        g.Clear(Color.White)
        g.DrawString(str1, f, TBrush, 1, 1)

        ierror = 0
        j1 = mh * 2 - 1
        ReDim cc(j1)
        k0 = 0
        b0 = 1.0E-32
        For i = 1 To k2 - k1 + 1
            kk0 = i + mh - 1
            If kk0 > nn Then kk0 = nn
            j0 = j1
            ' Example nn=10, i=9, mh=3: 9+5-3 = 11 exceeds 10, so j0=4 and only the diagonal and
            ' the one entry to its right are scaled.
            If i + j0 - mh > nn Then j0 = nn - i + mh
            a0 = Tk(i, mh)
            If Math.Abs(a0) < b0 Then
                str1 = "ｿﾙﾊﾞｰ1でﾋﾟﾎﾞｯﾄが0になりました！"
                MsgBox(str1, , "計算エラー")
                ierror = -1
                g.Dispose()
                Exit Sub
            End If
            For j = mh To j0
                cc(j) = Tk(i, j) / a0
                Tk(i, j) = cc(j)
            Next j
            Tf(i + k1 - 1) = Tf(i + k1 - 1) / a0
            For k = i + 1 To kk0
                kk = k - i
                a0 = Tk(k, mh - kk)
                If a0 <> 0.0 Then
                    For i0 = mh To j0
                        If cc(i0) <> 0.0 Then
                            Tk(k, i0 - kk) = Tk(k, i0 - kk) - a0 * cc(i0)
                        End If
                    Next i0
                    Tf(k + k1 - 1) = Tf(k + k1 - 1) - a0 * Tf(i + k1 - 1)
                End If
            Next k

            If k0 < 999 Then
                k0 = k0 + 1
            Else
                str1 = "ｿﾙﾊﾞｰ1 計算中  k=" & Str(i) & "  "
                TimCal(1, str0)
                str1 = str1 & str0
                g.Clear(Color.White)
                g.DrawString(str1, f, TBrush, 1, 1)
                System.Windows.Forms.Application.DoEvents()
                k0 = 0
            End If

        Next i
        g.Dispose() : f.Dispose() : TBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Back substitution after Solver1: from row nx-1 up to 1, the scaled upper entries times
    ''' already solved values are subtracted, assuming a unit diagonal, and the solution overwrites
    ''' Tf. Example mh=3, nx=10, kk=9: j0=2, so Tf(9) loses Tk(9,4)*Tf(10).
    ''' </summary>
    Private Sub Solver2(ByVal mh As Integer, ByVal nx As Integer)

        Dim str1, str0 As String
        Dim j, k, k1, j0, kk As Integer
        Dim ci As Double
        Dim g As System.Drawing.Graphics
        g = PictureBox2.CreateGraphics
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim TBrush As System.Drawing.Brush
        TBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        str0 = ""
        str1 = "温度ｿﾙﾊﾞｰ2 計算中   "
        TimCal(1, str0)
        str1 = str1 & str0
        g.Clear(Color.White)
        g.DrawString(str1, f, TBrush, 1, 1)

        For kk = nx - 1 To 1 Step -1
            ci = 0.0
            j0 = mh
            If kk + mh - 1 > nx Then j0 = nx - kk + 1
            For j = 2 To j0
                k = j + kk - 1
                k1 = mh + j - 1
                ci = ci + Tk(kk, k1) * Tf(k)
            Next j
            Tf(kk) = Tf(kk) - ci
        Next kk

        g.Dispose() : f.Dispose() : TBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Back substitution for global rows k2 down to k1, reading coefficients from local row i-k1+1;
    ''' Tf of the following rows within the band, including any beyond k2, must already hold final
    ''' values. The band is clipped against Npoint.
    ''' </summary>
    Private Sub Solver2D(ByVal mh As Integer, ByVal k1 As Integer, ByVal k2 As Integer)

        Dim str1, str0 As String
        Dim i, j, k, k0, j0 As Integer
        Dim c0 As Double
        Dim g As System.Drawing.Graphics
        g = PictureBox2.CreateGraphics
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim TBrush As System.Drawing.Brush
        TBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        str0 = ""
        str1 = "温度ｿﾙﾊﾞｰ2 計算中   "
        TimCal(1, str0)
        str1 = str1 & str0
        g.Clear(Color.White)
        g.DrawString(str1, f, TBrush, 1, 1)

        For i = k2 To k1 Step -1
            c0 = 0.0
            j0 = mh
            If i + mh - 1 > Npoint Then j0 = Npoint - i + 1
            For j = 2 To j0
                k = j + i - 1
                k0 = mh + j - 1
                c0 = c0 + Tk(i - k1 + 1, k0) * Tf(k)
            Next j
            Tf(i) = Tf(i) - c0
        Next i

        g.Dispose() : f.Dispose() : TBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Same block back substitution as Solver2D, with the band clipped against Neff instead of
    ''' Npoint.
    ''' </summary>
    Private Sub Solver2SD(ByVal mh As Integer, ByVal k1 As Integer, ByVal k2 As Integer)

        Dim str1, str0 As String
        Dim i, j, k, k0, j0 As Integer
        Dim c0 As Double
        Dim g As System.Drawing.Graphics
        g = PictureBox2.CreateGraphics
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim TBrush As System.Drawing.Brush
        TBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        str0 = ""
        str1 = "流れｿﾙﾊﾞｰ2 計算中   "
        TimCal(1, str0)
        str1 = str1 & str0
        g.Clear(Color.White)
        g.DrawString(str1, f, TBrush, 1, 1)

        For i = k2 To k1 Step -1

            c0 = 0.0
            j0 = mh
            If i + j0 - 1 > Neff Then j0 = Neff - i + 1
            For j = 2 To j0
                k = j + i - 1
                k0 = mh + j - 1
                c0 = c0 + Tk(i - k1 + 1, k0) * Tf(k)
            Next j
            Tf(i) = Tf(i) - c0
        Next i

        g.Dispose() : f.Dispose() : TBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Adds the Nvf by Nvf element matrix Ek into Tk through the equation numbers in NPrefer,
    ''' skipping any row or column whose number is zero or negative. Example i0=10, j0=12, mh=5: the
    ''' value lands in Tk(10,7).
    ''' </summary>
    Private Sub Store(ByVal mh As Integer)

        Dim mi, k, m, i0, j0, ns As Integer

        If KindElem = 0 Then ns = 20
        For k = 1 To Nvf
            i0 = NPrefer(k)
            If i0 <= 0 Then GoTo Store10
            For m = 1 To Nvf
                j0 = NPrefer(m)
                If j0 <= 0 Then GoTo Store20
                j0 = j0 + mh - i0
                Tk(i0, j0) = Tk(i0, j0) + Ek(k, m)
Store20:
            Next m
Store10:
        Next k

        ' Body forces ForceB(k, m) are added for the four entries of each node here without
        ' checking KBodyForce, unlike StoreD.
        For k = 1 To ns
            mi = 4 * k - 3
            For m = 1 To 4
                j0 = mi + m - 1
                i0 = NPrefer(j0)
                If i0 <= 0 Then GoTo Store30
                Tf(i0) = Tf(i0) + ForceB(k, m)
Store30:
            Next m
        Next k

    End Sub

    ''' <summary>
    ''' Adds the 20 by 20 temperature element matrix using NPrefT with no check for non-positive
    ''' numbers, so every NPrefT entry must be a valid row; the right-hand side is filled by
    ''' TempAnalysis itself.
    ''' </summary>
    Private Sub Store2(ByVal mh As Integer)

        Dim i, j, k, ii, ns As Integer

        If KindElem = 0 Then ns = 20
        For i = 1 To ns
            ii = NPrefT(i)
            For j = 1 To ns
                k = NPrefT(j) + mh - ii
                Tk(ii, k) = Tk(ii, k) + Ek(i, j)
            Next j
        Next i

    End Sub

    ''' <summary>
    ''' Adds only rows whose number lies between nbase+i1 and nbase+i2, storing them at local row
    ''' i0-nbase, while the column offset still uses the global i0. Example nbase=100, i1=1, i2=50:
    ''' rows 101 to 150 go to Tk rows 1 to 50.
    ''' </summary>
    Private Sub Store2D(ByVal mh As Integer, ByVal nbase As Integer, ByVal i1 As Integer, ByVal i2 As Integer)

        Dim i, j, k0, k1, i0, j0, ii, ns As Integer

        If KindElem = 0 Then ns = 20
        k0 = nbase + i1
        k1 = nbase + i2
        For i = 1 To ns
            i0 = NPrefT(i)
            If i0 < k0 Then GoTo Store200
            If i0 > k1 Then GoTo Store200
            ii = i0 - nbase
            For j = 1 To ns
                j0 = NPrefT(j) + mh - i0
                Tk(ii, j0) = Tk(ii, j0) + Ek(i, j)
            Next j
Store200:
        Next i

    End Sub

    ''' <summary>
    ''' Flow counterpart of Store2D using NPrefer: rows outside nbase+i1 to nbase+i2 are skipped,
    ''' columns numbered zero or below are skipped, and body forces are added only when KBodyForce
    ''' &gt; 0, only for rows in range, at global Tf positions.
    ''' </summary>
    Private Sub StoreD(ByVal mh As Integer, ByVal nbase As Integer, ByVal i1 As Integer, ByVal i2 As Integer)

        Dim mi, k, m, i0, j0, ns As Integer
        Dim k0, k1, i00, j00 As Integer

        If KindElem = 0 Then ns = 20
        k0 = nbase + i1
        k1 = nbase + i2
        For k = 1 To Nvf
            i0 = NPrefer(k)
            If i0 < k0 Then GoTo Store10
            If i0 > k1 Then GoTo Store10
            i00 = i0 - nbase
            For m = 1 To Nvf
                j0 = NPrefer(m)
                If j0 <= 0 Then GoTo Store20
                j00 = j0 + mh - i0
                Tk(i00, j00) = Tk(i00, j00) + Ek(k, m)
Store20:
            Next m
Store10:
        Next k
        If KBodyForce <= 0 Then GoTo Store40
        For k = 1 To ns
            mi = 4 * k - 3
            For m = 1 To 4
                j0 = mi + m - 1
                i0 = NPrefer(j0)
                If i0 < k0 Then GoTo Store30
                If i0 > k1 Then GoTo Store30
                Tf(i0) = Tf(i0) + ForceB(k, m)
Store30:
            Next m
        Next k
Store40:

    End Sub


    ''' <summary>
    ''' Evaluates shear rate and viscosity at each element's integration points, maps them to the 20
    ''' element nodes through Tr, sums them per Kcomp slot, averages by Nw, writes one line per node
    ''' and updates maximum slots 6 to 8.
    ''' </summary>
    Private Sub StressCalc()

        Dim str1 As String
        Dim str0 As String

        Dim cgd() As Double
        Dim cyv() As Double
        Dim GD() As Double
        Dim YV() As Double
        '//Liquid
        Dim ii, le As Integer
        Dim i, j, k, iv As Integer
        Dim jj, kk, kx, ky, k0 As Integer
        Dim ns, nb, kt As Integer
        Dim yj As Double
        Dim xj, zj, eg, hy, gd1, ee, Tx As Double
        Dim Trr, gdsum, yvsum As Double
        Dim vx() As Single

        ReDim cgd(Npoint)
        ReDim cyv(Npoint)
        ReDim GD(27)
        ReDim YV(27)
        ReDim vx(3)
        Dim g As System.Drawing.Graphics
        g = PictureBox2.CreateGraphics
        Dim ff As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim TBrush As System.Drawing.Brush
        TBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        str0 = ""
        str1 = "剪断速度・応力 計算中   "
        TimCal(1, str0)
        str1 = str1 & str0
        g.Clear(Color.White)
        g.DrawString(str1, ff, TBrush, 1, 1)

        If KindElem = 0 Then
            ' kt counts up to Ngaus cubed, which must not exceed the 27 slots of YV and GD.
            ns = 27
            nb = 20
        End If

        iv = 0
        For ii = 1 To Nelem
            CalcPrep(ii)
            For j = 1 To ns
                YV(j) = 0.0
                GD(j) = 0.0
            Next j
            '//Liquid
            '//CalcVALUE
            If KindElem = 0 Then
                kt = 0
                For jj = 1 To Ngaus
                    xj = PosGaus(jj)
                    For kk = 1 To Ngaus
                        yj = PosGaus(kk)
                        For k = 1 To Ngaus
                            kt = kt + 1
                            zj = PosGaus(k)
                            ShapeFunc(1, xj, yj, zj)
                            '//Liquid
                            JacobElemC(ii, kt, le, hy)
                            ' gd1 is the shear rate at this point; ee starts at Rmyu and, when
                            ' Kvisc > 0, ViscEqua updates it from gd1 and a temperature, which is
                            ' Tempi when KindTherm is 0 and otherwise TG(kt).
                            ShearRate(eg, hy, gd1)
                            ee = Rmyu
                            If Kvisc > 0 Then
                                If Kvisc < 4 Then
                                    ShearRate(eg, hy, gd1)
                                End If
                                If KindTherm = 0 Then
                                    Tx = Tempi
                                Else
                                    Tx = TG(kt)
                                End If
                                ViscEqua(ee, gd1, Tx)
                            End If
                            ' YV collects shear rate and GD viscosity; below, gdsum carries shear
                            ' rate into cyv and yvsum carries viscosity into cgd, matching the
                            ' order of the output columns.
                            YV(kt) = YV(kt) + gd1
                            GD(kt) = GD(kt) + ee
                        Next k
                    Next kk
                Next jj
            End If

            For kx = 1 To nb
                gdsum = 0.0
                yvsum = 0.0
                For ky = 1 To ns
                    Trr = Tr(kx, ky)
                    gdsum = gdsum + Trr * YV(ky)
                    yvsum = yvsum + Trr * GD(ky)
                Next ky
                ' Nodes that share a Kcomp value share one accumulation slot and therefore print
                ' the same values.
                k0 = Kcomp(NNelem(ii, kx))
                cyv(k0) = cyv(k0) + gdsum
                cgd(k0) = cgd(k0) + yvsum
            Next kx
            If iv < 99 Then
                iv = iv + 1
            Else
                System.Windows.Forms.Application.DoEvents()
                iv = 0
            End If
        Next ii

        SwK.WriteLine("＊＊ 剪断速度等の出力 ＊＊")
        SwK.WriteLine("＜節点番号、剪断速度、粘度、剪断応力＞")
        For i = 1 To Npoint
            k0 = Kcomp(i)
            str1 = Str(i)
            ' Dividing by Nw(k0) averages the summed contributions; stress is shear rate times
            ' viscosity, so 2 and 0.5 give 1.
            vx(1) = Math.Abs(cyv(k0) / Nw(k0))
            vx(2) = Math.Abs(cgd(k0) / Nw(k0))
            vx(3) = vx(1) * vx(2)
            str1 = str1 & ",  " & Str(vx(1))
            str1 = str1 & ",  " & Str(vx(2))
            str1 = str1 & ",  " & Str(vx(3))
            SwK.WriteLine(str1)
            '//Liquid
            For k = 1 To 3
                ' The strict greater-than keeps the first node on ties, and TimeVMax records
                ' TimeNew for the new maximum.
                If vx(k) > VarMax(k + 5) Then
                    VarMax(k + 5) = vx(k)
                    KVarMax(k + 5) = i
                    TimeVMax(k + 5) = TimeNew
                End If
            Next k
        Next i

        g.Dispose() : ff.Dispose() : TBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Assembles conduction, advection and viscous heating for temperature, with no time term in
    ''' Ek, then fixes prescribed temperatures and solves with Solver1 and Solver2, returning ierror
    ''' from Solver1.
    ''' </summary>
    Private Sub TempAnalysis(ByRef ierror As Integer, ByRef ik As Integer, ByVal mbht As Integer)

        Dim mi, mj, kj, jj, kk, ii As Integer
        Dim i, j As Integer
        Dim nn As Integer
        Dim dd As Double
        Dim nwk, nbb As Integer
        Dim vgu, vj As Double
        Dim uj, DDL0 As Double
        Dim h0, gdd, f0 As Double
        Dim gd0 As Double
        Dim ss, tt, uu, Tx As Double
        Dim fleft As Double

        If KindElem = 0 Then
            nwk = 20
        End If

        ' Tk rows 1 to Npoint are cleared over all 2*mbht-1 band columns before assembly.
        nbb = mbht * 2 - 1
        DDL0 = Rou * Ctherm
        For i = 1 To Npoint
            Tf(i) = 0.0
            For j = 1 To nbb
                Tk(i, j) = 0.0
            Next j
        Next i
        If Nflux > 0 Then
            ' HeatFluxSet runs after the clearing loop, so whatever it puts into Tk or Tf is kept.
            HeatFluxSet()
        End If
        kj = 0
        For mi = 1 To Nelem
            For jj = 1 To nwk
                For kk = 1 To nwk
                    Ek(jj, kk) = 0.0
                Next kk
            Next jj

            CalcPrep(mi)

            If KindElem = 0 Then
                nn = 0
                For jj = 1 To Ngaus
                    ss = PosGaus(jj)
                    For kk = 1 To Ngaus
                        tt = PosGaus(kk)
                        For ii = 1 To Ngaus
                            uu = PosGaus(ii)
                            nn = nn + 1
                            ShapeFunc(1, ss, tt, uu)
                            JacobElem(mi, 1, nn, gdd)
                            ' gdd serves both as dj for ShearRate and as the volume factor in h0;
                            ' gd0 receives bf and f0 the shear rate, which drives ViscEqua.
                            ShearRate(gd0, gdd, f0)

                            dd = Rmyu
                            If Kvisc > 0 Then
                                Tx = TG(nn)
                                ViscEqua(dd, f0, Tx)
                            End If
                            h0 = gdd * WeightG(jj) * WeightG(kk) * WeightG(ii)
                            dd = dd * gd0
                            For i = 1 To 20
                                For j = 1 To 20
                                    ' uj pairs the gradient arrays of nodes i and j for conduction
                                    ' scaled by Rlamda, while vj weights the velocity at point nn
                                    ' dotted with node j's gradient by Shape(i), scaled by
                                    ' Rou*Ctherm; that term makes Ek unsymmetric, which the
                                    ' two-sided band of Solver1 accepts.
                                    uj = Dx(i) * Dx(j) + Dy(i) * Dy(j) + Dz(i) * Dz(j)
                                    vgu = UG(nn) * Dx(j) + VG(nn) * Dy(j) + WG(nn) * Dz(j)
                                    vj = Shape(i) * vgu
                                    '//Liquid
                                    Ek(i, j) = Ek(i, j) + (Rlamda * uj + DDL0 * vj) * h0
                                Next j
                                ' The right-hand side gets Shape(i) times viscosity times bf times
                                ' h0, spreading viscous heating over the element's nodes.
                                mj = NPrefT(i)
                                '//Liquid
                                Tf(mj) = Tf(mj) + Shape(i) * dd * h0
                            Next i
                        Next ii
                    Next kk
                Next jj
            End If

            Store2(mbht)

            If kj < 99 Then
                kj = kj + 1
            Else
                System.Windows.Forms.Application.DoEvents()
                kj = 0
            End If
        Next mi

        '// CONSTANT Temp.
        For ii = 1 To Npoint
            ' Prescribed temperatures are applied only after every element is stored, so
            ' RestCond's zeroing is not undone.
            If NTrest(ii) > 0 Then
                fleft = TempFix(ii)
                RestCond(ii, mbht, Npoint, fleft)
            End If
        Next ii

        System.Windows.Forms.Application.DoEvents()
        ' Solver1 leaves row Npoint unscaled, so its value is divided by the diagonal before back
        ' substitution; after a pivot error both steps are skipped and Tf is left partly
        ' eliminated.
        Solver1(ierror, mbht, Npoint)
        If ierror >= 0 Then
            Tf(Npoint) = Tf(Npoint) / Tk(Npoint, mbht)

            System.Windows.Forms.Application.DoEvents()
            Solver2(mbht, Npoint)
        End If

    End Sub

End Class
