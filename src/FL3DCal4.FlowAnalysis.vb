' Assembles and solves the banded finite-element system for a 3D flow model, and supplies the
' helpers its iteration loop uses. FlowAnalysis and FlowAnalysisT build the whole system in one
' pass. FlowAnalysisD and FlowAnalysisTD build it block by block when NDmatrix > 1. In every
' variant, each element goes through ElemMatrix to fill the shared element arrays, then
' Store/StoreD adds them into Tk (band rows) and Tf (right side), fixed values are imposed, and
' the Solver1/Solver2 family is called on Tk/Tf. The other routines measure change between
' iterations, element size, and evaluate a small two-layer network from the shared weights WM and
' W.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Public Class FL3DCal4
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Dumps every row of the band matrix to Flow3Ddebug.dat under DirOpen, five values per printed
	''' line, then halts at Stop. Example: with mbh = 4 the band is 7 wide, so each row prints one
	''' line of 5 values and one of 2.
	''' </summary>
	Private Sub DebugTK(ByVal nx As Integer, ByVal mbh As Integer)
		Dim sLine As String = ""
		Dim fileName As String
		Dim i, cnt As Integer
		Dim fno As Integer = FreeFile()
		fileName = FL3DCom.DirOpen & "\Flow3Ddebug.dat"
		FileOpen(fno, fileName, OpenMode.Output)
		Dim j As Integer
		Dim nband As Integer = 2 * mbh - 1
		For i = 1 To nx
			sLine = "行" & Str(i)
			WriteLine(fno, sLine)
			cnt = 0
			For j = 1 To nband
				If cnt = 0 Then
					sLine = Str(Tk(i, j))
				Else
					sLine = sLine & ",  " & Str(Tk(i, j))
				End If
				If cnt = 4 Then
					PrintLine(fno, sLine)
					cnt = 0
				Else
					cnt = cnt + 1
				End If
			Next j
			' Prints the leftover values when the band width is not a multiple of five.
			If cnt <> 0 Then
				PrintLine(fno, sLine)
			End If
		Next i
		FileClose(fno)
		Stop
	End Sub

	''' <summary>
	''' Returns the largest absolute difference between Tff and Tffx over the first three components
	''' of each node. Lcomp maps a node component to its equation number, and components with no
	''' equation (ieq &lt;= 0) are skipped. Example: Ndim = 4, ip = 2 gives ibase = 5, so entries 5,
	''' 6 and 7 are checked.
	''' </summary>
	Private Sub DvelCalc(ByRef dvelx As Double)
		dvelx = 0
		Dim ip, ibase, ieq, k As Integer
		Dim dv As Double
		For ip = 1 To FL3DCom.Npoint
			ibase = FL3DCom.Ndim * (ip - 1) + 1
			For k = 0 To 2
				ieq = FL3DCom.Lcomp(ibase + k)
				If ieq > 0 Then
					dv = Abs(FL3DCom.Tff(ieq) - FL3DCom.Tffx(ieq))
					If dv > dvelx Then
						dvelx = dv
					End If
				End If
			Next k
		Next ip
	End Sub

	''' <summary>
	''' Gives each element a size: the diameter of the sphere with the element's volume, d =
	''' (6V/pi)^(1/3). The exponent is 0.3333 and pi is 3.141593. Example: V = 1 gives about 1.2407.
	''' </summary>
	Private Sub ElemLengthCalc()
		ReDim HElem(FL3DCom.Nelem)
		Dim ie, i, j, k, ig As Integer
		Dim detJ As Double
		Dim dv, xi, eta, zeta, vol As Double
		For ie = 1 To FL3DCom.Nelem
			CalcPrep(ie)
			vol = 0
			' Volume is summed over the Ngaus^3 Gauss points only for KindElem = 0. For any other
			' kind vol stays 0 and HElem is 0.
			If FL3DCom.KindElem = 0 Then
				ig = 0
				For i = 1 To FL3DCom.Ngaus
					xi = FL3DCom.PosGaus(i)
					For j = 1 To FL3DCom.Ngaus
						eta = FL3DCom.PosGaus(j)
						For k = 1 To FL3DCom.Ngaus
							zeta = FL3DCom.PosGaus(k)
							' ig numbers the quadrature points in i, j, k order, and JacobElem
							' receives that index.
							ig = ig + 1
							FL3DCom.ShapeFunc(ShpFnc.eShapeFnc, xi, eta, zeta)
							FL3DCom.JacobElem(ie, IJacobSw.Ijacob1Do, ig, detJ)
							dv = detJ * FL3DCom.WeightG(i) * FL3DCom.WeightG(j) * FL3DCom.WeightG(k)
							vol = vol + dv
						Next k
					Next j
				Next i
			End If
			HElem(ie) = CSng((6 * vol / 3.141593!) ^ 0.3333)
		Next ie
	End Sub

	''' <summary>
	''' Prepares one element for assembly. It clears the element arrays, runs CalcPrep (steady,
	''' Mstat = 0) or CalcPrepT, then CalcParam, and then builds the coefficient matrices. In block
	''' mode it returns early with kset = 0 when the element has no equation in the current row
	''' window. In single-pass mode kset is not touched.
	''' </summary>
	Private Sub ElemMatrix(ByVal ie As Integer, ByVal kindvisc As Integer, ByVal mtg As Integer, ByVal mbh As Integer, ByVal nbase As Integer, ByVal i1 As Integer, ByVal i2 As Integer, ByRef kset As Integer)
		Dim i, ifound, ieq, j, ilow, ihigh, nnode As Integer
		' nnode is set only for KindElem = 0. Otherwise it stays 0, the clearing loops do nothing
		' and no coefficient matrix is built.
		If FL3DCom.KindElem = 0 Then
			nnode = 20
		End If
		For i = 1 To Nvf
			For j = 1 To Nvf
				Ek(i, j) = 0
			Next j
		Next i
		For i = 1 To nnode
			RM(i) = 0
			For j = 1 To nnode
				Bkx(i, j) = 0
				Bky(i, j) = 0
				Bkz(i, j) = 0
				Exx(i, j) = 0
				Exy(i, j) = 0
				Exz(i, j) = 0
				Eyx(i, j) = 0
				Eyy(i, j) = 0
				Eyz(i, j) = 0
				Ezx(i, j) = 0
				Ezy(i, j) = 0
				Ezz(i, j) = 0
				Hsx(i, j) = 0
				Hsy(i, j) = 0
				Hsz(i, j) = 0
				Hx(i, j) = 0
				Hy(i, j) = 0
				Hz(i, j) = 0
				Hp(i, j) = 0
			Next j
			For j = 1 To 4
				ForceB(i, j) = 0
			Next j
		Next i
		If FL3DCom.Mstat = 0 Then
			CalcPrep(ie)
		Else
			CalcPrepT(ie)
		End If
		CalcParam(ie, kindvisc)
		If FL3DCom.NDmatrix > 1 Then
			kset = 1
			ifound = 0
			' The window reaches mbh - 1 rows before the block's first row, because equations
			' there still couple into the block. Example: nbase = 100, i1 = 7, i2 = 50, mbh = 4
			' gives ilow = 104 and ihigh = 150.
			ilow = nbase + i1 - mbh + 1
			If ilow < 1 Then
				ilow = 1
			End If
			ihigh = nbase + i2
			For i = 1 To Nvf
				ieq = FL3DCom.NPrefer(i)
				If ilow <= ieq And ieq <= ihigh Then
					ifound = 1
					Exit For
				End If
			Next i
			If ifound = 0 Then
				kset = 0
				Exit Sub
			End If
		End If
		If FL3DCom.Mstat = 0 Then
			If FL3DCom.KindElem = 0 Then
				CoefMatrix(ie, kindvisc, mtg)
			End If
		Else
			If FL3DCom.KindElem = 0 Then
				CoefMatrixT(ie, kindvisc, mtg)
			End If
		End If
	End Sub

	''' <summary>
	''' Feed-forward pass through two layers. Each of the MCell hidden cells weights buf(1..Ninp) by
	''' WM, subtracts the threshold WM(j, Ninp+1) and applies Ftrans. The output does the same with
	''' W and W(MCell+1). The shared TfM is overwritten.
	''' </summary>
	Private Function Evaluate(ByVal buf() As Single) As Single
		Dim i, j As Integer
		Dim s As Single
		For j = 1 To MCell
			s = 0
			For i = 1 To Ninp
				s = s + buf(i) * WM(j, i)
			Next i
			s = s - WM(j, Ninp + 1)
			TfM(j) = FL3DCom.Ftrans(s)
		Next j
		s = 0
		For j = 1 To MCell
			s = s + TfM(j) * W(j)
		Next j
		s = s - W(MCell + 1)
		Return FL3DCom.Ftrans(s)
	End Function

	''' <summary>
	''' Computes re = vmax * L / (Rmyu/Rou), where vmax is the larger of |VarMax(1)| and |VarMax(2)|
	''' and L is the smallest extent of the model box. It also gives three scores from 0 to 10. e1 =
	''' 20 - ikb clamped to 0..10 when iconv is nonzero, so ikb = 14 gives 6 and ikb = 5 gives 10.
	''' </summary>
	Private Sub Evaluation(ByVal iconv As Integer, ByVal ikb As Integer, ByRef e1 As Single, ByRef e2 As Single, ByRef e3 As Single, ByRef re As Single, ByVal zdv As Single)
		Dim vmax, wk1, wk2, wk3, e2low, e2high, e3low, e3high As Single
		Dim amax(3) As Single
		Dim amin(3) As Single
		vmax = Abs(VarMax(1))
		wk1 = Abs(VarMax(2))
		If wk1 > vmax Then
			vmax = wk1
		End If
		wk1 = FL3DCom.Rmyu / FL3DCom.Rou
		FL3DCom.AxisCheckS(amax, amin)
		wk2 = amax(1) - amin(1)
		wk3 = amax(2) - amin(2)
		If wk3 < wk2 Then
			wk2 = wk3
		End If
		wk3 = amax(3) - amin(3)
		If wk3 < wk2 Then
			wk2 = wk3
		End If
		re = vmax * wk2 / wk1
		If iconv = 0 Then
			e1 = 0
		Else
			e1 = 20 - ikb
			If e1 > 10 Then
				e1 = 10
			ElseIf e1 < 0 Then
				e1 = 0
			End If
		End If
		e2low = 0.002!
		e2high = 0.02!
		' e2 scores the relative gap between Zq(1) and Zq(2). It is 10 below 0.002 and 0 above
		' 0.02, and linear between. Example: a gap of 0.01 gives (0.02 - 0.01) / 0.002 = 5.
		wk1 = CSng(0.5 * (Zq(1) + Zq(2)))
		wk2 = Abs(Zq(1) - Zq(2)) / wk1
		If wk2 < e2low Then
			e2 = 10
		ElseIf wk2 > e2high Then
			e2 = 0
		Else
			e2 = (e2high - wk2) / e2low
		End If
		e3low = 0.001!
		e3high = 0.01!
		' e3 scores zdv relative to vmax the same way. Example: 0.005 gives (0.01 - 0.005) / 0.001
		' = 5.
		wk3 = zdv / vmax
		If wk3 < e3low Then
			e3 = 10
		ElseIf wk3 > e3high Then
			e3 = 0
		Else
			e3 = (e3high - wk3) / e3low
		End If
	End Sub

	''' <summary>
	''' Single-pass assembly and solve. Tk and Tf must be zeroed first because Store accumulates
	''' into them. ik = 1 selects kindvisc 0 and mtg 0, and any other ik selects 1 and 1.
	''' </summary>
	Private Sub FlowAnalysis(ByRef ierror As Integer, ByVal ik As Integer, ByVal mbh As Integer)
		Dim msg, tim As String
		Dim i, icnt, ie, j, kset, ieq, kindvisc, nband, mtg As Integer
		Dim val As Double
		Dim g As Graphics = PictureBox2.CreateGraphics()
		Dim fnt As New System.Drawing.Font("ＭＳ ゴシック", 9)
		Dim br As Brush = New SolidBrush(Color.Black)
		tim = ""
		nband = 2 * mbh - 1
		For i = 1 To Neff
			Tf(i) = 0
			For j = 1 To nband
				Tk(i, j) = 0
			Next j
		Next i
		If ik = 1 Then
			kindvisc = 0
			mtg = 0
		Else
			kindvisc = 1
			mtg = 1
		End If
		icnt = 0
		For ie = 1 To FL3DCom.Nelem
			msg = "要素" & Str(ie) & "   "
			FL3DCom.TimCal(1, tim)
			msg = msg & tim
			g.Clear(Color.White)
			g.DrawString(msg, fnt, br, 1, 1)
			kset = 0
			ElemMatrix(ie, kindvisc, mtg, mbh, 0, 0, 0, kset)
			Store(mbh)
			' The window is kept responsive by calling DoEvents on every 100th element.
			If icnt < 99 Then
				icnt = icnt + 1
			Else
				Application.DoEvents()
				icnt = 0
			End If
		Next ie
		For i = 1 To NBvar
			ieq = KBfix(i)
			val = VBfix(i)
			' Fixed values with KBkind > 0 are scaled by RatePress1 when Kreverse > 0, before
			' RestCond applies them to equation ieq.
			If FL3DCom.Kreverse > 0 And KBkind(i) > 0 Then
				val = val * RatePress1
			End If
			RestCond(ieq, mbh, Neff, val)
		Next i
		Application.DoEvents()
		Solver1(ierror, mbh, Neff)
		If ierror >= 0 Then
			' Column mbh is the diagonal of the band storage. The last right-hand entry is divided
			' by it before Solver2 runs, and only when Solver1 reports ierror >= 0.
			Tf(Neff) = Tf(Neff) / Tk(Neff, mbh)
			Application.DoEvents()
			Solver2(mbh, Neff)
		End If
		g.Dispose() : fnt.Dispose() : br.Dispose()
	End Sub

	''' <summary>
	''' Block-partitioned assembly and solve. Each pass nblk (from NDmatrix down to 1) covers
	''' equations 1..neq and reassembles blocks 1..nblk from scratch, so NDmatrix = 3 gives 3 + 2 +
	''' 1 = 6 sweeps over all elements. Each pass ends with Solver2SD over only its last block.
	''' </summary>
	Private Sub FlowAnalysisD(ByRef ierror As Integer, ByVal ik As Integer, ByVal mh As Integer)
		Dim msg, tim As String
		Dim i, irs, ifs, ire, ife, icnt, ie, j, k, l, ifix, nst, ned, ip, iblk, kindvisc, nblk, kset, mtg, nband, ioff, ilow, ihigh, ilim, neq, nrow As Integer
		Dim val As Double
		Dim g As Graphics = PictureBox2.CreateGraphics()
		Dim fnt As New System.Drawing.Font("ＭＳ ゴシック", 9)
		Dim br As Brush = New SolidBrush(Color.Black)
		Application.DoEvents()
		tim = ""
		nband = 2 * mh - 1
		For nblk = FL3DCom.NDmatrix To 1 Step -1
			If nblk = FL3DCom.NDmatrix Then
				neq = Neff
			Else
				neq = NxF * nblk
			End If
			For i = 1 To neq
				Tf(i) = 0
			Next i
			For iblk = 1 To nblk
				' Rows of Tk are local to the block: row i is equation ioff + i. Every block but
				' the last holds NxF rows plus an overlap of nband - 1 rows. Example: NxF = 100
				' and mh = 3 give nband = 5, ire = 104 and ife = 102.
				ioff = NxF * (iblk - 1)
				If iblk = 1 Then
					irs = 1
					ifs = 1
				Else
					irs = nband
					ifs = mh
				End If
				If iblk < nblk Then
					ire = NxF + nband - 1
					ife = NxF + mh - 1
				Else
					ire = neq - ioff
					ife = ire
				End If
				' The previous block's overlap rows (NxF + 1 onward) become rows 1..nband-1 of
				' this block. Only rows from irs on are cleared, so the first block clears
				' everything.
				If iblk > 1 Then
					For i = 1 To nband - 1
						j = NxF + i
						For k = 1 To nband
							Tk(i, k) = Tk(j, k)
						Next k
					Next i
				End If
				For i = irs To ire
					For k = 1 To nband
						Tk(i, k) = 0
					Next k
				Next i
				If iblk < nblk Then
					nrow = NxF
				Else
					nrow = ire
				End If
				ilow = ioff + ifs
				ihigh = ioff + ife
				ilim = ihigh + mh - 1
				If ilim > neq Then
					ilim = neq
				End If
				If ik = 1 Then
					kindvisc = 0
					mtg = 0
				Else
					kindvisc = 1
					mtg = 1
				End If
				Application.DoEvents()
				icnt = 0
				For ie = 1 To FL3DCom.Nelem
					msg = "要素" & Str(ie) & "   "
					FL3DCom.TimCal(1, tim)
					msg = msg & tim
					g.Clear(Color.White)
					g.DrawString(msg, fnt, br, 1, 1)
					ElemMatrix(ie, kindvisc, mtg, mh, ioff, irs, ire, kset)
					If kset > 0 Then
						StoreD(mh, ioff, irs, ire)
					End If
					If icnt < 99 Then
						icnt = icnt + 1
					Else
						Application.DoEvents()
						icnt = 0
					End If
				Next ie
				For i = 1 To NBvar
					ifix = KBfix(i)
					' A fixed equation in the window becomes an identity row with Tf = val. In
					' every other row up to ilim, its column k = ifix + mh - j is moved to the
					' right side and zeroed. Example: mh = 3, ifix = 50 gives k = 5 for j = 48 and
					' k = 1 for j = 52, while j = 53 gives k = 0 and is skipped.
					If ilow <= ifix And ifix <= ihigh Then
						val = VBfix(i)
						If FL3DCom.Kreverse > 0 And KBkind(i) > 0 Then
							val = val * RatePress1
						End If
						For j = ioff + 1 To ilim
							ip = j - ioff
							If j = ifix Then
								For k = 1 To nband
									If k = mh Then
										Tk(ip, k) = 1
									Else
										Tk(ip, k) = 0
									End If
								Next k
								Tf(j) = val
							Else
								k = ifix + mh - j
								If k > 0 And k <= nband Then
									Tf(j) = Tf(j) - Tk(ip, k) * val
									Tk(ip, k) = 0
								End If
							End If
						Next j
					End If
				Next i
				' In a shortened pass, the last rows still couple to equations beyond neq. Tf was
				' cleared only up to neq, so those entries still hold values from the previous,
				' longer pass, and the upper-band terms (column l) are moved to the right side.
				' Example: mh = 3, nrow = 100, ifix = 99 uses k = 3, equation ioff + 101, l = 5.
				If nblk < FL3DCom.NDmatrix And iblk = nblk Then
					For ifix = nrow - mh + 2 To nrow
						For k = nrow - ifix + 2 To mh
							ip = ioff + ifix
							j = ip + k - 1
							l = k + mh - 1
							Tf(ip) = Tf(ip) - Tk(ifix, l) * Tf(j)
							Tk(ifix, l) = 0
						Next k
					Next ifix
				End If
				nst = ioff + 1
				ned = ioff + nrow
				' Non-last blocks pass their overlap rows to Solver1SD as well, so ilim extends mh
				' - 1 past nrow.
				If iblk < nblk Then
					ilim = nrow + mh - 1
				Else
					ilim = nrow
				End If
				Solver1SD(ierror, mh, nst, ned, ilim)
				Application.DoEvents()
			Next iblk
			ioff = NxF * (nblk - 1)
			nst = ioff + 1
			ned = neq
			Solver2SD(mh, nst, ned)
			Application.DoEvents()
		Next nblk
		g.Dispose() : fnt.Dispose() : br.Dispose()
	End Sub

	''' <summary>
	''' Time-stepping version of FlowAnalysis. kindvisc is always 1, and mtg is 0 only when KindFlow
	''' and Kconv are both 0. Fixed values are applied without the RatePress1 scaling.
	''' </summary>
	Private Sub FlowAnalysisT(ByRef ierror As Integer, ByVal mbh As Integer)
		Dim msg, tim As String
		Dim i, icnt, ie, j, kset, ieq, kindvisc, nband, mtg As Integer
		Dim val As Double
		Dim ratio As Single
		Dim g As Graphics = PictureBox2.CreateGraphics()
		Dim fnt As New System.Drawing.Font("ＭＳ ゴシック", 9)
		Dim br As Brush = New SolidBrush(Color.Black)
		tim = ""
		nband = 2 * mbh - 1
		For i = 1 To Neff
			Tf(i) = 0
			For j = 1 To nband
				Tk(i, j) = 0
			Next j
		Next i
		kindvisc = 1
		If FL3DCom.KindFlow = 0 And FL3DCom.Kconv = 0 Then
			mtg = 0
		Else
			mtg = 1
		End If
		' Starts at 1.0E+32, so the step check below fires only if the value is lowered during
		' element assembly.
		RateMAmax = 1.0E+32!
		icnt = 0
		For ie = 1 To FL3DCom.Nelem
			msg = "要素" & Str(ie) & "   "
			FL3DCom.TimCal(1, tim)
			msg = msg & tim
			g.Clear(Color.White)
			g.DrawString(msg, fnt, br, 1, 1)
			kset = 0
			ElemMatrix(ie, kindvisc, mtg, mbh, 0, 0, 0, kset)
			Store(mbh)
			If icnt < 99 Then
				icnt = icnt + 1
			Else
				Application.DoEvents()
				icnt = 0
			End If
		Next ie
		If FL3DCom.Dtime > RateMAmax Then
			ratio = FL3DCom.Dtime / RateMAmax
			msg = "計算時間間隔が" & Str(ratio) & "倍ぐらい大き過ぎます！"
			MsgBox(msg, MsgBoxStyle.OkOnly, "計算エラー")
			End
		End If
		For i = 1 To NBvar
			ieq = KBfix(i)
			val = VBfix(i)
			RestCond(ieq, mbh, Neff, val)
		Next i
		Application.DoEvents()
		Solver1(ierror, mbh, Neff)
		If ierror >= 0 Then
			Tf(Neff) = Tf(Neff) / Tk(Neff, mbh)
			Application.DoEvents()
			Solver2(mbh, Neff)
		End If
		g.Dispose() : fnt.Dispose() : br.Dispose()
	End Sub

	''' <summary>
	''' Block version of FlowAnalysisT. It follows FlowAnalysisD step for step, but checks the time
	''' step after each block's assembly. RateMAmax is reset only once, before all passes.
	''' </summary>
	Private Sub FlowAnalysisTD(ByRef ierror As Integer, ByVal mh As Integer)
		Dim msg, tim As String
		Dim i, irs, ifs, ire, ife, icnt, ie, j, k, l, ifix, nst, ned, ip, iblk, kindvisc, nblk, kset, mtg, nband, ioff, ilow, ihigh, ilim, neq, nrow As Integer
		Dim val As Double
		Dim ratio As Single
		Dim g As Graphics = PictureBox2.CreateGraphics()
		Dim fnt As New System.Drawing.Font("ＭＳ ゴシック", 9)
		Dim br As Brush = New SolidBrush(Color.Black)
		kindvisc = 1
		If FL3DCom.KindFlow = 0 And FL3DCom.Kconv = 0 Then
			mtg = 0
		Else
			mtg = 1
		End If
		RateMAmax = 1.0E+32!
		Application.DoEvents()
		tim = ""
		nband = 2 * mh - 1
		For nblk = FL3DCom.NDmatrix To 1 Step -1
			If nblk = FL3DCom.NDmatrix Then
				neq = Neff
			Else
				neq = NxF * nblk
			End If
			For i = 1 To neq
				Tf(i) = 0
			Next i
			For iblk = 1 To nblk
				ioff = NxF * (iblk - 1)
				If iblk = 1 Then
					irs = 1
					ifs = 1
				Else
					irs = nband
					ifs = mh
				End If
				If iblk < nblk Then
					ire = NxF + nband - 1
					ife = NxF + mh - 1
				Else
					ire = neq - ioff
					ife = ire
				End If
				If iblk > 1 Then
					For i = 1 To nband - 1
						j = NxF + i
						For k = 1 To nband
							Tk(i, k) = Tk(j, k)
						Next k
					Next i
				End If
				For i = irs To ire
					For k = 1 To nband
						Tk(i, k) = 0
					Next k
				Next i
				If iblk < nblk Then
					nrow = NxF
				Else
					nrow = ire
				End If
				ilow = ioff + ifs
				ihigh = ioff + ife
				ilim = ihigh + mh - 1
				If ilim > neq Then
					ilim = neq
				End If
				Application.DoEvents()
				icnt = 0
				For ie = 1 To FL3DCom.Nelem
					msg = "要素" & Str(ie) & "   "
					FL3DCom.TimCal(1, tim)
					msg = msg & tim
					g.Clear(Color.White)
					g.DrawString(msg, fnt, br, 1, 1)
					ElemMatrix(ie, kindvisc, mtg, mh, ioff, irs, ire, kset)
					If kset > 0 Then
						StoreD(mh, ioff, irs, ire)
					End If
					If icnt < 99 Then
						icnt = icnt + 1
					Else
						Application.DoEvents()
						icnt = 0
					End If
				Next ie
				If FL3DCom.Dtime > RateMAmax Then
					ratio = FL3DCom.Dtime / RateMAmax
					msg = "計算時間間隔が" & Str(ratio) & "倍ぐらい大き過ぎます！"
					MsgBox(msg, MsgBoxStyle.OkOnly, "計算エラー")
					End
				End If
				For i = 1 To NBvar
					ifix = KBfix(i)
					If ilow <= ifix And ifix <= ihigh Then
						val = VBfix(i)
						If FL3DCom.Kreverse > 0 And KBkind(i) > 0 Then
							val = val * RatePress1
						End If
						For j = ioff + 1 To ilim
							ip = j - ioff
							If j = ifix Then
								For k = 1 To nband
									If k = mh Then
										Tk(ip, k) = 1
									Else
										Tk(ip, k) = 0
									End If
								Next k
								Tf(j) = val
							Else
								k = ifix + mh - j
								If k > 0 And k <= nband Then
									Tf(j) = Tf(j) - Tk(ip, k) * val
									Tk(ip, k) = 0
								End If
							End If
						Next j
					End If
				Next i
				If nblk < FL3DCom.NDmatrix And iblk = nblk Then
					For ifix = nrow - mh + 2 To nrow
						For k = nrow - ifix + 2 To mh
							ip = ioff + ifix
							j = ip + k - 1
							l = k + mh - 1
							Tf(ip) = Tf(ip) - Tk(ifix, l) * Tf(j)
							Tk(ifix, l) = 0
						Next k
					Next ifix
				End If
				nst = ioff + 1
				ned = ioff + nrow
				If iblk < nblk Then
					ilim = nrow + mh - 1
				Else
					ilim = nrow
				End If
				Solver1SD(ierror, mh, nst, ned, ilim)
				Application.DoEvents()
			Next iblk
			ioff = NxF * (nblk - 1)
			nst = ioff + 1
			ned = neq
			Solver2SD(mh, nst, ned)
			Application.DoEvents()
		Next nblk
		g.Dispose() : fnt.Dispose() : br.Dispose()
	End Sub

	''' <summary>
	''' Over the first Npoint entries, returns the largest |Tf| in aat and the largest change from
	''' Told in bbt.
	''' </summary>
	Private Sub FluctCheckT(ByRef aat As Double, ByRef bbt As Double)
		aat = 0
		bbt = 0
		Dim i As Integer
		Dim tabs, tdif As Double
		For i = 1 To FL3DCom.Npoint
			tabs = Abs(Tf(i))
			tdif = Abs(Tf(i) - Told(i))
			If tabs > aat Then
				aat = tabs
			End If
			If tdif > bbt Then
				bbt = tdif
			End If
		Next i
	End Sub

	''' <summary>
	''' bb is the largest change of any velocity equation from Vold. bba is the largest velocity
	''' magnitude times EpsCalc, a tolerance that scales with the solution. The components are
	''' located the same way as in DvelCalc.
	''' </summary>
	Private Sub FluctCheckV(ByRef bb As Double, ByRef bba As Double)
		Dim k, ip, ibase, ieq As Integer
		Dim vmax As Double = 0
		bb = 0
		Dim vabs, vdif As Double
		For ip = 1 To FL3DCom.Npoint
			ibase = FL3DCom.Ndim * (ip - 1) + 1
			For k = 0 To 2
				ieq = FL3DCom.Lcomp(ibase + k)
				If ieq > 0 Then
					vabs = Abs(Tf(ieq))
					vdif = Abs(Tf(ieq) - Vold(ieq))
					If vabs > vmax Then
						vmax = vabs
					End If
					If vdif > bb Then
						bb = vdif
					End If
				End If
			Next k
		Next ip
		bba = vmax * FL3DCom.EpsCalc
	End Sub

	''' <summary>
	''' Same two-layer pass as Evaluate, but the input is row i of DSet.
	''' </summary>
	Private Function Forward(ByVal i As Integer) As Single
		Dim k, j As Integer
		Dim s As Single
		For j = 1 To MCell
			s = 0
			For k = 1 To Ninp
				s = s + DSet(i, k) * WM(j, k)
			Next k
			s = s - WM(j, Ninp + 1)
			TfM(j) = FL3DCom.Ftrans(s)
		Next j
		s = 0
		For j = 1 To MCell
			s = s + TfM(j) * W(j)
		Next j
		s = s - W(MCell + 1)
		Return FL3DCom.Ftrans(s)
	End Function
End Class
