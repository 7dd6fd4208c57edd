Option Strict Off
Option Explicit On
Imports System.IO
Partial Public Class FL3DCal4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Integrates the normal velocity over exposed faces that have at least one free velocity
    ''' unknown, and splits the totals into inflow (negative flux) and outflow. It returns the mean
    ''' inflow velocity in zvel1 and stores the inflow magnitude and the outflow in Zq(1) and Zq(2).
    ''' kh ends as -1 when flow goes only one way, or when the smaller total divided by the larger
    ''' is below 0.9; otherwise kh ends as 0. For example, inflow -8 and outflow 10 give 0.8, so kh
    ''' is -1.
    ''' </summary>
    Public Sub FvolumeCalc(ByRef kh As Integer, ByVal kout As Integer, ByVal velmax As Double, ByRef zvel1 As Single)
        Dim nsurf(8), nfix As Integer, i, j As Integer
        Dim k0p, k1p, np, ke, ksurf, k2 As Integer
        Dim n, nb, n0, n1, i1, ns, ke1, ke2, jj, j1, j2, k, n2 As Integer
        Dim detJaco, vel As Double
        Dim pgx(3), RJac, g0, g1 As Double
        Dim BM, BN(2, 3), vecN(2, 3), ugp, vgp, wgp As Double
        Dim velcut As Double
        Dim s0, s1, vel1, vel0, areaout, areain, flout, flin As Single
        Dim velout, velin As Single
        Dim zb As String
        ReDim KdrawElem(Nelem)
        ReDim KSelem(Nelem, 6)
        ' Only KindElem = 0 sets the sizes: 8 face nodes, 6 faces and 20 element nodes. Any other
        ' value leaves them at zero, so the face and node loops below do not run.
        If KindElem = 0 Then
            k0p = 8
            ns = 6
            n2 = 20
        End If
        ' Faces whose mean normal velocity is within 1e-5 of velmax are dropped. For example,
        ' velmax 2 gives a cutoff of 2e-5.
        velcut = velmax * 0.00001
        ' Every element is flagged in KdrawElem before InnerCheck2 runs over the whole range.
        ' KSelem was just reallocated to zeros, so only the faces that InnerCheck2 leaves at zero
        ' are integrated below.
        For ke = 1 To Nelem
            KdrawElem(ke) = 1
        Next ke
        InnerCheck2(1, Nelem)
        If kout > 0 Then
            SwK.WriteLine("＊＊ 要素面の流出入量の出力 ＊＊")
            SwK.WriteLine("＜要素番号、面番号、面積、流出量、平均流速＞")
        End If
        areaout = 0
        areain = 0
        flin = 0
        flout = 0
        For ke = 1 To Nelem
            For ksurf = 1 To ns
                If KSelem(ke, ksurf) <> 0 Then Continue For
                If KindElem = 0 Then
                    Call SurfaceSet(ke, ksurf, KsurfPoint)
                End If
                ' k becomes 1 as soon as any face node has a velocity component with a positive
                ' Lcomp entry. A zero entry marks a component that InitialSet1 fixed to zero and
                ' removed from the unknowns.
                k = 0
                For np = 1 To k0p
                    nfix = Kcomp(KsurfPoint(np))
                    n0 = Ndim * (nfix - 1) + 1
                    For n = 0 To 2
                        nb = Lcomp(n0 + n)
                        If nb > 0 Then
                            k = 1
                            Exit For
                        End If
                    Next n
                Next np
                ' Faces whose nodes have all three velocity components fixed to zero carry no flux
                ' and are skipped.
                If k <= 0 Then Continue For
                If KindElem = 0 Then
                    Call SurfaceCond(ksurf, i1, nsurf, pgx)
                End If
                ' Loads coordinates and the three velocity values for all 20 element nodes,
                ' reading Tff at the unknown number that Lcomp gives for each component.
                For np = 1 To n2
                    ke1 = NNelem(ke, np)
                    XE(np) = Xdata(ke1)
                    YE(np) = Ydata(ke1)
                    ZE(np) = Zdata(ke1)
                    n1 = Ndim * (Kcomp(ke1) - 1) + 1
                    For n = 0 To 2
                        ke2 = Lcomp(n1 + n)
                        Select Case n
                            Case 0
                                UE(np) = Tff(ke2)
                            Case 1
                                VE(np) = Tff(ke2)
                            Case 2
                                WE(np) = Tff(ke2)
                        End Select
                    Next n
                Next np
                s0 = 0
                s1 = 0
                If KindElem = 0 Then
                    ' i1 picks the two local coordinates swept over the Gauss grid, and k1p is the
                    ' one held fixed. For example, i1 = 2 sweeps coordinates 1 and 3 while pgx(2)
                    ' keeps the value already in the array after SurfaceCond.
                    Select Case i1
                        Case 1
                            i = 1 : j = 2 : k1p = 3
                        Case 2
                            i = 1 : j = 3 : k1p = 2
                        Case 3
                            i = 2 : j = 3 : k1p = 1
                    End Select
                    s0 = 0
                    s1 = 0
                    ' k2 numbers the Gauss points 1 to Ngaus squared, and the code uses it as the
                    ' slot for UG/VG/WG and XG/YG/ZG.
                    k2 = 0
                    For j1 = 1 To Ngaus
                        g0 = PosGaus(j1)
                        For j2 = 1 To Ngaus
                            pgx(i) = g0
                            pgx(j) = PosGaus(j2)
                            g1 = pgx(j)
                            k2 = k2 + 1
                            Call ShapeFunc(ShpFnc.eShapeFnc, pgx(1), pgx(2), pgx(3))
                            Call JacobElem2S(1, ke, k2, detJaco, nsurf)
                            ' The velocity at slot k2 is copied out here, before the perturbed
                            ' JacobElem2S calls below reuse the same slot.
                            ugp = UG(k2)
                            vgp = VG(k2)
                            wgp = WG(k2)
                            ' The area weight is the length of column k1p of RinvJ times both
                            ' Gauss weights. s0 sums these weights and is reported as the face
                            ' area.
                            RJac = 0
                            For k = 1 To 3
                                BM = RinvJ(k, k1p)
                                RJac = RJac + BM * BM
                            Next k
                            RJac = Math.Sqrt(RJac) * WeightG(j1) * WeightG(j2)
                            s0 = s0 + RJac
                            ' Builds two tangent vectors by finite differences: each in-face
                            ' coordinate is moved to -0.01 and then +0.01, and the two global
                            ' positions are subtracted. On the second direction pgx(i) is first
                            ' set back to g0, because the first direction left it at g0 + 0.01.
                            For np = 1 To 2
                                For n = 1 To 2
                                    If n = 1 Then
                                        Select Case np
                                            Case 1
                                                pgx(i) = g0 - 0.01
                                            Case 2
                                                pgx(i) = g0 : pgx(j) = g1 - 0.01
                                        End Select
                                    Else
                                        Select Case np
                                            Case 1
                                                pgx(i) = g0 + 0.01
                                            Case 2
                                                pgx(j) = g1 + 0.01
                                        End Select
                                    End If
                                    Call ShapeFunc(ShpFnc.eShapeFnc, pgx(1), pgx(2), pgx(3))
                                    Call JacobElem2S(0, ke, k2, detJaco, nsurf)
                                    vecN(n, 1) = XG(k2)
                                    vecN(n, 2) = YG(k2)
                                    vecN(n, 3) = ZG(k2)
                                Next n
                                For jj = 1 To 3
                                    BN(np, jj) = vecN(2, jj) - vecN(1, jj)
                                Next jj
                            Next np
                            ' The cross product of the two tangents gives a normal whose direction
                            ' depends on the local axis order.
                            vecN(1, 1) = BN(1, 2) * BN(2, 3) - BN(1, 3) * BN(2, 2)
                            vecN(1, 2) = BN(1, 3) * BN(2, 1) - BN(1, 1) * BN(2, 3)
                            vecN(1, 3) = BN(1, 1) * BN(2, 2) - BN(1, 2) * BN(2, 1)
                            ' kh is used here as a per-point flip flag and does not hold a result
                            ' yet. For i1 = 2 the normal is flipped when the fixed coordinate is
                            ' positive, and for the other faces when it is negative. The
                            ' perturbations never touch pgx(k1p), so this test sees the face
                            ' coordinate.
                            kh = 0
                            If i1 = 2 Then 'Plane=XZ
                                If pgx(2) > 0 Then kh = 1
                            ElseIf pgx(k1p) < 0 Then
                                kh = 1
                            End If
                            If kh > 0 Then
                                For k = 1 To 3
                                    vecN(1, k) = -vecN(1, k)
                                Next k
                            End If
                            ' Divides the normal by its length so that vel is a true normal
                            ' velocity. BM is reused here as a scratch variable.
                            BM = 0
                            For k = 1 To 3
                                BM = BM + vecN(1, k) * vecN(1, k)
                            Next k
                            BM = Math.Sqrt(BM)
                            For k = 1 To 3
                                vecN(1, k) = vecN(1, k) / BM
                            Next k
                            ' Adds the dot product of velocity and unit normal, times the area
                            ' weight, into the face flux s1.
                            vel = ugp * vecN(1, 1) + vgp * vecN(1, 2)
                            vel = vel + wgp * vecN(1, 3)
                            s1 = s1 + vel * RJac
                        Next j2
                    Next j1
                End If
                ' vel0 is the face flux divided by its area. For example, s1 = -0.3 over s0 = 0.5
                ' gives -0.6, which is an inflow.
                vel0 = s1 / s0
                ' Written as Not (… > …) so that a NaN from s0 = 0 is skipped too, along with
                ' faces whose mean normal velocity is within velcut.
                If Not (Math.Abs(vel0) > velcut) Then Continue For
                ' Writes one comma-separated row per kept face: element, face, area, flux and mean
                ' velocity.
                If kout > 0 Then
                    zb = Str(ke)
                    zb = zb & ",  " & Str(ksurf)
                    zb = zb & ",  " & Str(s0)
                    zb = zb & ",  " & Str(s1)
                    zb = zb & ",  " & Str(vel0)
                    SwK.WriteLine(zb)
                End If
                ' A negative flux counts as inflow, and any other kept flux counts as outflow.
                If s1 < 0 Then
                    flin = flin + s1
                    areain = areain + s0
                Else
                    flout = flout + s1
                    areaout = areaout + s0
                End If
            Next ksurf
        Next ke

        ' zvel1 is the mean inflow velocity, which keeps its negative sign. It is set to 0 when no
        ' face had inflow, so there is no division by zero.
        If areain = 0 Then
            zvel1 = 0
        Else
            zvel1 = flin / areain
        End If
        ' vel1 is only needed for the report, so it is computed only when output is enabled.
        If kout > 0 Then
            If areaout = 0 Then
                vel1 = 0
            Else
                vel1 = flout / areaout
            End If
            SwK.WriteLine("［流入側合計］")
            zb = "  面積," & Str(areain)
            SwK.WriteLine(zb)
            zb = "  流量," & Str(flin)
            SwK.WriteLine(zb)
            zb = "  平均流速," & Str(zvel1)
            SwK.WriteLine(zb)
            SwK.WriteLine("［流出側合計］")
            zb = "  面積," & Str(areaout)
            SwK.WriteLine(zb)
            zb = "  流量," & Str(flout)
            SwK.WriteLine(zb)
            zb = "  平均流速," & Str(vel1)
            SwK.WriteLine(zb)
        End If
        ' kh is reset from its per-point flip use and now carries the result flag.
        kh = 0
        velin = -flin
        velout = flout
        Zq(1) = velin
        Zq(2) = velout
        ' A single nonzero direction marks one-way flow. For example, velin 5 with velout 0 gives
        ' kh = -1.
        If (velin > 0 And velout = 0) Or (velin = 0 And velout > 0) Then
            kh = -1
        ElseIf velin > 0 And velout > 0 Then
            ' Swaps so that velin holds the smaller total and velout the larger. For example,
            ' velin 12 and velout 10 become 10 over 12, about 0.83, which is below 0.9, so kh is
            ' -1.
            If velin > velout Then
                velout = velin
                velin = flout
            End If
            velin = velin / velout
            If velin < 0.9 Then kh = -1
        End If

    End Sub

    ''' <summary>
    ''' For each flux face, integrates the face value Pnorm against the shape functions of the 8
    ''' face nodes and subtracts the result from Tf. Tf is indexed by the Kcomp node number, not
    ''' through Lcomp.
    ''' </summary>
    Private Sub HeatFluxSet()
        Dim Ksurf, ke, ksp, nsurf(8), i1, np, n2 As Integer
        Dim j1, k, j2, k2, j, i, i3, j3 As Integer
        Dim detJaco, dTp, RJac, xp As Double
        Dim pgx(3) As Double
        If KindElem = 0 Then
            n2 = 20
        End If
        For Ksurf = 1 To Nflux
            ke = KsurfFlux(Ksurf, 1)
            ksp = KsurfFlux(Ksurf, 2)
            If KindElem = 0 Then
                Call SurfaceCond(ksp, i1, nsurf, pgx)
            End If
            For np = 1 To n2
                k = NNelem(ke, np)
                XE(np) = Xdata(k)
                YE(np) = Ydata(k)
                ZE(np) = Zdata(k)
            Next np
            xp = Pnorm(Ksurf)
            If KindElem = 0 Then
                Select Case i1
                    Case 1
                        j1 = 1 : j2 = 2 : k2 = 3
                    Case 2
                        j1 = 1 : j2 = 3 : k2 = 2
                    Case 3
                        j1 = 2 : j2 = 3 : k2 = 1
                End Select
                ' k numbers the Gauss points in the same order as FvolumeCalc and is passed to
                ' JacobElem2 as the point slot.
                k = 0
                For j3 = 1 To Ngaus
                    pgx(j1) = PosGaus(j3)
                    For j = 1 To Ngaus
                        pgx(j2) = PosGaus(j)
                        k = k + 1
                        Call ShapeFunc(ShpFnc.eShapeFnc, pgx(1), pgx(2), pgx(3))
                        Call JacobElem2(ke, k, detJaco, nsurf)
                        ' Uses the same area weight as FvolumeCalc: the length of column k2 of
                        ' RinvJ times both Gauss weights.
                        RJac = 0
                        For i = 1 To 3
                            dTp = RinvJ(i, k2)
                            RJac = RJac + dTp * dTp
                        Next i
                        RJac = Math.Sqrt(RJac) * WeightG(j3) * WeightG(j)
                        ' Each face node receives xp times its shape value times the weight as a
                        ' negative term. For example, xp 2, Shape 0.25 and weight 0.5 lower Tf by
                        ' 0.25.
                        For i = 1 To 8
                            i3 = nsurf(i)
                            np = Kcomp(NNelem(ke, i3))
                            Tf(np) = Tf(np) - xp * Shape(i3) * RJac
                        Next i
                    Next j
                Next j3
            End If
        Next Ksurf
    End Sub

    ''' <summary>
    ''' Fills the starting values of the unknowns and temperatures from the tables built by
    ''' InitialSet1, so it must run after that routine. Optional per-node initial values come first,
    ''' and prescribed values overwrite them. The result is then copied into Tff and Vold for the
    ''' first Neff entries.
    ''' </summary>
    Private Sub InitDataSet()
        Dim n, np, n1, ns, nb, n0, n2 As Integer

        If InitDataV > 0 Then
            For n = 1 To Npoint
                n1 = Kcomp(n)
                ns = Ndim * (n1 - 1)
                For nb = 1 To Ndim
                    n0 = ns + nb
                    n2 = Lcomp(n0)
                    ' An Lcomp entry of zero or less is a component fixed to zero with no unknown,
                    ' so no initial value is stored for it.
                    If n2 <= 0 Then Continue For
                    Tffx(n2) = Vinit(n, nb)
                Next nb
            Next n
        End If
        ' Runs after the initial values, so a prescribed nonzero value always wins over a starting
        ' guess for the same unknown.
        For n = 1 To NBvar
            np = KBfix(n)
            Tffx(np) = VBfix(n)
        Next n
        For n = 1 To Neff
            Tff(n) = Tffx(n)
            Vold(n) = Tffx(n)
        Next n
        If KindTherm > 0 Then
            ' -1 means no uniform starting temperature; the per-node values in TempInit are used
            ' instead when InitDataT is set.
            If Tempi <> -1 Then
                For n = 1 To Npoint
                    Tftx(n) = Tempi
                Next n
            ElseIf InitDataT > 0 Then
                For n = 1 To Npoint
                    Tftx(Kcomp(n)) = TempInit(n)
                Next n
            End If
            ' Nodes with a fixed temperature override any starting temperature before all three
            ' temperature arrays are seeded.
            For n = 1 To Npoint
                If NTrest(n) <= 0 Then Continue For
                Tftx(n) = TempFix(n)
            Next n
            For n = 1 To Npoint
                Tft(n) = Tftx(n)
                Told(n) = Tftx(n)
                Toldx(n) = Tftx(n)
            Next n
        End If

    End Sub


    ''' <summary>
    ''' Builds the constraint tables KBCon/VBCon (a kind and a value for each node and component)
    ''' from point conditions, then surface conditions, then optional zero-velocity wall faces. It
    ''' also sets the thermal fixed nodes. It then numbers the free unknowns in Lcomp, counts Neff,
    ''' and lists prescribed nonzero values in KBfix/VBfix/KBkind. Finally it fills KRelax and
    ''' counts in Nw how many element slots refer to each node.
    ''' </summary>
    Private Sub InitialSet1()
        Dim ksurf, np, k1, ns, ke, nsurf(8), k, nb, n, n0, n1, k2, k3, n2, k0p, k1p As Integer
        Dim kbot As Integer
        Dim KNextT() As Integer
        Dim Modflw As Integer
        '******************************************************
        '*       CONSTRAINED CONDITION AND ITS KIND SET       *
        '******************************************************
        If KindElem = 0 Then
            ' For 20-node elements the code uses 6 faces, 8 nodes per face and 20 nodes per
            ' element, and Nvf sizes NPrefer.
            Nvf = 80
            k1p = 6 : k0p = 8 : n2 = 20
        End If
        ' Rows are compressed node numbers from Kcomp. A kind of zero means unconstrained. Later
        ' loops read column 4, so the code relies on Ndim being at least 4.
        Dim KBCon(Npoint, Ndim) As Integer
        Dim VBCon(Npoint, Ndim) As Single
        ' Point conditions are written first and replace any earlier entry for the same node.
        If NboundP > 0 Then
            For ksurf = 1 To NboundP
                np = Kcomp(NrestP(ksurf))
                For k = 1 To Ndim
                    KBCon(np, k) = JfixP(ksurf, k)
                    VBCon(np, k) = VfixP(ksurf, k)
                Next k
            Next ksurf
        End If
        ' A positive surface kind fills a component only if nothing set it before, while a
        ' negative kind always replaces it. For example, a point kind 1 with value 0.5 survives a
        ' surface kind 2 but not a surface kind -1.
        If NboundS > 0 Then
            For ksurf = 1 To NboundS
                ke = KsurfRest(ksurf, 1)
                ns = KsurfRest(ksurf, 2)
                If KindElem = 0 Then
                    Call SurfaceSet(ke, ns, nsurf)
                End If
                For np = 1 To k0p
                    n = Kcomp(nsurf(np))
                    For nb = 1 To Ndim
                        kbot = JfixS(ksurf, nb)
                        If kbot > 0 Then
                            If KBCon(n, nb) = 0 Then
                                KBCon(n, nb) = kbot
                                VBCon(n, nb) = VfixS(ksurf, nb)
                            End If
                        ElseIf kbot < 0 Then
                            KBCon(n, nb) = kbot
                            VBCon(n, nb) = VfixS(ksurf, nb)
                        End If
                    Next nb
                Next np
            Next ksurf
        End If

        ' With KindWall = 0, every exposed face that carries no prescribed flow is marked -1 in
        ' KSelem and gets zero velocity at its nodes.
        If KindWall = 0 Then
            '----- At wall, velocity boundary condition is inserted -----
            ReDim KdrawElem(Nelem)
            ReDim KSelem(Nelem, 6)
            For k = 1 To Nelem
                KdrawElem(k) = 1
            Next k
            InnerCheck2(1, Nelem)
            For ke = 1 To Nelem
                For ns = 1 To k1p
                    If KSelem(ke, ns) <> 0 Then Continue For
                    If KindElem = 0 Then
                        Call SurfaceSet(ke, ns, nsurf)
                    End If
                    ' The face is excluded (Modflw = 1) when any node component has a positive
                    ' kind with a nonzero value. It is also excluded when negative kinds appear on
                    ' consecutive node positions from 1 up to k0p. For example, negative kinds on
                    ' nodes 1 to 8 give k2 = 8 and exclude the face, while a gap sets k2 to -1 for
                    ' good.
                    Modflw = 0 : k2 = 0
                    For np = 1 To k0p
                        n = Kcomp(nsurf(np))
                        For nb = 1 To 3
                            kbot = KBCon(n, nb)
                            If kbot < 0 Then
                                If np = k2 Or np = k2 + 1 Then
                                    k2 = np
                                Else
                                    k2 = -1
                                End If
                            ElseIf kbot > 0 And VBCon(n, nb) <> 0 Then
                                Modflw = 1
                                Exit For
                            End If
                        Next nb
                        If Modflw > 0 Then Exit For
                    Next np
                    If k2 = k0p Then Modflw = 1
                    If Modflw > 0 Then Continue For
                    ' The face stays a wall candidate only if at least one of its nodes has no
                    ' component-4 condition.
                    k3 = 0
                    For np = 1 To k0p
                        n = Kcomp(nsurf(np))
                        If KBCon(n, 4) = 0 Then
                            k3 = 1 : Exit For
                        End If
                    Next np
                    If k3 = 0 Then Modflw = 1
                    If Modflw > 0 Then Continue For
                    KSelem(ke, ns) = -1
                Next ns
            Next ke
            ' Velocity components 1 to 3 of every wall-face node become kind 1 with value 0. This
            ' overrides earlier entries, so the numbering below removes them as unknowns.
            For ke = 1 To Nelem
                For ns = 1 To k1p
                    If KSelem(ke, ns) >= 0 Then Continue For
                    If KindElem = 0 Then
                        Call SurfaceSet(ke, ns, nsurf)
                    End If
                    For np = 1 To k0p
                        n = Kcomp(nsurf(np))
                        For nb = 1 To 3
                            KBCon(n, nb) = 1
                            VBCon(n, nb) = 0.0#
                        Next nb
                    Next np
                Next ns
            Next ke
        End If
        ' Nodes on heat flux faces are marked -1 in KNextT and never get a fixed temperature.
        If KindTherm > 0 Then
            ReDim NTrest(Npoint)
            ReDim TempFix(Npoint)
            ReDim KNextT(Npoint)
            If Nflux > 0 Then
                For ksurf = 1 To Nflux
                    ke = KsurfFlux(ksurf, 1)
                    ns = KsurfFlux(ksurf, 2)
                    If KindElem = 0 Then
                        Call SurfaceSet(ke, ns, nsurf)
                    End If
                    For np = 1 To k0p
                        n = Kcomp(nsurf(np))
                        KNextT(n) = -1
                    Next np
                Next ksurf
            End If

            If NBtempP > 0 Then
                For ksurf = 1 To NBtempP
                    n = Kcomp(NTrestP(ksurf))
                    ' Only the flux marker is checked here, so when several point entries name the
                    ' same node the last one wins.
                    If KNextT(n) = 0 Then
                        NTrest(n) = 1
                        TempFix(n) = TempFixP(ksurf)
                    End If
                Next ksurf
            End If
            If NBtempS > 0 Then
                For ksurf = 1 To NBtempS
                    ke = KsurfTrest(ksurf, 1)
                    ns = KsurfTrest(ksurf, 2)
                    If KindElem = 0 Then
                        Call SurfaceSet(ke, ns, nsurf)
                    End If
                    For np = 1 To k0p
                        n = Kcomp(nsurf(np))
                        ' Surface temperatures do not replace point temperatures, and the first
                        ' surface that reaches a node wins.
                        If NTrest(n) = 0 And KNextT(n) = 0 Then
                            NTrest(n) = 1
                            TempFix(n) = TempFixS(ksurf)
                        End If
                    Next np
                Next ksurf
            End If
            ' Wall temperature applies only to faces marked -1 by the wall step above, and only
            ' when TempWall is not the -1 sentinel.
            If KindWall = 0 And TempWall <> -1 Then
                For ke = 1 To Nelem
                    For ns = 1 To k1p
                        If KSelem(ke, ns) >= 0 Then Continue For
                        If KindElem = 0 Then
                            Call SurfaceSet(ke, ns, nsurf)
                        End If
                        For np = 1 To k0p
                            n = Kcomp(nsurf(np))
                            If NTrest(n) = 0 And KNextT(n) = 0 Then
                                NTrest(n) = 1
                                TempFix(n) = TempWall
                            End If
                        Next np
                    Next ns
                Next ke
            End If
        End If

        '*******************************************************
        '*       PRESSURE DEGREE OF FREEDOM NUMBER SET         *
        '*******************************************************
        ReDim NPrefer(Nvf)
        ReDim NPrefT(20)

        '*******************************************************
        '*        EFFECTIVE DEGREE OF FREEDOM NUMBER           *
        '*******************************************************
        Nall = Npoint * Ndim
        ReDim Lcomp(Nall)
        ' Each component starts at 1. Components with a nonzero kind and a zero value are set to 0
        ' and counted, and the survivors are renumbered 1 to Neff in order. For example, with Ndim
        ' 4, two nodes and node 1 component 2 fixed to 0, Lcomp becomes 1,0,2,3,4,5,6,7 and Neff
        ' is 7.
        For n = 1 To Nall
            Lcomp(n) = 1
        Next n
        k = 0
        For n = 1 To Npoint
            n1 = Ndim * (n - 1)
            For nb = 1 To 4
                If KBCon(n, nb) = 0 Then Continue For
                If VBCon(n, nb) <> 0 Then Continue For
                n0 = n1 + nb
                ' Skips an entry that is already removed, so the count matches the number of
                ' zeros.
                If Lcomp(n0) <= 0 Then Continue For
                k = k + 1
                Lcomp(n0) = 0
            Next nb
        Next n
        Neff = Nall - k
        k = 0
        For n = 1 To Nall
            If Lcomp(n) <= 0 Then Continue For
            k = k + 1
            Lcomp(n) = k
        Next n
        '*******************************************************
        '*            PRESSURE FIX  VARIABLE KEEPED            *
        '*******************************************************
        NBvar = 0
        ' Constraints with a nonzero value stay unknowns. Their values are carried in KBfix/VBfix,
        ' and InitDataSet writes them into Tffx.
        For n = 1 To Npoint
            For nb = 1 To 4
                If KBCon(n, nb) = 0 Then Continue For
                If VBCon(n, nb) = 0 Then Continue For
                NBvar = NBvar + 1
            Next nb
        Next n
        ReDim KBfix(NBvar)
        ReDim KBkind(NBvar)
        ReDim VBfix(NBvar)
        '*******************************************************
        '*     SEARCHING PRESSURE FIX POINT FROM BOUND COND    *
        '*******************************************************
        k = 0 : k1 = 0
        RatePress1 = 1
        ' k advances four per node, so it matches the Ndim-strided Lcomp position when Ndim is 4.
        For n = 1 To Npoint
            For nb = 1 To 4
                k = k + 1
                If KBCon(n, nb) = 0 Then Continue For
                If VBCon(n, nb) = 0 Then Continue For
                k1 = k1 + 1
                KBfix(k1) = Lcomp(k)
                VBfix(k1) = VBCon(n, nb)    'PVがゼロでない場合
                ' KBkind flags the entries that come from component 4.
                If nb = 4 Then KBkind(k1) = 1
            Next nb
        Next n
        '*******************************************************
        '*              Solution Relaxation Code               *
        '*******************************************************
        ReDim KRelax(Neff)
        ' Unknowns with a prescribed nonzero value are excluded from relaxation by a 0 in KRelax.
        For n = 1 To Neff
            KRelax(n) = 1
        Next n
        For n = 1 To NBvar
            KRelax(KBfix(n)) = 0
        Next n

        '*******************************************************
        '*           Parameter Nw　Each Node                   *
        '*******************************************************
        ReDim Nw(Npoint)
        ' The freshly reallocated Nw counts, for each compressed node, how many element node slots
        ' refer to it.
        For ke = 1 To Nelem
            For ns = 1 To n2
                n = Kcomp(NNelem(ke, ns))
                Nw(n) = Nw(n) + 1
            Next ns
        Next ke

    End Sub
    ''' <summary>
    ''' Fills W(1) to W(MCell + 1) with Rnd values in [0, 1).
    ''' </summary>
    Private Sub InitW()
        Dim I As Integer

        For I = 1 To MCell + 1
            W(I) = Rnd()
        Next
    End Sub
    ''' <summary>
    ''' Fills WM over MCell rows and Ninp + 1 columns with Rnd values in [0, 1).
    ''' </summary>
    Private Sub InitWM()
        Dim I As Integer
        Dim J As Integer

        For I = 1 To MCell
            For J = 1 To Ninp + 1
                WM(I, J) = Rnd()
            Next
        Next
    End Sub
    ''' <summary>
    ''' Repeats passes over the Ndata samples, calling Forward, OutLearn and MidLearn for each one.
    ''' It stops when the largest absolute error in a pass is below EpsAI, or after 10000 passes,
    ''' whichever comes first.
    ''' </summary>
    Private Sub Learning()
        Dim ErrMax As Single
        Dim I As Integer
        Dim Count As Integer
        Dim NErrMax As Integer
        Dim ErrSample As Single

        NErrMax = 10000
        Count = 0

        Do

            'Forward
            ErrSample = 0
            Dim fvalue As Single
            ErrMax = 0
            For I = 1 To Ndata
                fvalue = Forward(I)
                OutLearn(I, fvalue)
                MidLearn(I, fvalue)
                ' ErrSample is one sample's absolute error, taken before that sample's update;
                ' ErrMax keeps the maximum over the pass.
                ErrSample = Math.Abs(fvalue - TfZ(I))
                If ErrSample > ErrMax Then ErrMax = ErrSample
            Next
            ' Count rises once per full pass, so NErrMax limits passes, not single samples.
            Count = Count + 1
        Loop Until ErrMax < EpsAI Or Count = NErrMax

        '学習終了
    End Sub
    ''' <summary>
    ''' Runs one outer iteration: the flow solve, a result check, and copying Tf into Tff. It then
    ''' runs convergence tests and relaxation, and the temperature solve when KindTherm &gt; 0.
    ''' iconv is 1 when the iteration is judged finished, and a negative ierror from the flow solve
    ''' ends the call early.
    ''' </summary>
    Private Sub MatrixCalc(ByRef iconv As Integer, ByRef ierror As Integer, ByVal ik As Integer, ByVal mbh As Integer, ByVal mbht As Integer, ByRef bb As Double)
        Dim n As Integer
        Dim Svel As Double
        Dim Stemp As Double
        Dim dTemp1, ftemp, ftemp0, ftemp1 As Double

        iconv = 0

        If NDmatrix = 1 Then
            FlowAnalysis(ierror, ik, mbh)
        Else
            FlowAnalysisD(ierror, ik, mbh)
        End If

        If ierror < 0 Then Exit Sub

        '計算エラーをチェック
        Call PressCheck()
        For n = 1 To Neff
            Tff(n) = Tf(n)
        Next

        ' With no flow kind, no temperature and Kconv 0, a single solve is treated as converged.
        If KindFlow = 0 And KindTherm = 0 And Kconv = 0 Then
            iconv = 1
            Exit Sub
        End If
        ' From the second iteration on, FluctCheckV sets bb and Svel, and after the third
        ' iteration Svel >= bb marks convergence. When bb exceeds the previous Svelold, velocity
        ' and the fourth component are relaxed.
        If ik > 1 Then
            Call FluctCheckV(bb, Svel)
            If ik > 3 Then If Svel >= bb Then iconv = 1
            If bb > Svelold Then
                Call RelaxVel2D()
                Call RelaxPress2()
            End If
        End If

        ' The check is repeated after any relaxation. On the final iteration NKmax, Svel >= bb
        ' sets iconv, and bb is kept as Svelold for the next comparison.
        Call FluctCheckV(bb, Svel)
        If ik = NKmax Then If Svel >= bb Then iconv = 1
        Svelold = bb

        If KindTherm > 0 Then
            ' DoEvents lets the form handle pending window messages between the flow and
            ' temperature solves.
            System.Windows.Forms.Application.DoEvents()

            ' The flow branch tests NDmatrix = 1, while this one tests < 2, so the two choose
            ' differently only when NDmatrix is 0 or below.
            If NDmatrix < 2 Then
                TempAnalysis(ierror, ik, mbht)
            Else
                TempAnalysisD(ierror, ik, mbht)
            End If

            For n = 1 To Npoint
                Tft(n) = Tf(n)
            Next n

            ' From the third iteration, if the temperature change Stemp grew since the last one,
            ' RelaxCalcD recombines each node's new, old and older temperature. The change is then
            ' measured again before Stempold is updated.
            If ik > 1 Then
                Call FluctCheckT(dTemp1, Stemp)   '***＊variation amount of temperature
                If ik > 2 Then
                    If Stemp > Stempold Then
                        For n = 1 To Npoint
                            ftemp0 = Tf(n)
                            ftemp1 = Told(n)
                            ftemp = Toldx(n)
                            Call RelaxCalcD(ftemp0, ftemp1, ftemp)
                            Tf(n) = ftemp0
                            Tft(n) = ftemp0
                        Next
                        Call FluctCheckT(dTemp1, Stemp)   '***＊variation amount of temperature
                    End If
                End If
                Stempold = Stemp
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the flow solve and, when KindTherm &gt; 0, the temperature solve once, with no
    ''' convergence test. It calls RelaxTreat when Kinit &gt; 0 and returns early on a negative
    ''' ierror.
    ''' </summary>
    Private Sub MatrixCalcT(ByRef ierror As Integer, ByVal mbh As Integer, ByVal mbht As Integer)
        Dim n As Integer

        If NDmatrix = 1 Then
            FlowAnalysisT(ierror, mbh)
        Else
            FlowAnalysisTD(ierror, mbh)
        End If

        If ierror < 0 Then Exit Sub

        '計算エラーをチェック
        Call PressCheck()
        For n = 1 To Neff
            Tff(n) = Tf(n)
        Next n
        If Kinit > 0 Then
            Call RelaxTreat()
        End If

        If KindTherm > 0 Then
            System.Windows.Forms.Application.DoEvents()
            If NDmatrix < 2 Then
                TempAnalysisT(ierror, mbht)
            Else
                TempAnalysisTD(ierror, mbht)
            End If
        End If
    End Sub
End Class
