' Declares the state shared by every part of the FL3LCom module as public fields: mesh counts and
' arrays, display scaling and view settings, face lists and flow-line data, plus DrawFocusRect for
' the selection rectangle. Arrays declared without bounds, such as NNelem and Xdata, are sized by
' ReDim in routines like DfileInput2U and Elem3DPrep. Option Strict Off lets implicit narrowing
' conversions compile, such as the Double from Math.Sqrt stored in Single variables.
Option Strict Off
Option Explicit On

Partial Module FL3LCom

    ''' <summary>
    ''' Single-precision π, used by the rotation builders to turn degrees into radians.
    ''' </summary>
    Public Const Pai As Single = 3.141593

    ''' <summary>
    ''' Cfix holds the vertical-to-horizontal dpi ratio set by DrawScale; CInc and CRed scale
    ''' KHSolver's step ratios after a gain and after none.
    ''' </summary>
    Public Cfix, CInc, CRed As Single
    Public Ctherm, DistFactor As Single
    Public EpsL, EyeAngle, Eyeh As Single
    Public HFactor, Rlenmax, Rlenmodel As Single
    Public TimeMax As Single
    Public XaxisMax, XaxisMin As Single
    Public Xlower, XRotate, Xupper, XYscale As Single
    Public YaxisMax, YaxisMin, Ylower, YRotate, Yupper As Single
    Public ZRotate As Single

    Public ArrText As New ArrayList()

    Public Cr, DirOpen, Fm, Fstruct, Fy, Title As String
    Public Timst As DateTime
    Public IncVisc, InOut, KBodyForce, KcomSide As Integer
    Public KdataBackup, KdataChange As Integer
    Public KdispENum, KdispPNum, KdispSNum As Integer
    Public KE1, KE2, KfileOK, KindElem, Kindex As Integer
    Public KindFLSet, KindFLSetb, KindPost, KindTherm As Integer
    Public KmouseDchange, KmouseElem, KmouseSurf As Integer
    Public KnewUFileA, KnumDisp, KnumSb, KnumSize As Integer
    Public KrearTreat, Kscreen, Ktime, Kvisc As Integer
    Public MeshStd As Integer
    Public Mstat As Integer
    Public Nall, NboundP, NboundS, NBtempP, NBtempS, Ndim As Integer
    Public Nelem, Nflux, Nflow, Nflowb, Ngaus, Npoint, NSdraw As Integer
    Public Nskip, Ntime As Integer

    ''' <summary>
    ''' KsurfPoint holds the eight nodes of the current face from SurfaceSet. SurfaceDraw,
    ''' InnerCheck2, EyeCheck, SurfSort and DistComp all read or overwrite it, so any face call
    ''' between setting and reading it changes what the reader sees.
    ''' </summary>
    Public KE3DCut(2), KsurfPoint(8) As Integer
    Public Pnorm(), Tfp() As Single
    Public UFileA(6) As String

    Public JfixP(,), JfixS(,), KdrawElem() As Integer, KEorder() As Integer
    Public KFcolor() As Integer, KinnerLine() As Integer, KSelem(,) As Integer
    Public KSorder() As Integer, KsurfFlux(,), KsurfRest(,) As Integer
    Public NNelem(,) As Integer, NPrefer() As Integer, NPstart() As Integer
    Public NrestP() As Integer

    Public Accel(3), Avisc(5), AxisMax(3), AxisMin(3), CenterPos(3), Dratio(3) As Single
    ''' <summary>
    ''' Shape holds the twenty values from the last ShapeFuncS call; ModelTrans reads rows 1..3 of
    ''' TransMat.
    ''' </summary>
    Public EpsX(3), Shape(20), TransMat(4, 4) As Single
    Public VE3DCut(2), VfixP(,), VfixS(,) As Single

    Public Xdata(), Ydata(), Zdata() As Single
    Public Xvar(3), Xdraw(8), Ydraw(8), Xmodel(), Ymodel(), Zmodel() As Single
    Public Xmouse(), Ymouse(), Xscreen(), Yscreen() As Single
    Public Xstart(), Ystart(), Zstart() As Single
    ''' <summary>
    ''' ElemCheck copies one element's node coordinates here, and CalFunc reads them during
    ''' KHSolver's search.
    ''' </summary>
    Public XE(20), YE(20), ZE(20) As Single
    Public Xview(), Yview(), Zview() As Single

#Region "フォーカス四角の表示"
    ''' <summary>
    ''' Orders each pair of corners so the rectangle gets non-negative width and height whichever
    ''' way the drag went.
    ''' </summary>
    Public Sub DrawFocusRect(ByRef gr As Graphics)

        Dim fpp1, fpp2 As System.Drawing.Point
        Dim rct1 As System.Drawing.Rectangle

        If Xmouse(1) <= Xmouse(2) Then
            fpp1.X = CInt(Xmouse(1))
            fpp2.X = CInt(Xmouse(2))
        Else
            fpp1.X = CInt(Xmouse(2))
            fpp2.X = CInt(Xmouse(1))
        End If

        If Ymouse(1) <= Ymouse(2) Then
            fpp1.Y = CInt(Ymouse(1))
            fpp2.Y = CInt(Ymouse(2))
        Else
            fpp1.Y = CInt(Ymouse(2))
            fpp2.Y = CInt(Ymouse(1))
        End If

        rct1.X = fpp1.X
        rct1.Y = fpp1.Y
        rct1.Width = fpp2.X - fpp1.X
        rct1.Height = fpp2.Y - fpp1.Y

        gr.DrawRectangle(System.Drawing.Pens.DarkGray, rct1)

    End Sub
#End Region

End Module
