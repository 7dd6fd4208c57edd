' Holds a 20-node element flow solver behind a form that shows three labels, two picture boxes and
' a progress bar. BandWidth sizes the band storage from the node and equation numbering. For one
' element, CalcPrep or CalcPrepT first gathers node coordinates, velocities, temperatures and the
' nine nodal derivatives into element-local arrays. CalcParam then sets TauPS, and CoefMatrix
' integrates over Gauss points and packs the results into the 80 by 80 Ek. AICalc separately
' scales the stored parameter sets and retrains a small weight model.
Imports System.IO
Partial Public Class FL3DCal4
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        '    この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '   InitializeComponent() 呼び出しの後で初期化を追加してください。

    End Sub

    '   フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on the explicit Dispose path; the base class is disposed in
        ' both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '   Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    '   メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    '   Windows フォーム デザイナを使用して変更できます。  
    '   コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(120, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(254, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "３次元流れ解析計算の実行（バンドマトリックス法）"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(256, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Label2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(40, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Label3"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(128, 192)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(145, 24)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Location = New System.Drawing.Point(128, 136)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(300, 24)
        Me.PictureBox2.TabIndex = 4
        Me.PictureBox2.TabStop = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(48, 248)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(400, 24)
        Me.ProgressBar1.TabIndex = 5
        '
        'FL3DCal4
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(496, 302)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FL3DCal4"
        Me.Text = "FL3DCal4"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

    Private SwK As StreamWriter
    Private SwK2 As StreamWriter

    Private FparaX, Fdumy As String
    Private Kinit, NBvar, Neff, Nvf, NxF, NxT As Integer
    Private Fw1, Fw2, RateMAmax, RatePress0, RatePress1, Stempold, Svelold, TauPS, TimeStd, VelAve0, VelAve1 As Single

    ''' <summary>
    ''' NPrefT receives, for each local node 1 to 20, the compacted node number written by CalcPrep
    ''' and CalcPrepT.
    ''' </summary>
    Private KBfix(), KBkind(), KRelax(), KVarMax(8), NPrefT() As Integer
    Private NTrest() As Integer
    ''' <summary>
    ''' Index 0 is unused, so each 20x20 block holds one node pair per entry; Ek is 80 square
    ''' because each of the 20 nodes carries four unknowns.
    ''' </summary>
    Private Bkx(20, 20), Bky(20, 20), Bkz(20, 20), Ek(80, 80) As Double
    Private Exx(20, 20), Exy(20, 20), Exz(20, 20), Eyx(20, 20) As Double
    Private Eyy(20, 20), Eyz(20, 20), Ezx(20, 20), Ezy(20, 20), Ezz(20, 20) As Double
    ''' <summary>
    ''' ForceB columns 1 to 3 collect body force per direction for the velocity rows, and column 4
    ''' collects the TauPS-weighted part for the pressure row; PDE holds the nine PDVel derivatives
    ''' per local node.
    ''' </summary>
    Private ForceB(20, 4), Hp(20, 20), Hsx(20, 20), Hsy(20, 20), Hsz(20, 20) As Double
    ''' <summary>
    ''' TEb holds the node temperature taken from Tftx alone, while TE may hold an average (see
    ''' CalcPrepT).
    ''' </summary>
    Private Hx(20, 20), Hy(20, 20), Hz(20, 20), PDE(20, 9), RM(20), TEb(20) As Double
    Private TempFix(), Tf(), Tff0(), Tft(), Tftx(), Tk(,), Told(), Toldx(), VBfix(), Vold(), Voldx() As Double
    Private HElem() As Single
    Private TimeVMax(8), VarMax(8), Zq(2) As Single

#Region "AICalc"

    ''' <summary>
    ''' MCell sets the length of W and the row count of WM, Ninp is the number of input columns used
    ''' from ParaSet, and Ndata is the sample count.
    ''' </summary>
    Private MCell, Ndata, Ninp As Integer
    Private Alpha, EpsAI As Single
    Private DSet(,) As Single
    ''' <summary>
    ''' Pmax holds one scale per input column, and TfZ holds one target per sample.
    ''' </summary>
    Private Pmax(), TfM(), TfZ(), W() As Single
    Private WM(,) As Single

#End Region

    ''' <summary>
    ''' Copies the first Ninp columns of each parameter set into DSet, derives a target per set,
    ''' scales the inputs, and then runs Learning; weights are created only on the first call.
    ''' </summary>
    Private Sub AICalc()
        '   ********************************
        '   *  Visualization of AI-Process *
        '   ********************************

        Dim M, N As Integer
        Dim DataNow As Single
        ' KAICalc = 0 marks the first call; ReDim without Preserve creates zeroed W and WM here,
        ' and later calls keep the learned weights.
        If KAICalc = 0 Then
            '   / *** Initizalization ***
            MCell = 3
            Ninp = 3
            '   / *** Initialize W at first, secondary and final layers ***
            ReDim W(MCell + 1)
            ReDim WM(MCell, Ninp + 1)
        End If
        '   / *** Dimension ***
        Ndata = NparaSet
        ' These arrays are re-created on every call, so Pmax restarts at zero and the running
        ' maximum below is rebuilt from the current data only.
        ReDim DSet(Ndata, Ninp), TfZ(Ndata), TfM(MCell), Pmax(Ninp)
        '   / *** Training Data Set ***
        For M = 1 To NparaSet
            For N = 1 To Ninp
                DataNow = ParaSet(M, N)
                DSet(M, N) = DataNow
                ' Pmax(N) becomes the largest value seen in column N, or stays 0 if no value is
                ' positive.
                If DataNow > Pmax(N) Then Pmax(N) = DataNow
            Next N
            DataNow = 0
            For N = 4 To 6
                DataNow += ParaSet(M, N)
            Next N
            ' The target is the sum of columns 4 to 6 divided by 30; for example 9, 12 and 9 give
            ' 30 / 30 = 1.0.
            TfZ(M) = DataNow / 30!
        Next M
        ' Column 1 is scaled by a fixed 0.1 instead of its data maximum, so a value of 0.05
        ' becomes 0.5 after the division below.
        Pmax(1) = 0.1!
        For M = 1 To NparaSet
            For N = 1 To Ninp
                DSet(M, N) = DSet(M, N) / Pmax(N)
            Next N
        Next M
        ' Reseeds Rnd from the system timer, so the first-call weights differ from run to run.
        Randomize()
        Alpha = 10.0!
        EpsAI = 0.1!
        '   / *** Initial Learning ***
        If KAICalc = 0 Then
            InitWM()
            InitW()
        End If
        '   / *** Learining Process ***
        Learning()
        '   / *** Initial Setting End ***
        KAICalc = 1
    End Sub

    ''' <summary>
    ''' Returns two half-bandwidths. mbh is the widest spread of active equation numbers (Lcomp)
    ''' inside any one element, and mbht is the widest difference of compacted node numbers (Kcomp)
    ''' between two nodes of the same element; both are increased by one to count the diagonal.
    ''' </summary>
    Private Sub BandWidth(ByRef mbh As Integer, ByRef mbht As Integer)
        '   /
        '   / ***  BandWidth H-MAT ***
        '   /
        Dim KP, Li, Lim, LiA, [LiB], N, M, KB, MAB, NPA, NPB, NA As Integer
        Dim mkinc As Integer
        ' Only KindElem = 0 sets the 20 nodes per element; otherwise mkinc stays 0, the inner
        ' loops do nothing, and both results come back as 1.
        If (KindElem = 0) Then mkinc = 20
        mbh = 0
        mbht = 0
        For N = 1 To Nelem
            [LiB] = 0
            LiA = 0
            For M = 1 To mkinc
                KP = NNelem(N, M)
                NPA = Kcomp(KP)
                ' Ndim acts as the stride of equation slots per node; the four increments below
                ' visit slots NA+1 to NA+4, for example 9 to 12 when Ndim = 4 and NPA = 3.
                NA = Ndim * (NPA - 1)
                For MAB = 1 To 4
                    NA += 1
                    Li = Lcomp(NA)
                    ' An Lcomp of 0 marks a slot without an equation, and such slots are left out
                    ' of the spread.
                    If (Li > 0) Then
                        ' LiA = 0 means no active slot has been seen yet in this element, so the
                        ' first one sets both the minimum and the maximum.
                        If (LiA = 0) Then
                            LiA = Li
                            [LiB] = Li
                        Else
                            If (Li < LiA) Then LiA = Li
                            If (Li > [LiB]) Then [LiB] = Li
                        End If
                    End If
                Next MAB
                ' Only later nodes are compared, so each pair of nodes is checked once.
                If (M < mkinc) Then
                    For MAB = M + 1 To mkinc
                        KB = NNelem(N, MAB)
                        NPB = Kcomp(KB)
                        Lim = System.Math.Abs(NPA - NPB)
                        If (Lim > mbht) Then mbht = Lim
                    Next MAB
                End If
            Next M
            ' An element whose equation numbers span 15 to 47 gives Lim = 32, and that becomes mbh
            ' = 33 after the final increment.
            Lim = [LiB] - LiA
            If (Lim > mbh) Then mbh = Lim
        Next N
        mbh += 1
        mbht += 1
    End Sub

    ''' <summary>
    ''' Computes TauPS for element ie from values at evaluation slot npp = 0; for KindElem = 0 the
    ''' shape functions are first evaluated at local point (0, 0, 0).
    ''' </summary>
    Private Sub CalcParam(ByVal ie As Integer, ByVal kindvisc As Integer)
        '   /
        '   / ***  Parameters in Shear Rate  ***
        '   /
        Dim npp As Integer = 0
        Dim difu, hsp, rouji, rtu, rvis, sp, ssp, tb, yg, zg As Double
        '   / *** Jacobian ***
        If (KindElem = 0) Then
            yg = 0
            zg = 0
            ShapeFunc(ShpFnc.eShapeFnc, yg, zg, 0.0#)
        End If
        JacobElem(ie, IJacobSw.Ijacob1Do, npp, ssp)
        rvis = Rmyu
        ' Viscosity depends on shear rate and temperature only when both kindvisc and Kvisc are
        ' positive; otherwise the constant Rmyu is used.
        If (kindvisc > 0) And (Kvisc > 0) Then
            '   / *** Viscosity ***
            ShearRate(difu, ssp, sp)
            Dim TempG As Double
            If (KindTherm = 0) Then
                TempG = Tempi
            Else
                TempG = TG(npp)
            End If
            ViscEqua(rvis, sp, TempG)
        End If
        ' hsp is the speed magnitude at the evaluation slot, and it drives the advective term rtu
        ' below.
        hsp = System.Math.Sqrt(UG(npp) ^ 2 + VG(npp) ^ 2 + WG(npp) ^ 2)
        ' Mstat = 0 drops the time term; otherwise the term is 2 / Dtime.
        If (Mstat = 0) Then
            rouji = 0.0#
        Else
            rouji = 2.0! / Dtime
        End If
        ' yg is reused here as the element size HElem(ie).
        yg = HElem(ie)
        rtu = 2.0# * hsp / yg
        difu = 4.0# * (rvis / Rou) / (yg * yg)
        ' Example: steady flow, speed 1, h = 0.1 and rvis/Rou = 0.001 give rtu = 20 and difu =
        ' 0.4, so tb = 1 / sqrt(400.16), about 0.04999, which is then scaled by Cratio.
        tb = 1.0# / System.Math.Sqrt(rouji * rouji + rtu * rtu + difu * difu)
        TauPS = Cratio * tb
    End Sub

    ''' <summary>
    ''' Loads element ie into the local arrays that CoefMatrix and the shape routines read, one
    ''' entry per local node 1 to 20; Lcomp maps each node's equation slots to global equation
    ''' numbers.
    ''' </summary>
    Private Sub CalcPrep(ByVal ie As Integer)
        '   /
        '   / ***  Velocity Preparing ***
        '   /
        Dim Ib, Lcmp, M, N, npp, Nppa, Nppb, Nppc, mkinc As Integer
        If (KindElem = 0) Then mkinc = 20
        N = 0
        For Ib = 1 To mkinc
            M = NNelem(ie, Ib)
            npp = Kcomp(M)
            XE(Ib) = Xdata(M)
            YE(Ib) = Ydata(M)
            ZE(Ib) = Zdata(M)
            NPrefT(Ib) = npp
            TE(Ib) = Tft(npp)
            ' Nppa is the node's first equation slot: offsets 0 to 2 are the three velocity
            ' components, and offset 3 is the pressure slot, which is recorded only in NPrefer.
            Nppa = Ndim * (npp - 1) + 1
            For Nppb = 0 To 2
                Lcmp = Lcomp(Nppa + Nppb)
                If (Nppb = 0) Then
                    ' Lcmp = 0 means the component has no equation, so the element sees a velocity
                    ' of zero for it.
                    If (Lcmp = 0) Then
                        UE(Ib) = 0
                    Else
                        UE(Ib) = Tff(Lcmp)
                    End If
                ElseIf (Nppb = 1) Then
                    If (Lcmp = 0) Then
                        VE(Ib) = 0#
                    Else
                        VE(Ib) = Tff(Lcmp)
                    End If
                ElseIf (Nppb = 2) Then
                    If (Lcmp = 0) Then
                        WE(Ib) = 0#
                    Else
                        WE(Ib) = Tff(Lcmp)
                    End If
                End If
            Next Nppb
            For Nppc = 0 To 3
                N += 1
                ' NPrefer runs 1 to 80 in the same four-per-node order as the rows and columns of
                ' Ek, so local row 4*Ib-3+k maps to global equation NPrefer(4*(Ib-1)+1+k).
                NPrefer(N) = Lcomp(Nppa + Nppc)
            Next Nppc
            For Nppb = 1 To 9
                PDE(Ib, Nppb) = PDVel(npp, Nppb)
            Next Nppb
        Next Ib
    End Sub

    ''' <summary>
    ''' Works like CalcPrep, but each value is the mean of the current array (Tft, Tff) and its x
    ''' counterpart (Tftx, Tffx), and the x values are also kept alone in TEb, UEb, VEb and WEb; for
    ''' example, Tft = 300 and Tftx = 310 give TE = 305 and TEb = 310.
    ''' </summary>
    Private Sub CalcPrepT(ByVal ie As Integer)
        '   /
        '   / ***  Velocity Preparing ***
        '   /
        Dim Ib, Lcmp, M, N, npp, Nppa, Nppb, mkinc As Integer
        Dim vrf As Double
        If (KindElem = 0) Then mkinc = 20
        N = 0
        For Ib = 1 To mkinc
            M = NNelem(ie, Ib)
            npp = Kcomp(M)
            XE(Ib) = Xdata(M)
            YE(Ib) = Ydata(M)
            ZE(Ib) = Zdata(M)
            NPrefT(Ib) = npp
            TE(Ib) = 0.5 * (Tft(npp) + Tftx(npp))
            TEb(Ib) = Tftx(npp)
            Nppa = Ndim * (npp - 1) + 1
            For Nppb = 0 To 3
                Lcmp = Lcomp(Nppa + Nppb)
                N += 1
                NPrefer(N) = Lcmp
                ' vrf is computed for every offset, but it is stored only for the three velocity
                ' offsets that have an equation.
                vrf = 0.5 * (Tff(Lcmp) + Tffx(Lcmp))
                If (Nppb = 0) Then
                    If (Lcmp = 0) Then
                        UE(Ib) = 0
                        UEb(Ib) = 0
                    Else
                        UE(Ib) = vrf
                        UEb(Ib) = Tffx(Lcmp)
                    End If
                ElseIf (Nppb = 1) Then
                    If (Lcmp = 0) Then
                        VE(Ib) = 0#
                        VEb(Ib) = 0#
                    Else
                        VE(Ib) = vrf
                        VEb(Ib) = Tffx(Lcmp)
                    End If
                ElseIf (Nppb = 2) Then
                    If (Lcmp = 0) Then
                        WE(Ib) = 0#
                        WEb(Ib) = 0#
                    Else
                        WE(Ib) = vrf
                        WEb(Ib) = Tffx(Lcmp)
                    End If
                End If
            Next Nppb
            For Nppb = 1 To 9
                PDE(Ib, Nppb) = PDVel(npp, Nppb)
            Next Nppb
        Next Ib
    End Sub

    ''' <summary>
    ''' Integrates over Ngaus to the power 3 Gauss points and adds into the 20x20 element arrays
    ''' with +=, so those arrays must be zero on entry for each element. Ek is then filled by
    ''' assignment. PDE, TauPS and the local node arrays must already be set by CalcPrep or
    ''' CalcPrepT and by CalcParam. izsm0 counts the points from 1 and indexes TG and the JacobElem
    ''' output.
    ''' </summary>
    Private Sub CoefMatrix(ByVal ie As Integer, ByVal kindvisc As Integer, ByVal mtg As Integer)
        '   /
        '   / ***  Coeff.Matrix  ***
        '   /
        Dim dipre(3), dipret(3), dipretb(3), EK_part(20) As Double
        Dim aa, es, visc As Double
        Dim sp, sumes, sumet, uvw, wrk, wrkt, wrkc, wrks, wrk2, wrk3, wrk5 As Double
        Dim ssp As Double
        Dim izsm0 As Integer
        Dim N, I, IA, Iv, JA, Jv As Integer
        Dim IKX, IKY, IKZ As Integer
        Dim L, LA As Integer
        Dim LKGX, LKGY, LKGZ As Integer
        Dim isz, isz2, isz3 As Integer
        '   / ***  Integral analysis  ***
        izsm0 = 0
        For isz = 1 To Ngaus
            Dim eta As Double = PosGaus(isz)
            For isz2 = 1 To Ngaus
                Dim xi As Double = PosGaus(isz2)
                For isz3 = 1 To Ngaus
                    Dim zeta As Double = PosGaus(isz3)
                    izsm0 += 1
                    '   / *** Jacobian ***
                    ShapeFunc(ShpFnc.eShapeFnc, eta, xi, zeta)
                    JacobElem(ie, IJacobSw.Ijacob1Do, izsm0, ssp)
                    ShapeFunc2(eta, xi, zeta)

                    ' The ssp returned by JacobElem, multiplied by the three Gauss weights, gives
                    ' the integration weight aa for this point.
                    aa = ssp * WeightG(isz) * WeightG(isz2) * WeightG(isz3)
                    '   / *** Calculation of Shear-rate ***
                    visc = Rmyu
                    If (kindvisc > 0) And (Kvisc > 0) Then
                        '   / *** Viscosity ***
                        If (Kvisc < 4) Then ShearRate(es, ssp, sp)
                        Dim TempG As Double
                        If (KindTherm = 0) Then
                            TempG = Tempi
                        Else
                            TempG = TG(izsm0)
                        End If
                        ViscEqua(visc, sp, TempG)
                    End If
                    '   / *** Velocity Derivatives ***
                    For Iv = 1 To 3
                        dipre(Iv) = 0
                        dipret(Iv) = 0
                        dipretb(Iv) = 0
                    Next Iv
                    ' Interpolates the nodal derivatives to the point: dipre takes PDE columns 1,
                    ' 4 and 7, dipret takes 2, 5 and 8, and dipretb takes 3, 6 and 9; these feed
                    ' the x, y and z columns of the E blocks.
                    For N = 1 To 20
                        dipre(1) += Shape(N) * PDE(N, 1)
                        dipre(2) += Shape(N) * PDE(N, 4)
                        dipre(3) += Shape(N) * PDE(N, 7)
                        dipret(1) += Shape(N) * PDE(N, 2)
                        dipret(2) += Shape(N) * PDE(N, 5)
                        dipret(3) += Shape(N) * PDE(N, 8)
                        dipretb(1) += Shape(N) * PDE(N, 3)
                        dipretb(2) += Shape(N) * PDE(N, 6)
                        dipretb(3) += Shape(N) * PDE(N, 9)
                    Next N
                    '   / *** Coeff.on Velocity [ VX? ***
                    For L = 1 To 20
                        EK_part(L) = 0.0#
                    Next L
                    ' EK_part(L) maps the local second derivatives of shape L to global ones
                    ' through RinvJT: each pure term is weighted by the squared norm of its RinvJT
                    ' column, and each mixed term, doubled, by the dot product of the paired
                    ' columns (1,2), (2,3) and (3,1).
                    For L = 1 To 20
                        '   / *** Second Derivatives with respect to DS,DT,DU ***
                        sumes = 0.0#
                        For Jv = 1 To 3
                            Select Case Jv
                                Case 1
                                    wrkt = Dss(L)
                                Case 2
                                    wrkt = Dtt(L)
                                Case 3
                                    wrkt = Duu(L)
                            End Select
                            sumes += wrkt * (RinvJT(1, Jv) ^ 2 + RinvJT(2, Jv) ^ 2 + RinvJT(3, Jv) ^ 2)
                        Next Jv
                        '   / *** Second Derivatives for multi-variables ***
                        sumet = 0.0#
                        For Jv = 1 To 3
                            Select Case Jv
                                Case 1
                                    JA = 2
                                    wrkt = 2.0# * Dst(L)
                                Case 2
                                    JA = 3
                                    wrkt = 2.0# * Dtu(L)
                                Case 3
                                    JA = 1
                                    wrkt = 2.0# * Dus(L)
                            End Select
                            uvw = 0.0#
                            For N = 1 To 3
                                uvw += RinvJT(N, Jv) * RinvJT(N, JA)
                            Next N
                            sumet += wrkt * uvw
                        Next Jv
                        EK_part(L) = sumes + sumet
                    Next L
                    For Iv = 1 To 20
                        wrk2 = Dx(Iv) * dipre(1) + Dy(Iv) * dipre(2) + Dz(Iv) * dipre(3)
                        wrk3 = Dx(Iv) * dipret(1) + Dy(Iv) * dipret(2) + Dz(Iv) * dipret(3)
                        wrk5 = Dx(Iv) * dipretb(1) + Dy(Iv) * dipretb(2) + Dz(Iv) * dipretb(3)
                        For L = 1 To 20
                            ' The viscous term uses grad N_Iv dot grad N_L, and the same value
                            ' goes into all three directional blocks.
                            wrkc = Dx(Iv) * Dx(L) + Dy(Iv) * Dy(L) + Dz(Iv) * Dz(L)
                            wrk = visc * wrkc * aa
                            Bkx(Iv, L) += wrk
                            Bky(Iv, L) += wrk
                            Bkz(Iv, L) += wrk
                            wrk = Shape(Iv) * aa
                            Hx(Iv, L) += wrk * Dx(L)
                            Hy(Iv, L) += wrk * Dy(L)
                            Hz(Iv, L) += wrk * Dz(L)
                            '   / *** SUPG term related to Velocity [kl1 = 2] ***
                            wrks = Shape(Iv) * aa
                            Hsx(Iv, L) += wrks * Dx(L)
                            Hsy(Iv, L) += wrks * Dy(L)
                            Hsz(Iv, L) += wrks * Dz(L)
                            ' Subtracts the TauPS-weighted viscous second-derivative term of shape
                            ' L, projected on the gradient of test function Iv, from the
                            ' pressure-row velocity blocks.
                            wrks = -TauPS * visc * EK_part(L) * aa / Rou
                            Hsx(Iv, L) += Dx(Iv) * wrks
                            Hsy(Iv, L) += Dy(Iv) * wrks
                            Hsz(Iv, L) += Dz(Iv) * wrks
                            ' Hp is the pressure-pressure block: TauPS / Rou times grad N_Iv dot
                            ' grad N_L.
                            wrks = TauPS * aa / Rou
                            sumes = Dx(Iv) * Dx(L) + Dy(Iv) * Dy(L) + Dz(Iv) * Dz(L)
                            Hp(Iv, L) += wrks * sumes
                            ' With mtg = 0 the E blocks and the extra Hs terms receive nothing at
                            ' this point, and Ek later uses whatever the E arrays already hold.
                            If (mtg > 0) Then
                                wrk = Rou * Shape(Iv) * Shape(L) * aa
                                Exx(Iv, L) += wrk * dipre(1)
                                Exy(Iv, L) += wrk * dipret(1)
                                Exz(Iv, L) += wrk * dipretb(1)
                                Eyx(Iv, L) += wrk * dipre(2)
                                Eyy(Iv, L) += wrk * dipret(2)
                                Eyz(Iv, L) += wrk * dipretb(2)
                                Ezx(Iv, L) += wrk * dipre(3)
                                Ezy(Iv, L) += wrk * dipret(3)
                                Ezz(Iv, L) += wrk * dipretb(3)
                                sumes = TauPS * Shape(L) * aa
                                Hsx(Iv, L) += sumes * wrk2
                                Hsy(Iv, L) += sumes * wrk3
                                Hsz(Iv, L) += sumes * wrk5
                            End If
                        Next L
                        ' Components with zero acceleration are skipped; column 4 collects TauPS
                        ' times Accel(I) times the matching derivative of shape Iv.
                        If (KBodyForce > 0) Then
                            For I = 1 To 3
                                If (Accel(I) <> 0) Then
                                    wrk = Rou * Accel(I) * aa
                                    ForceB(Iv, I) += Shape(Iv) * wrk
                                    wrk = TauPS * Accel(I) * aa
                                    If (I = 1) Then
                                        sumes = Dx(Iv)
                                    ElseIf (I = 2) Then
                                        sumes = Dy(Iv)
                                    ElseIf (I = 3) Then
                                        sumes = Dz(Iv)
                                    End If
                                    ForceB(Iv, 4) += sumes * wrk
                                End If
                            Next I
                        End If
                    Next Iv
                Next isz3
            Next isz2
        Next isz

        '   / ***  MINC=1,MKINC ***
        For Iv = 1 To 20
            ' Node Iv owns Ek rows IA to IA+3 for u, v, w and p, so Iv = 2 gives rows 5 to 8; IKX,
            ' IKY and IKZ are the v, w and p rows, and the columns follow the same pattern.
            IA = 4 * Iv - 3
            '   / *** Summation for multi-variables ***
            IKX = IA + 1
            IKY = IA + 2
            IKZ = IA + 3
            For L = 1 To 20
                LA = 4 * L - 3
                LKGX = LA + 1
                LKGY = LA + 2
                LKGZ = LA + 3
                '   / ***Ek(I,L) ~ I:Velocity, L:Velocity + Pressure ***
                Ek(IA, LA) = Bkx(Iv, L) + Exx(Iv, L)
                Ek(IA, LKGX) = Exy(Iv, L)
                Ek(IA, LKGY) = Exz(Iv, L)
                Ek(IKX, LA) = Eyx(Iv, L)
                Ek(IKX, LKGX) = Bky(Iv, L) + Eyy(Iv, L)
                Ek(IKX, LKGY) = Eyz(Iv, L)
                Ek(IKY, LA) = Ezx(Iv, L)
                Ek(IKY, LKGX) = Ezy(Iv, L)
                Ek(IKY, LKGY) = Bkz(Iv, L) + Ezz(Iv, L)
                ' The pressure columns of the velocity rows come from H; the pressure row takes Hs
                ' for the velocity columns and Hp for the pressure column.
                Ek(IA, LKGZ) = Hx(Iv, L)
                Ek(IKX, LKGZ) = Hy(Iv, L)
                Ek(IKY, LKGZ) = Hz(Iv, L)
                Ek(IKZ, LA) = Hsx(Iv, L)
                Ek(IKZ, LKGX) = Hsy(Iv, L)
                Ek(IKZ, LKGY) = Hsz(Iv, L)
                Ek(IKZ, LKGZ) = Hp(Iv, L)
            Next L
        Next Iv
    End Sub


End Class
