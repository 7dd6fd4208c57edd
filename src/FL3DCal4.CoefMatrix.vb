' Builds the 80×80 element matrix Ek and the right-hand side ForceB for one 20-node hexahedral
' element, using Gauss quadrature over shared FL3DCom state. It also picks a Courant-type ratio by
' random search, and dumps Ek or Tf to a text file. CoefMatrixOrig assembles the steady form and
' CoefMatrixT the time-stepped form. Both only add into the node-pair blocks (Bkx…Hp, Exx…Ezz,
' ForceB, and RM for the timed form), then copy the blocks into Ek with four unknowns per node.
' The blocks must therefore be cleared by the caller before each element. In the timed form,
' RateMAmax can only decrease, so it needs a large starting value.
Imports VB = Microsoft.VisualBasic
Partial Public Class FL3DCal4
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Steady element assembly for element ie. kindvisc&gt;0 allows viscosity to vary with shear
	''' rate and temperature, and mtg&gt;0 adds the convective blocks E and their stabilisation
	''' terms. Each quadrature point adds its weighted contribution into the node-pair blocks. After
	''' all points, the blocks are scattered into Ek.
	''' </summary>
	Sub CoefMatrixOrig(ByVal ie As Integer, ByVal kindvisc As Integer, ByVal mtg As Integer)
		Dim iv, ja, ka As Integer
		Dim [IS] As Integer
		Dim ip, k2, jp As Integer
		Dim jq, kq, mq As Integer
		Dim jv, lq As Integer
		Dim iq, nq As Integer
		Dim Coef, SumC, CoefP As Double
		Dim eta, xi, zeta As Double
		Dim DETJ, DVJP As Double
		Dim p1, p2 As Double
		Dim DshpX, DshpY, DshpZ As Double
		Dim DshpXY As Double
		Dim Vis, DCoef1 As Double
		Dim PDvis, Srate, Dui As Double
		Dim Sden As Double
		Dim Sds As Double
		Dim TempG As Double
		Dim sumP(3), dpt(3), spt(3) As Double
		Dim DiSum(20) As Double
		
		' mq numbers the quadrature points 1..Ngaus³ in loop order; JacobElem and TG(mq) are
		' indexed by this counter.
		mq = 0
		For jq = 1 To FL3DCom.Ngaus
			eta = FL3DCom.PosGaus(jq)
			For kq = 1 To FL3DCom.Ngaus
				xi = FL3DCom.PosGaus(kq)
				For lq = 1 To FL3DCom.Ngaus
					zeta = FL3DCom.PosGaus(lq)
					mq = mq + 1
					' These three calls run in this order at every point and fill the shared
					' FL3DCom arrays read below (Shape, Dx/Dy/Dz, RinvJT and the second-derivative
					' arrays).
					Call FL3DCom.ShapeFunc(ShpFnc.eShapeFnc, eta, xi, zeta)
					Call FL3DCom.JacobElem(ie, IJacobSw.Ijacob1Do, mq, DETJ)
					Call FL3DCom.ShapeFunc2(eta, xi, zeta)
					' Integration weight of this point: the Jacobian determinant times the three
					' one-dimensional weights; for example, if all three weights are 1.0, DVJP
					' equals DETJ.
					DVJP = DETJ * FL3DCom.WeightG(jq) * FL3DCom.WeightG(kq) * FL3DCom.WeightG(lq)
					Vis = FL3DCom.Rmyu
					' Vis keeps the constant Rmyu unless both switches are positive; then ViscEqua
					' replaces it from the shear rate and from either the fixed Tempi or this
					' point's TG(mq).
					If kindvisc > 0 And FL3DCom.Kvisc > 0 Then
						If FL3DCom.Kvisc < 4 Then Call ShearRate(PDvis, DETJ, Srate)
						If FL3DCom.KindTherm = 0 Then
							TempG = FL3DCom.Tempi
						Else 
							TempG = FL3DCom.TG(mq)
						End If
						Call FL3DCom.ViscEqua(Vis, Srate, TempG)
					End If
					' The three accumulators must be zeroed at every point because they are summed
					' over nodes below.
					For ja = 1 To 3
						sumP(ja) = 0.0#
						dpt(ja) = 0.0#
						spt(ja) = 0.0#
					Next 
					' Interpolates the nine nodal PDE values to this point: row r (x,y,z) of the
					' 3×3 field is read from column 3(r−1)+c, and c=1,2,3 goes to sumP, dpt and
					' spt.
					For iv = 1 To 20
                        sumP(1) = sumP(1) + FL3DCom.Shape(iv) * PDE(iv, 1)
                        sumP(2) = sumP(2) + FL3DCom.Shape(iv) * PDE(iv, 4)
                        sumP(3) = sumP(3) + FL3DCom.Shape(iv) * PDE(iv, 7)
                        dpt(1) = dpt(1) + FL3DCom.Shape(iv) * PDE(iv, 2)
                        dpt(2) = dpt(2) + FL3DCom.Shape(iv) * PDE(iv, 5)
                        dpt(3) = dpt(3) + FL3DCom.Shape(iv) * PDE(iv, 8)
                        spt(1) = spt(1) + FL3DCom.Shape(iv) * PDE(iv, 3)
                        spt(2) = spt(2) + FL3DCom.Shape(iv) * PDE(iv, 6)
                        spt(3) = spt(3) + FL3DCom.Shape(iv) * PDE(iv, 9)
                    Next

					' DiSum(jv) will hold the Laplacian of shape function jv, rebuilt from its
					' local second derivatives at this point.
					For jv = 1 To 20
						DiSum(jv) = 0.0#
					Next
					
					' Adds the squared lengths of the RinvJT columns times the pure second
					' derivatives Dss, Dtt and Duu.
					For jv = 1 To 20
						Coef = 0.0#
						For ka = 1 To 3
							Select Case ka
								Case 1
									CoefP = FL3DCom.Dss(jv)
								Case 2
									CoefP = FL3DCom.Dtt(jv)
								Case 3
									CoefP = FL3DCom.Duu(jv)
							End Select
							Coef = Coef + CoefP * (FL3DCom.RinvJT(1, ka) ^ 2 + FL3DCom.RinvJT(2, ka) ^ 2 + FL3DCom.RinvJT(3, ka) ^ 2)
						Next 
						' The cross terms pair axes (1,2), (2,3) and (3,1) once each through [IS].
						' The factor 2 stands for the symmetric mixed derivative, so the total
						' equals Σ over ip of (Σ_a RinvJT(ip,a)∂_a)² applied to shape jv.
						SumC = 0.0#
						For ka = 1 To 3
							Select Case ka
								Case 1
									[IS] = 2
									CoefP = 2.0# * FL3DCom.Dst(jv)
								Case 2
									[IS] = 3
									CoefP = 2.0# * FL3DCom.Dtu(jv)
								Case 3
									[IS] = 1
									CoefP = 2.0# * FL3DCom.Dus(jv)
							End Select
							Sds = 0.0#
							For ip = 1 To 3
								Sds = Sds + FL3DCom.RinvJT(ip, ka) * FL3DCom.RinvJT(ip, [IS])
							Next 
							SumC = SumC + CoefP * Sds
						Next 
						DiSum(jv) = Coef + SumC
					Next
					
					' iv is the test (row) node; DshpX..DshpZ contract its gradient with the
					' interpolated field and are used only in the mtg>0 branch.
					For iv = 1 To 20
                        DshpX = FL3DCom.Dx(iv) * sumP(1) + FL3DCom.Dy(iv) * sumP(2) + FL3DCom.Dz(iv) * sumP(3)
                        DshpY = FL3DCom.Dx(iv) * dpt(1) + FL3DCom.Dy(iv) * dpt(2) + FL3DCom.Dz(iv) * dpt(3)
                        DshpZ = FL3DCom.Dx(iv) * spt(1) + FL3DCom.Dy(iv) * spt(2) + FL3DCom.Dz(iv) * spt(3)
                        For jv = 1 To 20
                            DshpXY = FL3DCom.Dx(iv) * FL3DCom.Dx(jv) + FL3DCom.Dy(iv) * FL3DCom.Dy(jv) + FL3DCom.Dz(iv) * FL3DCom.Dz(jv)
                            ' The viscous term Vis·∇Ni·∇Nj is the same for all three velocity
                            ' components, so one value feeds Bkx, Bky and Bkz.
                            DCoef1 = Vis * DshpXY * DVJP
                            Bkx(iv, jv) = Bkx(iv, jv) + DCoef1
                            Bky(iv, jv) = Bky(iv, jv) + DCoef1
                            Bkz(iv, jv) = Bkz(iv, jv) + DCoef1
                            ' p1 and p2 hold the same value, so the gradient blocks H and the
                            ' continuity blocks Hs start from the same Ni·∂Nj terms before Hs gets
                            ' its extra stabilisation parts.
                            p1 = FL3DCom.Shape(iv) * DVJP
                            Hx(iv, jv) = Hx(iv, jv) + p1 * FL3DCom.Dx(jv)
                            Hy(iv, jv) = Hy(iv, jv) + p1 * FL3DCom.Dy(jv)
                            Hz(iv, jv) = Hz(iv, jv) + p1 * FL3DCom.Dz(jv)
                            p2 = FL3DCom.Shape(iv) * DVJP
                            Hsx(iv, jv) = Hsx(iv, jv) + p2 * FL3DCom.Dx(jv)
                            Hsy(iv, jv) = Hsy(iv, jv) + p2 * FL3DCom.Dy(jv)
                            Hsz(iv, jv) = Hsz(iv, jv) + p2 * FL3DCom.Dz(jv)
                            ' Stabilisation: subtracts TauPS·Vis/Rou times the Laplacian of Nj,
                            ' weighted by the test-node gradient, from each continuity block.
                            p2 = -TauPS * Vis * DiSum(jv) * DVJP / FL3DCom.Rou
                            Hsx(iv, jv) = Hsx(iv, jv) + FL3DCom.Dx(iv) * p2
                            Hsy(iv, jv) = Hsy(iv, jv) + FL3DCom.Dy(iv) * p2
                            Hsz(iv, jv) = Hsz(iv, jv) + FL3DCom.Dz(iv) * p2
                            ' Pressure-Laplacian stabilisation scaled by TauPS/Rou; this block
                            ' fills the pressure-pressure entry of each node pair.
                            p2 = TauPS * DVJP / FL3DCom.Rou
                            Hp(iv, jv) = Hp(iv, jv) + p2 * DshpXY
                            ' With mtg>0, each E block is the mass-weighted Ni·Nj product times
                            ' one interpolated field component, and Hs gets a TauPS term built
                            ' from DshpX..DshpZ.
                            If mtg > 0 Then
                                Sden = FL3DCom.Rou * FL3DCom.Shape(iv) * FL3DCom.Shape(jv) * DVJP
                                Exx(iv, jv) = Exx(iv, jv) + Sden * sumP(1)
                                Exy(iv, jv) = Exy(iv, jv) + Sden * dpt(1)
                                Exz(iv, jv) = Exz(iv, jv) + Sden * spt(1)
                                Eyx(iv, jv) = Eyx(iv, jv) + Sden * sumP(2)
                                Eyy(iv, jv) = Eyy(iv, jv) + Sden * dpt(2)
                                Eyz(iv, jv) = Eyz(iv, jv) + Sden * spt(2)
                                Ezx(iv, jv) = Ezx(iv, jv) + Sden * sumP(3)
                                Ezy(iv, jv) = Ezy(iv, jv) + Sden * dpt(3)
                                Ezz(iv, jv) = Ezz(iv, jv) + Sden * spt(3)
                                p2 = TauPS * FL3DCom.Shape(jv) * DVJP
                                Hsx(iv, jv) = Hsx(iv, jv) + p2 * DshpX
                                Hsy(iv, jv) = Hsy(iv, jv) + p2 * DshpY
                                Hsz(iv, jv) = Hsz(iv, jv) + p2 * DshpZ
                            End If
                        Next
						' The body force adds Rou·Accel·Ni to the momentum rows and
						' TauPS·Accel·∂Ni/∂x_ka to the continuity row (column 4). Axes with zero
						' acceleration are skipped.
						If FL3DCom.KBodyForce > 0 Then
							For ka = 1 To 3
								If FL3DCom.Accel(ka) <> 0.0# Then
									Sden = FL3DCom.Rou * FL3DCom.Accel(ka) * DVJP
									ForceB(iv, ka) = ForceB(iv, ka) + FL3DCom.Shape(iv) * Sden
									Dui = TauPS * FL3DCom.Accel(ka) * DVJP
									Select Case ka
										Case 1
											p2 = FL3DCom.Dx(iv)
										Case 2
											p2 = FL3DCom.Dy(iv)
										Case 3
											p2 = FL3DCom.Dz(iv)
									End Select
									ForceB(iv, 4) = ForceB(iv, 4) + p2 * Dui
								End If
							Next 
						End If
					Next
				Next
			Next
		Next
		
		' Scatters the 20×20 blocks into Ek with four unknowns per node: rows 4iv−3..4iv are x, y,
		' z momentum and continuity; for example iv=2 gives rows 5, 6, 7 and 8.
		For iv = 1 To 20
			[IS] = 4 * iv - 3
			ip = [IS] + 1
			k2 = [IS] + 2
			jp = [IS] + 3
			For jv = 1 To 20
				nq = 4 * jv - 3
				iq = nq + 1
				jq = nq + 2
				mq = nq + 3
                ' The diagonal velocity blocks combine the viscous part with the diagonal E term;
                ' the off-diagonal velocity couplings come from E only.
                Ek([IS], nq) = Bkx(iv, jv) + Exx(iv, jv)
                Ek([IS], iq) = Exy(iv, jv)
                Ek([IS], jq) = Exz(iv, jv)
                Ek(ip, nq) = Eyx(iv, jv)
                Ek(ip, iq) = Bky(iv, jv) + Eyy(iv, jv)
                Ek(ip, jq) = Eyz(iv, jv)
                Ek(k2, nq) = Ezx(iv, jv)
                Ek(k2, iq) = Ezy(iv, jv)
                Ek(k2, jq) = Bkz(iv, jv) + Ezz(iv, jv)
                ' The fourth column of each node pair couples momentum to pressure through H.
                Ek([IS], mq) = Hx(iv, jv)
                Ek(ip, mq) = Hy(iv, jv)
                Ek(k2, mq) = Hz(iv, jv)
                ' The fourth row holds the continuity equation: Hs for velocities and Hp for
                ' pressure.
                Ek(jp, nq) = Hsx(iv, jv)
                Ek(jp, iq) = Hsy(iv, jv)
                Ek(jp, jq) = Hsz(iv, jv)
                Ek(jp, mq) = Hp(iv, jv)
            Next
		Next
	End Sub
    ''' <summary>
    ''' Time-stepped element assembly. Mass/Dtime goes on the left, and the same mass times the
    ''' previous velocities UEb, VEb, WEb goes into ForceB. Viscous and convective terms are split
    ''' half onto the new unknowns and half onto the old values. Continuity gradients and Hp stay
    ''' fully on the new values. RM also collects a row-summed mass per node.
    ''' </summary>
    Sub CoefMatrixT(ByVal ie As Integer, ByVal kindvisc As Integer, ByVal mtg As Integer)
        Dim iv, ja, ka As Integer
        Dim [IS] As Integer
        Dim ip, k2, jp As Integer
        Dim jq, kq, mq As Integer
        Dim jv, lq As Integer
        Dim iq, nq As Integer
        Dim Coef, SumC, CoefP As Double
        Dim eta, xi, zeta As Double
        Dim DETJ, DVJP As Double
        Dim p1, p2, p3 As Double
        Dim DshpX, DshpY, DshpZ As Double
        Dim DshpXY As Double
        Dim Vis, DCoef1 As Double
        Dim PDvis, Srate, Dui As Double
        Dim Sden As Double
        Dim Sds As Double
        Dim TempG As Double
        Dim sumP(3), dpt(3), spt(3) As Double
        Dim DiSum(20) As Double

        mq = 0
        For jq = 1 To FL3DCom.Ngaus
            eta = FL3DCom.PosGaus(jq)
            For kq = 1 To FL3DCom.Ngaus
                xi = FL3DCom.PosGaus(kq)
                For lq = 1 To FL3DCom.Ngaus
                    zeta = FL3DCom.PosGaus(lq)
                    mq = mq + 1
                    Call FL3DCom.ShapeFunc(ShpFnc.eShapeFnc, eta, xi, zeta)
                    Call FL3DCom.JacobElem(ie, IJacobSw.Ijacob1Do, mq, DETJ)
                    Call FL3DCom.ShapeFunc2(eta, xi, zeta)
                    DVJP = DETJ * FL3DCom.WeightG(jq) * FL3DCom.WeightG(kq) * FL3DCom.WeightG(lq)

                    Vis = FL3DCom.Rmyu
                    If kindvisc > 0 And FL3DCom.Kvisc > 0 Then
                        If FL3DCom.Kvisc < 4 Then Call ShearRate(PDvis, DETJ, Srate)
                        If FL3DCom.KindTherm = 0 Then
                            TempG = FL3DCom.Tempi
                        Else
                            TempG = FL3DCom.TG(mq)
                        End If
                        Call FL3DCom.ViscEqua(Vis, Srate, TempG)
                    End If

                    For ja = 1 To 3
                        sumP(ja) = 0.0#
                        dpt(ja) = 0.0#
                        spt(ja) = 0.0#
                    Next

                    For iv = 1 To 20
                        sumP(1) = sumP(1) + FL3DCom.Shape(iv) * PDE(iv, 1)
                        sumP(2) = sumP(2) + FL3DCom.Shape(iv) * PDE(iv, 4)
                        sumP(3) = sumP(3) + FL3DCom.Shape(iv) * PDE(iv, 7)
                        dpt(1) = dpt(1) + FL3DCom.Shape(iv) * PDE(iv, 2)
                        dpt(2) = dpt(2) + FL3DCom.Shape(iv) * PDE(iv, 5)
                        dpt(3) = dpt(3) + FL3DCom.Shape(iv) * PDE(iv, 8)
                        spt(1) = spt(1) + FL3DCom.Shape(iv) * PDE(iv, 3)
                        spt(2) = spt(2) + FL3DCom.Shape(iv) * PDE(iv, 6)
                        spt(3) = spt(3) + FL3DCom.Shape(iv) * PDE(iv, 9)
                    Next

                    For jv = 1 To 20
                        DiSum(jv) = 0.0#
                    Next

                    For jv = 1 To 20
                        Coef = 0.0
                        For ka = 1 To 3
                            Select Case ka
                                Case 1
                                    CoefP = FL3DCom.Dss(jv)
                                Case 2
                                    CoefP = FL3DCom.Dtt(jv)
                                Case 3
                                    CoefP = FL3DCom.Duu(jv)
                            End Select
                            Coef = Coef + CoefP * (FL3DCom.RinvJT(1, ka) ^ 2 + FL3DCom.RinvJT(2, ka) ^ 2 + FL3DCom.RinvJT(3, ka) ^ 2)
                        Next
                        SumC = 0.0#
                        For ka = 1 To 3
                            Select Case ka
                                Case 1
                                    [IS] = 2
                                    CoefP = 2.0# * FL3DCom.Dst(jv)
                                Case 2
                                    [IS] = 3
                                    CoefP = 2.0# * FL3DCom.Dtu(jv)
                                Case 3
                                    [IS] = 1
                                    CoefP = 2.0# * FL3DCom.Dus(jv)
                            End Select
                            Sds = 0.0#
                            For ip = 1 To 3
                                Sds = Sds + FL3DCom.RinvJT(ip, ka) * FL3DCom.RinvJT(ip, [IS])
                            Next
                            SumC = SumC + CoefP * Sds
                        Next
                        DiSum(jv) = Coef + SumC
                    Next

                    For iv = 1 To 20
                        DshpX = FL3DCom.Dx(iv) * sumP(1) + FL3DCom.Dy(iv) * sumP(2) + FL3DCom.Dz(iv) * sumP(3)
                        DshpY = FL3DCom.Dx(iv) * dpt(1) + FL3DCom.Dy(iv) * dpt(2) + FL3DCom.Dz(iv) * dpt(3)
                        DshpZ = FL3DCom.Dx(iv) * spt(1) + FL3DCom.Dy(iv) * spt(2) + FL3DCom.Dz(iv) * spt(3)
                        For jv = 1 To 20
                            ' RM(iv) sums Rou·Ni·Nj over all jv and all points, without Dtime, and
                            ' is used only for the RateMAmax ratio at the end.
                            Sden = FL3DCom.Rou * FL3DCom.Shape(iv) * FL3DCom.Shape(jv) * DVJP
                            RM(iv) = RM(iv) + Sden
                            ' The mass term over Dtime goes on the velocity diagonal, and the same
                            ' term times the previous velocities goes into ForceB, so a state with
                            ' no other forcing reproduces the old velocities.
                            Sden = FL3DCom.Rou * FL3DCom.Shape(iv) * FL3DCom.Shape(jv) * DVJP / FL3DCom.Dtime
                            Bkx(iv, jv) = Bkx(iv, jv) + Sden
                            Bky(iv, jv) = Bky(iv, jv) + Sden
                            Bkz(iv, jv) = Bkz(iv, jv) + Sden
                            ForceB(iv, 1) = ForceB(iv, 1) + Sden * FL3DCom.UEb(jv)
                            ForceB(iv, 2) = ForceB(iv, 2) + Sden * FL3DCom.VEb(jv)
                            ForceB(iv, 3) = ForceB(iv, 3) + Sden * FL3DCom.WEb(jv)
                            DshpXY = FL3DCom.Dx(iv) * FL3DCom.Dx(jv) + FL3DCom.Dy(iv) * FL3DCom.Dy(jv) + FL3DCom.Dz(iv) * FL3DCom.Dz(jv)
                            ' The factor 0.5 on the left side is paired with the same term
                            ' subtracted on ForceB just below. Changing one factor without the
                            ' other breaks the split.
                            DCoef1 = 0.5 * Vis * DshpXY * DVJP
                            Bkx(iv, jv) = Bkx(iv, jv) + DCoef1
                            Bky(iv, jv) = Bky(iv, jv) + DCoef1
                            Bkz(iv, jv) = Bkz(iv, jv) + DCoef1
                            ForceB(iv, 1) = ForceB(iv, 1) - DCoef1 * FL3DCom.UEb(jv)
                            ForceB(iv, 2) = ForceB(iv, 2) - DCoef1 * FL3DCom.VEb(jv)
                            ForceB(iv, 3) = ForceB(iv, 3) - DCoef1 * FL3DCom.WEb(jv)
                            ' The pressure-gradient blocks carry no 0.5 factor and no old-velocity
                            ' term; they act fully on the new unknowns.
                            p1 = FL3DCom.Shape(iv) * DVJP
                            Hx(iv, jv) = Hx(iv, jv) + p1 * FL3DCom.Dx(jv)
                            Hy(iv, jv) = Hy(iv, jv) + p1 * FL3DCom.Dy(jv)
                            Hz(iv, jv) = Hz(iv, jv) + p1 * FL3DCom.Dz(jv)
                            ' The time-derivative part of the stabilisation goes into the
                            ' continuity row. Its old-velocity counterpart enters ForceB(iv,4)
                            ' with the same sign, matching the mass term above.
                            Dui = TauPS * FL3DCom.Shape(jv) * DVJP / FL3DCom.Dtime
                            Hsx(iv, jv) = Hsx(iv, jv) + Dui * FL3DCom.Dx(iv)
                            Hsy(iv, jv) = Hsy(iv, jv) + Dui * FL3DCom.Dy(iv)
                            Hsz(iv, jv) = Hsz(iv, jv) + Dui * FL3DCom.Dz(iv)
                            Sden = Dui * (FL3DCom.Dx(iv) * FL3DCom.UEb(jv) + FL3DCom.Dy(iv) * FL3DCom.VEb(jv) + FL3DCom.Dz(iv) * FL3DCom.WEb(jv))
                            ForceB(iv, 4) = ForceB(iv, 4) + Sden
                            ' Ni·∂Nj continuity term, applied fully to the new velocities as in
                            ' CoefMatrixOrig.
                            Dui = FL3DCom.Shape(iv) * DVJP
                            Hsx(iv, jv) = Hsx(iv, jv) + Dui * FL3DCom.Dx(jv)
                            Hsy(iv, jv) = Hsy(iv, jv) + Dui * FL3DCom.Dy(jv)
                            Hsz(iv, jv) = Hsz(iv, jv) + Dui * FL3DCom.Dz(jv)
                            ' Half of the Laplacian stabilisation is subtracted on the left, and
                            ' the other half, applied to the old velocities, is added on the
                            ' right, keeping the 0.5 split of the viscous term.
                            Dui = 0.5 * TauPS * Vis * DiSum(jv) * DVJP / FL3DCom.Rou
                            Hsx(iv, jv) = Hsx(iv, jv) - FL3DCom.Dx(iv) * Dui
                            Hsy(iv, jv) = Hsy(iv, jv) - FL3DCom.Dy(iv) * Dui
                            Hsz(iv, jv) = Hsz(iv, jv) - FL3DCom.Dz(iv) * Dui
                            Sden = Dui * (FL3DCom.Dx(iv) * FL3DCom.UEb(jv) + FL3DCom.Dy(iv) * FL3DCom.VEb(jv) + FL3DCom.Dz(iv) * FL3DCom.WEb(jv))
                            ForceB(iv, 4) = ForceB(iv, 4) + Sden
                            ' Hp is taken in full, unlike the halved velocity terms.
                            Dui = TauPS * DVJP / FL3DCom.Rou
                            Hp(iv, jv) = Hp(iv, jv) + Dui * DshpXY
                            ' With mtg>0, the convective E terms and their TauPS terms are halved.
                            ' The other half, applied to UEb, VEb, WEb, is subtracted from the
                            ' matching ForceB entry, so the left and right parts must keep the
                            ' same 0.5 factor.
                            If mtg > 0 Then
                                Sden = 0.5 * FL3DCom.Rou * FL3DCom.Shape(iv) * FL3DCom.Shape(jv) * DVJP
                                Exx(iv, jv) = Exx(iv, jv) + Sden * sumP(1)
                                Exy(iv, jv) = Exy(iv, jv) + Sden * dpt(1)
                                Exz(iv, jv) = Exz(iv, jv) + Sden * spt(1)
                                Dui = Sden * (sumP(1) * FL3DCom.UEb(jv) + dpt(1) * FL3DCom.VEb(jv) + spt(1) * FL3DCom.WEb(jv))
                                ForceB(iv, 1) = ForceB(iv, 1) - Dui
                                Eyx(iv, jv) = Eyx(iv, jv) + Sden * sumP(2)
                                Eyy(iv, jv) = Eyy(iv, jv) + Sden * dpt(2)
                                Eyz(iv, jv) = Eyz(iv, jv) + Sden * spt(2)
                                Dui = Sden * (sumP(2) * FL3DCom.UEb(jv) + dpt(2) * FL3DCom.VEb(jv) + spt(2) * FL3DCom.WEb(jv))
                                ForceB(iv, 2) = ForceB(iv, 2) - Dui
                                Ezx(iv, jv) = Ezx(iv, jv) + Sden * sumP(3)
                                Ezy(iv, jv) = Ezy(iv, jv) + Sden * dpt(3)
                                Ezz(iv, jv) = Ezz(iv, jv) + Sden * spt(3)
                                Dui = Sden * (sumP(3) * FL3DCom.UEb(jv) + dpt(3) * FL3DCom.VEb(jv) + spt(3) * FL3DCom.WEb(jv))
                                ForceB(iv, 3) = ForceB(iv, 3) - Dui
                                ' p1..p3 are kept so the same three products are added to Hs and,
                                ' times the old velocities, subtracted from the continuity
                                ' right-hand side.
                                Dui = 0.5 * TauPS * FL3DCom.Shape(jv) * DVJP
                                p1 = Dui * DshpX
                                p2 = Dui * DshpY
                                p3 = Dui * DshpZ
                                Hsx(iv, jv) = Hsx(iv, jv) + p1
                                Hsy(iv, jv) = Hsy(iv, jv) + p2
                                Hsz(iv, jv) = Hsz(iv, jv) + p3
                                ForceB(iv, 4) = ForceB(iv, 4) - p1 * FL3DCom.UEb(jv) - p2 * FL3DCom.VEb(jv) - p3 * FL3DCom.WEb(jv)
                            End If
                        Next
                        ' The body force is identical to the steady form and is not scaled by
                        ' Dtime or split in half.
                        If FL3DCom.KBodyForce > 0 Then
                            For ka = 1 To 3
                                If FL3DCom.Accel(ka) <> 0.0 Then
                                    Sden = FL3DCom.Rou * FL3DCom.Accel(ka) * DVJP
                                    ForceB(iv, ka) = ForceB(iv, ka) + FL3DCom.Shape(iv) * Sden
                                    Dui = TauPS * FL3DCom.Accel(ka) * DVJP
                                    Select Case ka
                                        Case 1
                                            p2 = FL3DCom.Dx(iv)
                                        Case 2
                                            p2 = FL3DCom.Dy(iv)
                                        Case 3
                                            p2 = FL3DCom.Dz(iv)
                                    End Select
                                    ForceB(iv, 4) = ForceB(iv, 4) + p2 * Dui
                                End If
                            Next
                        End If
                    Next
                Next
            Next
        Next

        ' Same scatter as CoefMatrixOrig: four consecutive rows and columns per node, velocities
        ' first and pressure last.
        For iv = 1 To 20
            [IS] = 4 * iv - 3
            ip = [IS] + 1
            k2 = [IS] + 2
            jp = [IS] + 3
            For jv = 1 To 20
                nq = 4 * jv - 3
                iq = nq + 1
                jq = nq + 2
                mq = nq + 3
                Ek([IS], nq) = Bkx(iv, jv) + Exx(iv, jv)
                Ek([IS], iq) = Exy(iv, jv)
                Ek([IS], jq) = Exz(iv, jv)
                Ek(ip, nq) = Eyx(iv, jv)
                Ek(ip, iq) = Bky(iv, jv) + Eyy(iv, jv)
                Ek(ip, jq) = Eyz(iv, jv)
                Ek(k2, nq) = Ezx(iv, jv)
                Ek(k2, iq) = Ezy(iv, jv)
                Ek(k2, jq) = Bkz(iv, jv) + Ezz(iv, jv)
                Ek([IS], mq) = Hx(iv, jv)
                Ek(ip, mq) = Hy(iv, jv)
                Ek(k2, mq) = Hz(iv, jv)
                Ek(jp, nq) = Hsx(iv, jv)
                Ek(jp, iq) = Hsy(iv, jv)
                Ek(jp, jq) = Hsz(iv, jv)
                Ek(jp, mq) = Hp(iv, jv)
            Next
        Next
        ' For each node and each momentum row, finds the largest |E| entry over the 20 columns.
        ' RateMAmax is lowered to |RM(iv)/max| when that is smaller; for example, RM=2.0 and
        ' max=0.5 give 4, which replaces a current value of 10.
        If mtg > 0 Then
            For iv = 1 To 20
                Coef = 0.0#
                For jv = 1 To 20
                    SumC = Math.Abs(Exx(iv, jv))
                    If SumC > Coef Then Coef = SumC
                    SumC = Math.Abs(Exy(iv, jv))
                    If SumC > Coef Then Coef = SumC
                    SumC = Math.Abs(Exz(iv, jv))
                    If SumC > Coef Then Coef = SumC
                Next
                ' A row whose E entries are all zero is skipped, so no division by zero occurs and
                ' RateMAmax is left unchanged.
                If Coef <> 0.0 Then
                    SumC = Math.Abs(RM(iv) / Coef)
                    If SumC < RateMAmax Then RateMAmax = SumC
                End If
                Coef = 0.0#
                For jv = 1 To 20
                    SumC = Math.Abs(Eyx(iv, jv))
                    If SumC > Coef Then Coef = SumC
                    SumC = Math.Abs(Eyy(iv, jv))
                    If SumC > Coef Then Coef = SumC
                    SumC = Math.Abs(Eyz(iv, jv))
                    If SumC > Coef Then Coef = SumC
                Next
                If Coef <> 0.0 Then
                    SumC = Math.Abs(RM(iv) / Coef)
                    If SumC < RateMAmax Then RateMAmax = SumC
                End If
                Coef = 0.0#
                For jv = 1 To 20
                    SumC = Math.Abs(Ezx(iv, jv))
                    If SumC > Coef Then Coef = SumC
                    SumC = Math.Abs(Ezy(iv, jv))
                    If SumC > Coef Then Coef = SumC
                    SumC = Math.Abs(Ezz(iv, jv))
                    If SumC > Coef Then Coef = SumC
                Next
                If Coef <> 0.0 Then
                    SumC = Math.Abs(RM(iv) / Coef)
                    If SumC < RateMAmax Then RateMAmax = SumC
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Chooses Cratio by random search. It draws 50 accepted values of VC2(1) in [0.1, 1), and the
    ''' other two inputs stay fixed. Evaluate scores each draw, and the best scorer, scaled by
    ''' Pmax(1), becomes Cratio.
    ''' </summary>
    Private Sub CratioOpt()
        Dim Th As Single
        Dim VPr, RU, VMax, VC, CRmax As Single
        Dim iz, N As Integer
        Dim RESULT As Single
        Dim FLiq(3) As Single
        Dim VC2(3) As Single
        Dim xmax(3), xmin(3) As Single

        VMax = VMaxCalc()
        ' RU is viscosity over density, so Th below has the form velocity × length ÷ kinematic
        ' viscosity, i.e. a Reynolds number built from the smallest model extent.
        RU = FL3DCom.Rmyu / FL3DCom.Rou
        Call FL3DCom.AxisCheckS(xmax, xmin)
        ' VPr is the smallest of xmax(k) − xmin(k) over the three axes.
        VPr = xmax(1) - xmin(1)
        VC = xmax(2) - xmin(2)
        If VC < VPr Then VPr = VC
        VC = xmax(3) - xmin(3)
        If VC < VPr Then VPr = VC
        Th = VMax * VPr / RU

        ' The second and third inputs are the Reynolds-type number and the element count, each
        ' divided by its Pmax scale; only VC2(1) varies in the loop.
        VC2(2) = Th / Pmax(2)
        VC2(3) = FL3DCom.Nelem / Pmax(3)
        N = 50
        iz = 1
        ' iz counts only accepted draws. A draw below 0.1 jumps to sk without incrementing, so it
        ' is redrawn and the loop still ends after 50 evaluations.
        Do While iz <= N
            VC2(1) = VB.Rnd()
            If VC2(1) < 0.1 Then GoTo sk
            RESULT = Evaluate(VC2)
            ' The first accepted draw seeds the best score, so CRmax is always set before the loop
            ' ends; later draws replace it only on a strictly higher score.
            If iz = 1 Then
                FLiq(1) = RESULT
                CRmax = VC2(1)
            Else
                If RESULT > FLiq(1) Then
                    FLiq(1) = RESULT
                    CRmax = VC2(1)
                End If
            End If
            iz = iz + 1
sk:
        Loop
        ' Scales the best normalised value back by Pmax(1), with a floor of 0.01; for example, 0.4
        ' × 0.5 gives 0.2, while 0.4 × 0.02 = 0.008 is raised to 0.01.
        FL3DCom.Cratio = CRmax * Pmax(1)
        If FL3DCom.Cratio < 0.01 Then FL3DCom.Cratio = 0.01
    End Sub

    '=====================================================================================
    'SUBROUTINE: DebugEK(nx As Integer)
    'Abstract:
    '            Creates Debug file Flow3DDebug.dat for E-matrix.
    '=====================================================================================
    Private Sub DebugEK(nx As Integer)
        Dim dbge As String
        dbge = ""
        Dim MRow, ICT, NPRINT As Integer
        Dim fn2 As String
        Dim numc2 As Integer
        ' FreeFile gives an unused file number, and OpenMode.Output replaces any previous
        ' Flow3Ddebug.dat in DirOpen; DebugTf writes the same file, so each dump overwrites the
        ' other.
        numc2 = FreeFile()
        fn2 = FL3DCom.DirOpen & "\Flow3Ddebug.dat"
        FileOpen(numc2, fn2, OpenMode.Output)
        ' WriteLine writes the header and row labels as quoted strings, while PrintLine below
        ' writes the number lines unquoted.
        WriteLine(numc2, "要素マトリックスE")
        For MRow = 1 To nx
            dbge = "行" & Str(MRow)
            WriteLine(numc2, dbge)
            NPRINT = 0
            For ICT = 1 To nx
                ' NPRINT counts values on the current line from 0 to 4; after the fifth value the
                ' line is printed and the count restarts, so each printed line holds five values.
                If NPRINT = 0 Then
                    dbge = Str(Ek(MRow, ICT))
                Else
                    dbge = dbge & ",  " & Str(Ek(MRow, ICT))
                End If
                If NPRINT = 4 Then
                    PrintLine(numc2, dbge)
                    NPRINT = 0
                Else
                    NPRINT = NPRINT + 1
                End If
            Next ICT
            ' Prints the leftover values when nx is not a multiple of five, for example the last
            ' three of a 78-column row.
            If NPRINT <> 0 Then PrintLine(numc2, dbge)
        Next MRow
        FileClose(numc2)
        ' The file is closed before Stop, so its contents are complete when execution breaks here.
        Stop
    End Sub

    '=====================================================================================
    'SUBROUTINE: DebugTf(nx As Integer)
    'Abstract:
    '           Creates Debug file Flow3DDebug.dat for Tf vector.
    '=====================================================================================
    Private Sub DebugTf(nx As Integer)
        Dim dbge As String
        dbge = ""
        Dim ICT, NPRINT As Integer
        Dim fn2 As String
        Dim numc2 As Integer
        numc2 = FreeFile()
        fn2 = FL3DCom.DirOpen & "\Flow3Ddebug.dat"
        FileOpen(numc2, fn2, OpenMode.Output)
        NPRINT = 0
        ' Prints Tf(1..nx) five values per line, with a final partial line when nx is not a
        ' multiple of five.
        For ICT = 1 To nx
            If NPRINT = 0 Then
                dbge = Str(Tf(ICT))
            Else
                dbge = dbge & ",  " & Str(Tf(ICT))
            End If
            If NPRINT = 4 Then
                PrintLine(numc2, dbge)
                NPRINT = 0
            Else
                NPRINT = NPRINT + 1
            End If
        Next ICT
        If NPRINT <> 0 Then PrintLine(numc2, dbge)
        FileClose(numc2)
        ' Stop breaks execution after the file is closed, as in DebugEK.
        Stop
    End Sub

End Class
