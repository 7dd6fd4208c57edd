''' <summary>
''' Shared module: the model, the run conditions, the view state and the work arrays that every
''' form reads, and the routines they share.
''' </summary>
Public Module FL3DCom

    '----- ファイル環境・オプション -----
    Public Cr, DirOpen, Fm, Fy, Fadd, Title, CalcRes As String
    Public Fpara(2) As String
    Public UFileA(6) As String
    Public KnewUFileA, KfileOK, InOut, KdataChange As Integer
    Public Koption(3) As Integer
    Public Kscreen, KcomSide As Integer
    Public Timst As Date

    '----- 解析データ -----
    Public Ndim, Nelem, Npoint, KindElem, IncVisc, Kvisc, KBodyForce, InitDataV, InitDataT, KpressP As Integer
    Public NboundP, NboundPb, NboundS, NboundSb, NBtempP, NBtempPb, NBtempS, NBtempSb, Nflux, Nfluxb As Integer
    Public NNelem(,), JfixP(,), JfixS(,), KsurfRest(,), KsurfTrest(,), KsurfFlux(,) As Integer
    Public NrestP(), NTrestP() As Integer
    Public Xdata(), Ydata(), Zdata(), TempFixP(), TempFixS(), Pnorm(), TempInit() As Single
    Public VfixP(,), VfixS(,), Vinit(,), BoundSVal(,) As Single
    Public Rou, Rmyu, Rlamda, Ctherm, PressStd As Single
    Public Avisc(5), Accel(3) As Single

    '----- 計算条件 -----
    Public Mstat, Kreverse, KindFlow, KindTherm, KindWall, Kconv, NKmax, Ntime, Ngaus, NDmatrix, Nall As Integer
    Public TimeMax, DtimeInit, DvelMax, Tempi, TempWall, VelAve, EpsCalc, Dtime, TimeNew, Cratio As Single
    Public KAICalc, NparaSet As Integer
    Public ParaSet(,) As Single

    '----- 計算用作業領域 -----
    Public Kcomp(), KRcomp(), Lcomp(), NPrefer(), Nw() As Integer
    Public Shape(20), Ds(20), Dt(20), Du(20), Dss(20), Dtt(20), Duu(20), Dst(20), Dtu(20), Dus(20) As Double
    Public Dx(20), Dy(20), Dz(20) As Double
    Public XE(20), YE(20), ZE(20), UE(20), VE(20), WE(20), TE(20), UEb(20), VEb(20), WEb(20) As Double
    Public XG(27), YG(27), ZG(27), UG(27), VG(27), WG(27), TG(27) As Double
    Public Tr(20, 27) As Double
    Public PosGaus(3), WeightG(3) As Double
    Public RJmat(3, 3), RinvJ(3, 3), RinvJT(3, 3) As Double
    Public Tff(), Tffx() As Double
    Public PDVel(,), PDVelX(,), PDVelXX(,) As Double

    '----- 後処理 -----
    Public KindPost, Kvalue, Ktime, NDisp, Kcolorfill, KcontourPoint, KVecStep As Integer
    Public VdispMin, VdispMax, VecMaxb As Single
    Public Tfp() As Single

    '----- 作画 -----
    Public KE1, KE2, NSdraw, KrearTreat, KnumSize, KnumSb As Integer
    Public KE3DCut(3), KsurfPoint(8) As Integer
    Public KdrawElem(), KEorder(), KSorder(), KinnerLine(), KAppPoint() As Integer
    Public KSelem(,), KAppSide(,) As Integer
    Public KSideLine(,,) As Integer
    Public Xmodel(), Ymodel(), Zmodel(), Xview(), Yview(), Zview(), Xscreen(), Yscreen(), Xmouse(), Ymouse() As Single
    Public AxisMin(3), AxisMax(3), CenterPos(3), Xdraw(8), Ydraw(8) As Single
    Public TransMat(4, 4) As Single
    Public Rlenmax, Rlenmodel, DistFactor, HFactor, Eyeh, EyeAngle, ZRotate As Single
    Public XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xlower, Xupper, Ylower, Yupper As Single

    '----- マウスによる境界条件設定 -----
    Public KmouseDset, KmouseElem, KmouseSurf, KmouseDchange, KDrawDatMod, KStage As Integer

    Public Enum ShpFnc
        eShapeFnc = 1
    End Enum

    Public Enum IJacobSw
        Ijacob1Do = 1
    End Enum

End Module
