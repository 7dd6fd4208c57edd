' Solves the temperature field of the flow analysis with finite elements, using 20-node elements
' integrated at Gauss points. Each solve has the same shape. First it zeroes the right-hand side
' Tf and lets HeatFluxSet add boundary flux. Then it loops over elements, filling Ek and adding a
' viscous-heating source, and moves each element into the band matrix Tk. Finally it imposes the
' fixed temperatures (NTrest/TempFix) and runs forward elimination followed by back substitution.
' TempAnalysisD (no time term) and TempAnalysisTD (transient) work block by block to bound memory.
' TempAnalysisT assembles the whole transient band at once and then applies relaxation. Small
' helpers set initial temperatures, format and measure elapsed time, and scan Tff for its largest
' component.
Partial Public Class FL3DCal4
    Inherits System.Windows.Forms.Form

#Region "TempiAnalysis"
    ''' <summary>
    ''' Steady convection–diffusion temperature solve in blocks of NxT rows. Each pass nx, from
    ''' NDmatrix down to 1, re-assembles and forward-eliminates blocks 1..nx but back-substitutes
    ''' only block nx. Tk therefore never holds more than about NxT plus a band of rows. Each later
    ''' pass reuses the unknowns already solved beyond its row limit ku.
    ''' </summary>
    Private Sub TempAnalysisD(ByRef ierror As Integer, ByRef ik As Integer, ByVal mbht As Integer) 'V6.26I
        'Temperature Analysis in Flow analysis  Dinamic Solver Algorisum
        Dim i, k1, a1, a2, nh, j, kh, jp, mm, ku, k, [Let], n1, n2, n3, ks, ke, mx, nl, nx As Integer
        Dim kr, ksr, ker, kex, kmin, kmax, nf, np, ii As Integer
        Dim disx, disy, disz, area, dndx, dndy, Tx, area0, dmax, yshear, vy, vy0, anx, aaa As Double
        Dim [me], nodeh, nayh As Integer
        ' Keeps the flux-only right-hand side so that every pass can restart Tf from it, since
        ' elimination overwrites Tf.
        Dim bbk(FL3DCom.Npoint) As Double
        'between point coeficient pointer
        nodeh = mbht + mbht - 1
        ' Volumetric heat capacity, which scales the convective term.
        anx = FL3DCom.Rou * FL3DCom.Ctherm
        For i = 1 To FL3DCom.Npoint
            Tf(i) = 0.0
        Next i
        ' Must follow the zeroing above, because HeatFluxSet only adds into Tf.
        If FL3DCom.Nflux > 0 Then
            'calculate + out flux
            HeatFluxSet()
        End If
        For ks = 1 To FL3DCom.Npoint
            bbk(ks) = Tf(ks)
        Next

        ' Descending passes: the first pass covers all Npoint rows, and each later pass stops at
        ' NxT*nx. The values already in Tf above that limit are the ones solved by earlier passes.
        For nx = FL3DCom.NDmatrix To 1 Step -1
            If nx = FL3DCom.NDmatrix Then
                ku = FL3DCom.Npoint
            Else
                ' Only the block range 1..ku is restored from bbk, so rows above ku keep their
                ' solved temperatures.
                ku = NxT * nx
            End If
            For i = 1 To ku
                Tf(i) = bbk(i)
            Next
            For n1 = 1 To nx
                ' ks is the global row offset of block n1; local row r of Tk stands for global row
                ' ks+r.
                ks = NxT * (n1 - 1)
                ' The first block has no carried rows, so it zeroes from row 1 and takes
                ' right-hand side from its first row.
                If n1 = 1 Then
                    nh = 1
                    nayh = 1
                Else
                    nh = nodeh
                    nayh = mbht
                End If
                ' Inner blocks assemble nodeh-1 rows past NxT so that the overlap feeds the next
                ' block. Only NxT+mbht-1 of those rows receive right-hand side here.
                If n1 < nx Then
                    ke = NxT + nodeh - 1
                    kr = NxT + mbht - 1
                Else
                    ke = ku - ks
                    kr = ke
                End If
                ' Moves the overlap rows left after the previous block's elimination down to the
                ' top of Tk. The next block continues from those partly eliminated rows.
                If n1 > 1 Then
                    For ii = 1 To nodeh - 1
                        k1 = NxT + ii
                        For j = 1 To nodeh
                            Tk(ii, j) = Tk(k1, j)
                        Next j
                    Next ii
                End If
                For ii = nh To ke
                    For j = 1 To nodeh
                        Tk(ii, j) = 0.0
                    Next j
                Next ii
                ' mx is how many rows of this block are eliminated.
                If n1 < nx Then
                    mx = NxT
                Else
                    mx = ke
                End If
                ' Global rows whose right-hand side this block may add to. For later blocks it
                ' starts mbht rows in, because the earlier rows were already carried in Tf.
                ksr = ks + nayh
                ker = ks + kr
                ' Last row that can hold a column of a fixed node, capped at the pass limit ku.
                kex = ker + mbht - 1: If kex > ku Then kex = ku
                Application.DoEvents()
                mm = 0
                For k = 1 To FL3DCom.Nelem
                    For ii = 1 To 20
                        For j = 1 To 20
                            Ek(ii, j) = 0.0
                        Next j
                    Next ii
                    'Local 4*4 Calculation
                    CalcPrep(k)
                    'element inside the band part
                    nf = 0
                    ' Skips elements that have no node within the band reach of this block's rows.
                    ' For example ks=100, nh=5, mbht=3 gives kmin=103.
                    kmin = ks + nh - mbht + 1
                    If kmin < 1 Then kmin = 1
                    kmax = ks + ke
                    For ii = 1 To 20
                        np = NPrefT(ii)
                        If kmin <= np And np <= kmax Then
                            nf = 1
                            Exit For
                        End If
                    Next ii
                    If nf > 0 Then
                        ' Only element kind 0 is integrated; other kinds send a zero Ek to
                        ' Store2D.
                        If FL3DCom.KindElem = 0 Then
                            [me] = 0 '20/10/2007
                            For i = 1 To FL3DCom.Ngaus
                                disx = FL3DCom.PosGaus(i)
                                For j = 1 To FL3DCom.Ngaus
                                    disy = FL3DCom.PosGaus(j)
                                    For kh = 1 To FL3DCom.Ngaus
                                        disz = FL3DCom.PosGaus(kh)
                                        ' me counts Gauss points in i, j, kh order, and indexes
                                        ' the point data TG, UG, VG and WG.
                                        [me] += 1
                                        FL3DCom.ShapeFunc(1, disx, disy, disz)
                                        FL3DCom.JacobElem(k, 1, [me], area)
                                        ShearRate(yshear, area, dmax)

                                        ' Uses the constant viscosity unless Kvisc selects
                                        ' ViscEqua, which updates vy0 from dmax and the local
                                        ' temperature.
                                        vy0 = FL3DCom.Rmyu
                                        If FL3DCom.Kvisc > 0 Then
                                            'theory viscosity
                                            Tx = FL3DCom.TG([me])
                                            FL3DCom.ViscEqua(vy0, dmax, Tx)
                                        End If
                                        ' area change to jacob=area
                                        area0 = area * FL3DCom.WeightG(i) * FL3DCom.WeightG(j) * FL3DCom.WeightG(kh)
                                        ' Heat source density: the viscosity times the value
                                        ' ShearRate returns in yshear.
                                        vy = vy0 * yshear
                                        For n3 = 1 To 20
                                            For n2 = 1 To 20
                                                dndy = FL3DCom.Dx(n3) * FL3DCom.Dx(n2) + FL3DCom.Dy(n3) * FL3DCom.Dy(n2) + FL3DCom.Dz(n3) * FL3DCom.Dz(n2)
                                                dndx = FL3DCom.UG([me]) * FL3DCom.Dx(n2) + FL3DCom.VG([me]) * FL3DCom.Dy(n2) + FL3DCom.WG([me]) * FL3DCom.Dz(n2)
                                                aaa = FL3DCom.Shape(n3) * dndx
                                                ' Conduction (grad Ni·grad Nj) plus convection (Ni
                                                ' times u·grad Nj), weighted by |J| and the Gauss
                                                ' weights.
                                                Ek(n3, n2) += (FL3DCom.Rlamda * dndy + anx * aaa) * area0
                                            Next n2
                                            ' out flux
                                            [Let] = NPrefT(n3)
                                            ' must be only one depand point
                                            If ksr <= [Let] And [Let] <= ker Then
                                                ' Adds the source only to rows owned by this block,
                                                ' so no overlap row gets it twice across blocks.
                                                Tf([Let]) += FL3DCom.Shape(n3) * vy * area0
                                            End If
                                        Next n3
                                    Next kh
                                Next j
                            Next i
                        End If
                        'part matrix of the band+
                        Store2D(mbht, ks, nh, ke)
                    End If

                    ' Yields to the UI once every 100 elements.
                    If mm < 99 Then
                        mm += 1
                    Else
                        Application.DoEvents()
                        mm = 0
                    End If
                Next k

                'fixed point to a band matrix
                For ii = 1 To FL3DCom.Npoint
                    ' Imposes each fixed temperature that lies in this block's right-hand-side
                    ' rows. Each such row becomes an identity row. The fixed value's column in the
                    ' other rows up to kex moves to the right-hand side.
                    [Let] = NTrest(ii)
                    If [Let] > 0 Then ' V4.9S
                        If ksr <= ii And ii <= ker Then
                            yshear = TempFix(ii)
                            For i = ks + 1 To kex
                                kh = i - ks
                                If i = ii Then
                                    For j = 1 To nodeh
                                        If j = mbht Then
                                            Tk(kh, j) = 1.0
                                        Else
                                            Tk(kh, j) = 0.0
                                        End If
                                    Next j
                                    Tf(i) = yshear
                                Else
                                    ' Band column of node ii in row i. For example ii=110, i=109,
                                    ' mbht=3 gives j=4, one place right of the diagonal.
                                    j = ii + mbht - i

                                    If j > 0 And j <= nodeh Then
                                        Tf(i) = Tf(i) - Tk(kh, j) * yshear
                                        Tk(kh, j) = 0.0
                                    End If
                                End If
                            Next i
                        End If
                    End If
                Next ii

                ' On a shortened pass, the last rows still couple to unknowns above ku, which
                ' earlier passes solved. Those terms move to the right-hand side. For row i=mx,
                ' j=2..mbht gives jp=ku+1..ku+mbht-1.
                If nx < FL3DCom.NDmatrix And n1 = nx Then
                    For i = mx - mbht + 2 To mx
                        For j = mx - i + 2 To mbht
                            nl = ks + i
                            jp = nl + j - 1
                            kh = j + mbht - 1
                            Tf(nl) -= Tk(i, kh) * Tf(jp)
                            Tk(i, kh) = 0.0
                        Next j
                    Next i
                End If
                ' Global row range handed to Solver1D. kex includes the overlap rows for inner
                ' blocks, so their updates carry forward.
                a1 = ks + 1
                a2 = ks + mx
                If n1 < nx Then
                    kex = mx + mbht - 1
                Else
                    kex = mx
                End If
                'm4 ax upper band Solver
                Solver1D(ierror, mbht, a1, a2, kex)
                Application.DoEvents()
            Next n1
            ' Back-substitutes only the final block of this pass, global rows ks+1..ku.
            ks = NxT * (nx - 1) : a1 = ks + 1 : a2 = ku
            Solver2D(mbht, a1, a2)
            Application.DoEvents()
        Next nx
    End Sub

    ''' <summary>
    ''' Transient temperature step with half-weighted (Crank–Nicolson style) conduction and
    ''' convection on the full in-memory band. After solving, it checks fluctuation and relaxes the
    ''' result when fluctuation grew.
    ''' </summary>
    Private Sub TempAnalysisT(ByRef ierror As Integer, ByVal mbht As Integer)
        Dim k, k1, i, k2, j, kh, mm, nodeh As Integer
        Dim diss, disy, disz, area, dndx, dndy, jx, dmax, yshear, vy, vy0, Tx, denc, anx As Double 'V6.26A
        Dim [Let], nl As Integer
        Dim rf, re As Double
        Dim nayh As Integer = 0
        'between point coeficient pointer
        If FL3DCom.KindElem = 0 Then
            nayh = 20
        End If
        nodeh = mbht + mbht - 1
        anx = FL3DCom.Rou * FL3DCom.Ctherm
        ' Clears the whole band, because every element is stored into it.
        For i = 1 To FL3DCom.Npoint
            Tf(i) = 0.0
            For j = 1 To nodeh ' V4.1
                Tk(i, j) = 0.0
            Next j
        Next i
        If FL3DCom.Nflux > 0 Then
            'calculate + out flux
            HeatFluxSet()
        End If

        mm = 0
        ' For each element, CalcPrepT must run before integration.
        For k = 1 To FL3DCom.Nelem
            ' allready cleen up of flux
            For i = 1 To nayh
                For j = 1 To nayh
                    Ek(i, j) = 0.0
                Next j
            Next i
            'Local 4*4 Calculation
            CalcPrepT(k)
            If FL3DCom.KindElem = 0 Then
                nl = 0  '10/11/2007 nl-local pointer 
                For i = 1 To FL3DCom.Ngaus
                    diss = FL3DCom.PosGaus(i)
                    For j = 1 To FL3DCom.Ngaus
                        disy = FL3DCom.PosGaus(j)
                        For kh = 1 To FL3DCom.Ngaus
                            disz = FL3DCom.PosGaus(kh)
                            nl += 1
                            FL3DCom.ShapeFunc(1, diss, disy, disz)
                            FL3DCom.JacobElem(k, 1, nl, area)
                            ShearRate(yshear, area, dmax)

                            vy0 = FL3DCom.Rmyu
                            If FL3DCom.Kvisc > 0 Then
                                'Viscoty temperature
                                Tx = FL3DCom.TG(nl)
                                FL3DCom.ViscEqua(vy0, dmax, Tx)
                            End If
                            'change area area=jx=w*|J|
                            jx = area * FL3DCom.WeightG(i) * FL3DCom.WeightG(j) * FL3DCom.WeightG(kh)
                            vy = vy0 * yshear       '10/11/2007

                            'enetry temperature
                            For k1 = 1 To 20
                                [Let] = NPrefT(k1)
                                For k2 = 1 To 20
                                    'Local K
                                    'This temeprature
                                    denc = anx * FL3DCom.Shape(k1) * FL3DCom.Shape(k2) * jx / FL3DCom.Dtime
                                    dndy = FL3DCom.Dx(k1) * FL3DCom.Dx(k2) + FL3DCom.Dy(k1) * FL3DCom.Dy(k2) + FL3DCom.Dz(k1) * FL3DCom.Dz(k2)
                                    dndy = 0.5 * FL3DCom.Rlamda * dndy * jx
                                    ' convection velocity temperature
                                    dndx = FL3DCom.UG(nl) * FL3DCom.Dx(k2) + FL3DCom.VG(nl) * FL3DCom.Dy(k2) + FL3DCom.WG(nl) * FL3DCom.Dz(k2)
                                    dndx = 0.5 * anx * FL3DCom.Shape(k1) * dndx * jx
                                    ' pattern temp.
                                    Ek(k1, k2) = Ek(k1, k2) + denc + dndy + dndx
                                    ' The right-hand side takes mass/dt minus half the operator,
                                    ' applied to the node values in TEb.
                                    Tf([Let]) += (denc - dndy - dndx) * TEb(k2)
                                Next k2
                                'Term value +
                                Tf([Let]) += FL3DCom.Shape(k1) * vy * jx
                            Next k1
                        Next kh
                    Next j
                Next i
            End If

            'Band Store
            Store2(mbht)
            ' Yields to the UI once every 100 elements.
            If mm < 99 Then
                mm += 1
            Else
                Application.DoEvents()
                mm = 0
            End If
        Next k

        'Fixed temperature
        For i = 1 To FL3DCom.Npoint
            ' RestCond imposes each fixed node's temperature on the assembled band.
            If NTrest(i) > 0 Then
                yshear = TempFix(i)
                RestCond(i, mbht, FL3DCom.Npoint, yshear)
            End If
        Next i

        Application.DoEvents()

        'Solver code
        Solver1(ierror, mbht, FL3DCom.Npoint)

        ' Divides the last row by its diagonal before Solver2 runs, and only when elimination
        ' reported no error.
        If ierror >= 0 Then
            Tf(FL3DCom.Npoint) = Tf(FL3DCom.Npoint) / Tk(FL3DCom.Npoint, mbht)

            Application.DoEvents()

            Solver2(mbht, FL3DCom.Npoint)

            ' Tft receives the unrelaxed solution, which FluctCheckT then evaluates.
            For k = 1 To FL3DCom.Npoint
                Tft(k) = Tf(k)
            Next k

            FluctCheckT(rf, re)

            ' When the fluctuation re exceeds the previous step's value, RelaxCalc blends each
            ' node with its Told and Toldx values. Tf and Tft are overwritten with the blend, and
            ' re is then recomputed.
            If re > Stempold Then
                'Relaxation concept
                For k = 1 To FL3DCom.Npoint
                    vy = Tf(k)
                    dmax = Told(k)
                    dndy = Toldx(k)
                    FL3DCom.RelaxCalc(vy, dmax, dndy)
                    Tf(k) = vy
                    Tft(k) = vy
                Next k
                FluctCheckT(rf, re)
            End If
            ' Updated on every successful solve, so the next step compares against this step's
            ' final fluctuation.
            Stempold = re
        End If
    End Sub
    ''' <summary>
    ''' Blocked transient solve with the same passes, overlap rows and fixed-point handling as
    ''' TempAnalysisD. It adds the mass/dt and half-weighted terms of TempAnalysisT.
    ''' </summary>
    Private Sub TempAnalysisTD(ByRef ierror As Integer, ByVal mbht As Integer) 'V6.26I
        'Temperature Analysis in Flow analysis  Dinamic Solver Algorisum
        Dim i, k1, a1, a2, nh, j, kh, jp, mm, ku, k, [Let], n1, n2, n3, ks, ke, mx, nl, nx As Integer
        Dim kr, ksr, ker, kex, kmin, kmax, nf, np, ii As Integer
        Dim disx, disy, disz, area, dndx, dndy, Tx, area0, dmax, yshear, vy, vy0, anx, denc, aux As Double 'V6.26A
        Dim [me], nodeh, nayh As Integer
        ' Flux-only right-hand side, restored at the start of each pass.
        Dim bbk(FL3DCom.Npoint) As Double
        'between point coeficient pointer
        nodeh = mbht + mbht - 1
        anx = FL3DCom.Rou * FL3DCom.Ctherm
        For i = 1 To FL3DCom.Npoint
            Tf(i) = 0.0
        Next i
        If FL3DCom.Nflux > 0 Then
            'calculate + out flux
            HeatFluxSet()
        End If
        For ks = 1 To FL3DCom.Npoint
            bbk(ks) = Tf(ks)
        Next

        ' Descending passes; each one back-substitutes only its last block.
        For nx = FL3DCom.NDmatrix To 1 Step -1
            If nx = FL3DCom.NDmatrix Then
                ku = FL3DCom.Npoint
            Else
                ku = NxT * nx
            End If
            For i = 1 To ku
                Tf(i) = bbk(i)
            Next
            For n1 = 1 To nx
                ks = NxT * (n1 - 1)
                If n1 = 1 Then
                    nh = 1
                    nayh = 1
                Else
                    nh = nodeh
                    nayh = mbht
                End If
                If n1 < nx Then
                    ke = NxT + nodeh - 1
                    kr = NxT + mbht - 1
                Else
                    ke = ku - ks
                    kr = ke
                End If
                If n1 > 1 Then
                    For ii = 1 To nodeh - 1
                        k1 = NxT + ii
                        For j = 1 To nodeh
                            Tk(ii, j) = Tk(k1, j)
                        Next j
                    Next ii
                End If
                For ii = nh To ke
                    For j = 1 To nodeh
                        Tk(ii, j) = 0.0
                    Next j
                Next ii
                If n1 < nx Then
                    mx = NxT
                Else
                    mx = ke
                End If
                ksr = ks + nayh
                ker = ks + kr
                kex = ker + mbht - 1: If kex > ku Then kex = ku
                Application.DoEvents()
                mm = 0
                For k = 1 To FL3DCom.Nelem
                    For ii = 1 To 20
                        For j = 1 To 20
                            Ek(ii, j) = 0.0
                        Next j
                    Next ii
                    'Local 4*4 Calculation
                    CalcPrep(k)
                    'element inside the band part
                    nf = 0
                    kmin = ks + nh - mbht + 1
                    If kmin < 1 Then kmin = 1
                    kmax = ks + ke
                    For ii = 1 To 20
                        np = NPrefT(ii)
                        If kmin <= np And np <= kmax Then
                            nf = 1
                            Exit For
                        End If
                    Next ii
                    If nf > 0 Then
                        If FL3DCom.KindElem = 0 Then
                            [me] = 0 '20/10/2007
                            For i = 1 To FL3DCom.Ngaus
                                disx = FL3DCom.PosGaus(i)
                                For j = 1 To FL3DCom.Ngaus
                                    disy = FL3DCom.PosGaus(j)
                                    For kh = 1 To FL3DCom.Ngaus
                                        disz = FL3DCom.PosGaus(kh)
                                        [me] += 1
                                        FL3DCom.ShapeFunc(1, disx, disy, disz)
                                        FL3DCom.JacobElem(k, 1, [me], area)
                                        ShearRate(yshear, area, dmax)

                                        vy0 = FL3DCom.Rmyu
                                        If FL3DCom.Kvisc > 0 Then
                                            'theory viscosity
                                            Tx = FL3DCom.TG([me])
                                            FL3DCom.ViscEqua(vy0, dmax, Tx)
                                        End If
                                        ' area change to jacob=area
                                        area0 = area * FL3DCom.WeightG(i) * FL3DCom.WeightG(j) * FL3DCom.WeightG(kh)
                                        vy = vy0 * yshear
                                        For n3 = 1 To 20
                                            [Let] = NPrefT(n3)
                                            ' aux gathers the previous-step contribution of row n3
                                            ' over all element nodes, so that it can be added once
                                            ' under the block's row check.
                                            aux = 0.0
                                            For n2 = 1 To 20
                                                denc = anx * FL3DCom.Shape(n3) * FL3DCom.Shape(n2) * area0 / FL3DCom.Dtime
                                                'This time temt
                                                dndy = FL3DCom.Dx(n3) * FL3DCom.Dx(n2) + FL3DCom.Dy(n3) * FL3DCom.Dy(n2) + FL3DCom.Dz(n3) * FL3DCom.Dz(n2)
                                                dndy = 0.5 * FL3DCom.Rlamda * dndy * area0
                                                dndx = FL3DCom.UG([me]) * FL3DCom.Dx(n2) + FL3DCom.VG([me]) * FL3DCom.Dy(n2) + FL3DCom.WG([me]) * FL3DCom.Dz(n2)
                                                dndx = 0.5 * anx * FL3DCom.Shape(n3) * dndx * area0
                                                Ek(n3, n2) = Ek(n3, n2) + denc + dndy + dndx
                                                ' Uses mass/dt minus the half operator on TEb,
                                                ' matching TempAnalysisT.
                                                aux += (denc - dndy - dndx) * TEb(n2)
                                            Next n2
                                            ' out flux
                                            ' must be only one depand point
                                            If ksr <= [Let] And [Let] <= ker Then
                                                ' The source and previous-step terms go only to rows
                                                ' owned by this block, so overlap rows are not
                                                ' counted twice.
                                                Tf([Let]) = Tf([Let]) + FL3DCom.Shape(n3) * vy * area0 + aux
                                            End If
                                        Next n3
                                    Next kh
                                Next j
                            Next i
                        End If
                        'part matrix of the band+
                        Store2D(mbht, ks, nh, ke)
                    End If

                    If mm < 99 Then
                        mm += 1
                    Else
                        Application.DoEvents()
                        mm = 0
                    End If
                Next k

                'fixed point to a band matrix
                For ii = 1 To FL3DCom.Npoint
                    [Let] = NTrest(ii)
                    If [Let] > 0 Then ' V4.9S
                        If ksr <= ii And ii <= ker Then
                            yshear = TempFix(ii)
                            For i = ks + 1 To kex
                                kh = i - ks
                                If i = ii Then
                                    For j = 1 To nodeh
                                        If j = mbht Then
                                            Tk(kh, j) = 1.0
                                        Else
                                            Tk(kh, j) = 0.0
                                        End If
                                    Next j
                                    Tf(i) = yshear
                                Else
                                    j = ii + mbht - i

                                    If j > 0 And j <= nodeh Then
                                        Tf(i) = Tf(i) - Tk(kh, j) * yshear
                                        Tk(kh, j) = 0.0
                                    End If
                                End If
                            Next i
                        End If
                    End If
                Next ii

                ' Moves couplings to unknowns above ku, solved in earlier passes, onto the
                ' right-hand side.
                If nx < FL3DCom.NDmatrix And n1 = nx Then
                    For i = mx - mbht + 2 To mx
                        For j = mx - i + 2 To mbht
                            nl = ks + i
                            jp = nl + j - 1
                            kh = j + mbht - 1
                            Tf(nl) -= Tk(i, kh) * Tf(jp)
                            Tk(i, kh) = 0.0
                        Next j
                    Next i
                End If
                a1 = ks + 1
                a2 = ks + mx
                If n1 < nx Then
                    kex = mx + mbht - 1
                Else
                    kex = mx
                End If
                'm4 ax upper band Solver
                Solver1D(ierror, mbht, a1, a2, kex)
                Application.DoEvents()
            Next n1
            ' Back substitution over the final block of this pass.
            ks = NxT * (nx - 1) : a1 = ks + 1 : a2 = ku
            Solver2D(mbht, a1, a2)
            Application.DoEvents()
        Next nx
    End Sub
    ''' <summary>
    ''' Sets every node to Tempi, then overrides fixed nodes with TempFix when KindTherm is
    ''' positive.
    ''' </summary>
    Private Sub TempInitSet()
        ' V5.39y+ Initial condition temperature
        Dim ke As Integer
        For ke = 1 To FL3DCom.Npoint
            Tft(ke) = FL3DCom.Tempi
        Next ke
        If FL3DCom.KindTherm > 0 Then
            ' Temp fix points V5.39x rest points , prefix points not fix at once 
            For ke = 1 To FL3DCom.Npoint
                If NTrest(ke) > 0 Then '  V5.39y
                    Tft(ke) = TempFix(ke) ' V4.9S
                End If
            Next ke
        End If
    End Sub


    ''' <summary>
    ''' Formats seconds as hours, minutes and seconds. Str puts a leading space before each
    ''' non-negative number. For example 3725 gives rhour=1, then 125 left, rmin=2, and the seconds
    ''' are CInt(125+1-120)=6.
    ''' </summary>
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single) 'V4.9S
        'sec in hour min
        Dim rhour, rmin As Single
        rhour = Int(rsec / 3600.0F)
        rsec -= rhour * 3600.0F
        rmin = Int(rsec / 60.0F)
        ' One second is added before CInt rounds the remainder.
        rsec = CInt(rsec + 1.0F - rmin * 60.0F)
        tima = Str(rhour) + "h" + Str(rmin) + "min" + Str(rsec) + "s"
    End Sub
    ''' <summary>
    ''' Seconds from date1's time of day to date2's, with millisecond fraction. Any date change adds
    ''' exactly one day, however many days apart the dates are.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        'return local time day renge or not
        Dim rw2, rw1, aaa As Single
        aaa = 0.0
        ' Example: 23:59:59.500, then 00:00:01.250 the next day, gives 86401.25 minus 86399.5,
        ' that is 1.75.
        If date1.Date <> date2.Date Then
            'for day change
            aaa = 24.0 * 3600.0 'second in one day
        End If

        rw1 = Fix(3600 * date1.Hour + 60 * date1.Minute + date1.Second)
        rw1 = rw1 + 0.001 * date1.Millisecond

        rw2 = aaa + Fix(3600 * date2.Hour + 60 * date2.Minute) + date2.Second
        rw2 = rw2 + 0.001 * date2.Millisecond

        TimeLap = rw2 - rw1
    End Function


    ''' <summary>
    ''' Largest absolute value among the first three Lcomp-mapped entries of Tff for each node.
    ''' Returns 0 when Npoint is 0.
    ''' </summary>
    Private Function VMaxCalc() As Single 'V4.9S
        ' Maximum speed scan
        Dim ahvmax As Single
        Dim nx, kcom, koly, l, k1 As Integer
        VMaxCalc = 0.0
        For nx = 1 To FL3DCom.Npoint
            kcom = FL3DCom.Kcomp(nx)
            ' Each node's Kcomp index selects a block of Ndim entries in Lcomp. For example Ndim=4
            ' and kcom=3 start at Lcomp(9).
            koly = FL3DCom.Ndim * (kcom - 1)
            For l = 1 To 3
                k1 = FL3DCom.Lcomp(koly + l)
                ' Compares single components, not a vector magnitude.
                ahvmax = Math.Abs(CSng(FL3DCom.Tff(k1)))
                If ahvmax > VMaxCalc Then
                    VMaxCalc = ahvmax
                End If
            Next l
        Next nx
    End Function
#End Region
End Class 'FL3DCal4
