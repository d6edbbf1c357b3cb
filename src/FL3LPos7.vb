''' <summary>
''' Traces flow lines through a 3-D element model from nodal velocities, draws them in perspective
''' over the element surfaces, and animates coloured markers that move along each line in step with
''' travel time. Load computes every line once (InitialSetS, then FlowLineCalc2, then InitialSetA).
''' Each later redraw goes through DrawExecute, which reads the option boxes, rebuilds the
''' projection when KparamChange is set, draws surfaces with SurfaceDraw2 and lines with
''' FlowLineDraw2, and records the view in a nine-slot undo history. The mouse handlers rotate
''' (Shift+left drag), zoom into a dragged rectangle, pan (middle drag) and scale (wheel), and steer
''' the drawing only through InitFlag, KmouseDrag, KindRot, KparamChange and the shared FL3LCom
''' state. Surfaces are projected from FL3LCom's transformed model coordinates, while flow points
''' keep their original coordinates and are projected here through TransMatA, so the code folds each
''' mouse rotation into TransMatA with TmatAcalc(1).
''' </summary>
Public Class FL3LPos7
    ''' <summary>
    ''' Off-screen image that every full redraw paints into; the wheel, pan and ReDrawExe then copy
    ''' it to the control scaled by DrawRatio and shifted by Xmove, Ymove.
    ''' </summary>
    Dim PicImage As Bitmap
    Dim Lab5Buf As String, LabBuf As String
    ''' <summary>
    ''' Undo history with slots 0 to 8, filled at index Nstore by DrawExecute and read back by
    ''' Button6; once the history is full the oldest slot is dropped.
    ''' </summary>
    Dim KcomStore(8), KE1Store(8), KE2Store(8), KMDragStore(8) As Integer
    Dim KrearStore(8), LineWStore(8) As Integer
    Dim DistFStore(8), HFactStore(8) As Single
    ''' <summary>
    ''' Accumulated 4×4 transform, 1-based, that takes flow points from centred original coordinates
    ''' to the current view, used by ModelTrans2; it must follow every rotation applied to the model
    ''' arrays.
    ''' </summary>
    Dim TransMatA(4, 4) As Single
    ''' <summary>
    ''' Flow line arrays are indexed (line, point) with points 0 to Nall; NFmax holds each line's
    ''' last point index, KEflow the element holding each point, NPflow the point where each marker
    ''' currently sits.
    ''' </summary>
    Dim KEflow(,) As Integer, NFmax() As Integer, NPflow(,) As Integer, NPflowS(,) As Integer
    ''' <summary>
    ''' TimeFlow is the travel time from a line's start to each of its points; TimeSum is the exact
    ''' time reached by each marker, kept apart from the point index it snaps to.
    ''' </summary>
    Dim TimeFlow(,) As Single, TimeSum(,) As Single, Xflow(,) As Single, Yflow(,) As Single, Zflow(,) As Single
    ''' <summary>
    ''' Per history slot, the KdrawElem visibility flag of each element.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    ''' <summary>
    ''' InitFlag 0 makes the next DrawExecute rebuild the axis ranges and, when KmouseDrag is 0,
    ''' recentre the model; 2 keeps the current view. KmouseDrag is 1 while the left button is held
    ''' and 2 once a rectangle has been drawn. KindRot nonzero marks a rotation or reset redraw,
    ''' which is not stored in the history.
    ''' </summary>
    Dim InitFlag As Integer, Kbackward As Integer, KeyShift As Integer, KindRot As Integer, KmouseDrag As Integer
    Dim KparamChange As Integer, LineWidth As Integer, NFdisp As Integer, NFrame As Integer, Nstore As Integer
    Dim DeltaStd As Single, DeltaTime As Single, DrawRatio As Single, TimeWait As Single
    ''' <summary>
    ''' Xm0, Ym0 hold the middle-button press point and Xm1, Ym1 the last pan position drawn; Xmb,
    ''' Ymb hold the last left-button position taken.
    ''' </summary>
    Dim Xm0 As Single, Ym0 As Single, Xm1 As Single, Ym1 As Single, Xmb As Single, Ymb As Single
    Dim Xmove As Single, Ymove As Single
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Finds where the segment from (x1,y1,z1), taken as inside element ie, to (x2,y2,z2), outside
    ''' it, meets the element boundary, by bisection. It returns icc 0 when the first point does not
    ''' test as inside, else icc 1 with the last midpoint in xc, yc, zc.
    ''' </summary>
    Private Sub CrossPoint(ByRef icc As Integer, ByVal ie As Integer, ByVal x1 As Single, ByVal y1 As Single, ByVal z1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal z2 As Single, ByRef xc As Single, ByRef yc As Single, ByRef zc As Single)
        Dim j As Integer, ke As Integer, kp As Integer, kp1 As Integer, neb As Integer
        Dim dx As Single, pv As Single, qv As Single, rv As Single
        Dim s1 As Single, t1 As Single, u1 As Single, s2 As Single, t2 As Single, u2 As Single, smid As Single, tmid As Single, umid As Single
        ' neb is set only for KindElem 0; for any other kind it stays 0 and no nodes are copied
        ' below.
        If FL3LCom.KindElem = 0 Then
            neb = 20
        End If
        dx = 0.001 * DeltaStd
        ' Copies element ie's node coordinates into the shared FL3LCom arrays before the
        ' ElemCheck2 calls, since ElemCheck2 itself takes no element number.
        For j = 1 To neb
            kp = FL3LCom.NNelem(ie, j)
            FL3LCom.XE(j) = FL3LCom.Xdata(kp)
            FL3LCom.YE(j) = FL3LCom.Ydata(kp)
            FL3LCom.ZE(j) = FL3LCom.Zdata(kp)
        Next
        ' Starting guess for the solver; ElemCheck2 returns the natural coordinates it reaches
        ' through s1, t1, u1.
        s1 = 0.2 : t1 = 0.2 : u1 = 0.2
        ElemCheck2(ke, s1, t1, u1, x1, y1, z1)
        If ke = 0 Then
            icc = 0
            Exit Sub
        End If
        icc = 1
        ' The second end starts the solver from the first end's result; only its coordinates are
        ' kept, not whether it tests as inside.
        s2 = s1 : t2 = t1 : u2 = u1
        ElemCheck2(ke, s2, t2, u2, x2, y2, z2)
        kp1 = 0
        ' Each pass tests the midpoint: an outside midpoint replaces the outer end and an inside
        ' one replaces the inner end, so end 1 always tests as inside and end 2 as outside while
        ' the gap shrinks.
        Do
            xc = 0.5 * (x1 + x2)
            yc = 0.5 * (y1 + y2)
            zc = 0.5 * (z1 + z2)
            smid = 0.5 * (s1 + s2)
            tmid = 0.5 * (t1 + t2)
            umid = 0.5 * (u1 + u2)
            ' smid, tmid, umid go in as the average of the two ends and come back as the solver's
            ' result for the midpoint, so the natural-coordinate gap roughly halves on each pass
            ' rather than exactly.
            ElemCheck2(ke, smid, tmid, umid, xc, yc, zc)
            If ke = 0 Then
                s2 = smid : t2 = tmid : u2 = umid
                x2 = xc : y2 = yc : z2 = zc
            Else
                s1 = smid : t1 = tmid : u1 = umid
                x1 = xc : y1 = yc : z1 = zc
            End If
            pv = s2 - s1
            qv = t2 - t1
            rv = u2 - u1
            ' Stops when the ends agree to 0.0001 in every natural coordinate; otherwise the
            ' 100-pass cap ends the search, and xc, yc, zc hold the last midpoint whichever side
            ' it fell on.
            If Math.Abs(pv) < 0.0001 And Math.Abs(qv) < 0.0001 And Math.Abs(rv) < 0.0001 Then Exit Do
            kp1 = kp1 + 1
        Loop While kp1 < 100
    End Sub
    ''' <summary>
    ''' Writes the points 0 to nx of flow line k as comma-separated X, Y, Z to a fixed file name in
    ''' FL3LCom.DirOpen, replacing any earlier file, then halts at the Stop statement.
    ''' </summary>
    Private Sub Debug1(ByVal k As Integer, ByVal nx As Integer)
        Dim i As Integer, buf1 As String = ""
        Dim fno As Integer = FreeFile(), fnm As String
        fnm = FL3LCom.DirOpen + "\" + "Fl3LPos6debug.dat"
        FileOpen(fno, fnm, OpenMode.Output)
        WriteLine(fno, "流跡線No.", k)
        buf1 = "＜点No.、X、Y、Z＞"
        WriteLine(fno, buf1)
        For i = 0 To nx
            buf1 = Str(i) + "," + Str(Xflow(k, i))
            buf1 = buf1 + "," + Str(Yflow(k, i))
            buf1 = buf1 + "," + Str(Zflow(k, i))
            WriteLine(fno, buf1)
        Next
        FileClose(fno)
        Stop
    End Sub
    ''' <summary>
    ''' Leaves a 40-pixel margin on each side of the picture box; for a 600×450 box the drawing area
    ''' is X 40 to 560 and Y 40 to 410.
    ''' </summary>
    Private Sub DrawAreaSet()
        FL3LCom.Xlower = 40
        FL3LCom.Xupper = PictureBox1.Width - 40
        FL3LCom.Ylower = 40
        FL3LCom.Yupper = PictureBox1.Height - 40
    End Sub
    ''' <summary>
    ''' Renders one full frame into gr. The option boxes are read first, so values typed in take
    ''' effect here; the InitFlag block sets the base view, the KparamChange block rebuilds the
    ''' projection and visibility data that SurfaceDraw2 reads, and the history is updated last from
    ''' the state just drawn.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        TextInputAll2()
        Dim buf1 As String, j As Integer, k As Integer, ks As Integer
        Dim dpix As Single = gr.DpiX, dpiy As Single = gr.DpiY, eyedis As Single
        Dim rlenx As Single = FL3LCom.Xupper - FL3LCom.Xlower, rleny As Single = FL3LCom.Yupper - FL3LCom.Ylower
        Dim rlenscreen As Single
        ParamInp()
        If InitFlag = 0 Then
            FL3LCom.AxisCheck(FL3LCom.KE1, FL3LCom.KE2, eyedis)
            ' Rlenmax is zeroed only by Load, so the size taken from AxisCheck is kept for the
            ' life of the form and later zooms do not change it.
            If FL3LCom.Rlenmax = 0 Then
                FL3LCom.Rlenmax = eyedis
                FL3LCom.EpsL = FL3LCom.Rlenmax * 0.00001
            End If
            ' After a rectangle zoom KmouseDrag is 1, so the model keeps its current centre and
            ' orientation; otherwise the model is recentred on the middle of its bounding box and
            ' the rotation restarts from ZRotate about the vertical axis.
            If KmouseDrag = 0 Then
                For k = 1 To 3
                    FL3LCom.CenterPos(k) = 0.5 * (FL3LCom.AxisMin(k) + FL3LCom.AxisMax(k))
                Next
                For j = 1 To FL3LCom.Npoint
                    FL3LCom.Xmodel(j) = FL3LCom.Xdata(j) - FL3LCom.CenterPos(1)
                    FL3LCom.Ymodel(j) = FL3LCom.Ydata(j) - FL3LCom.CenterPos(2)
                    FL3LCom.Zmodel(j) = FL3LCom.Zdata(j) - FL3LCom.CenterPos(3)
                Next
                FL3LCom.Eyeh = FL3LCom.Rlenmax * FL3LCom.HFactor
                FL3LCom.TmatrixCalD(0, 0, FL3LCom.ZRotate, FL3LCom.TransMat)
                ' TransMatA restarts from the fresh TransMat so the flow lines follow the same
                ' reset as the surfaces.
                TmatAcalc(0)
                FL3LCom.ModelTrans(FL3LCom.Npoint, FL3LCom.Xmodel, FL3LCom.Ymodel, FL3LCom.Zmodel)
            End If
            buf1 = "X座標 " + Str(FL3LCom.AxisMin(1)) + "～" + Str(FL3LCom.AxisMax(1))
            buf1 = buf1 + "    Y座標 " + Str(FL3LCom.AxisMin(2)) + "～" + Str(FL3LCom.AxisMax(2))
            Label8.Text = buf1 + "    Z座標 " + Str(FL3LCom.AxisMin(3)) + "～" + Str(FL3LCom.AxisMax(3))
        End If
        ' KparamChange 1 comes from a changed distance or height factor or a view reset and
        ' recomputes the eye height from HFactor; 2 comes from a mouse rotation and keeps the
        ' current eye height.
        If KparamChange > 0 Then
            If KparamChange = 1 Then FL3LCom.Eyeh = FL3LCom.Rlenmax * FL3LCom.HFactor
            FL3LCom.Rlenmodel = FL3LCom.Rlenmax * FL3LCom.DistFactor
            FL3LCom.CoordiChange(FL3LCom.Rlenmodel)
            ' 0.8 × Rlenmax is the same value later passed to FlowLineDraw2 as rlenscreen.
            eyedis = 0.8 * FL3LCom.Rlenmax
            FL3LCom.PerspecCalc(FL3LCom.KE1, FL3LCom.KE2, eyedis, FL3LCom.Xview, FL3LCom.Yview, FL3LCom.Zview, FL3LCom.Xscreen, FL3LCom.Yscreen)
            FL3LCom.AxisCheck2(FL3LCom.KE1, FL3LCom.KE2, FL3LCom.XaxisMin, FL3LCom.XaxisMax, FL3LCom.YaxisMin, FL3LCom.YaxisMax)
            FL3LCom.DrawScale(dpix, dpiy, rlenx, rleny, FL3LCom.XaxisMin, FL3LCom.XaxisMax, FL3LCom.YaxisMin, FL3LCom.YaxisMax)
            ' A redraw that is not a rotation or reset rebuilds KSelem and calls InnerCheck2;
            ' rotations and resets call OuterReset.
            If KindRot = 0 Then
                ReDim FL3LCom.KSelem(FL3LCom.Nelem, 6)
                FL3LCom.InnerCheck2(FL3LCom.KE1, FL3LCom.KE2)
            Else
                FL3LCom.OuterReset(FL3LCom.KE1, FL3LCom.KE2)
            End If
            ' Face ordering is only needed when faces are filled (KrearTreat nonzero), which is
            ' the mode SurfaceDraw2 draws from KEorder and KSorder.
            If FL3LCom.KrearTreat > 0 Then
                FL3LCom.EyeCheck(FL3LCom.KE1, FL3LCom.KE2)
                FL3LCom.SurfSort(FL3LCom.KE1, FL3LCom.KE2)
            End If
        End If
        ' Surfaces are drawn before lines so the lines stay on top of the white face fills.
        SurfaceDraw2(gr, FL3LCom.KE1, FL3LCom.KE2)
        rlenscreen = 0.8 * FL3LCom.Rlenmax
        FlowLineDraw2(gr, FL3LCom.KE1, FL3LCom.KE2, rlenscreen)
        ' Rotations (KindRot) and undo (Kbackward) redraw without adding a history entry.
        If KindRot = 0 And Kbackward = 0 Then
            ' The history holds slots 0 to 8; when Nstore reaches 9, slots 1 to 8 move down one
            ' place, dropping slot 0, and the new state is written to slot 8.
            If Nstore > 8 Then
                Nstore = 8
                For k = 1 To Nstore
                    ks = k - 1
                    For j = 1 To FL3LCom.Nelem
                        KdrawStore(ks, j) = KdrawStore(k, j)
                    Next
                    KE1Store(ks) = KE1Store(k) : KE2Store(ks) = KE2Store(k)
                    KcomStore(ks) = KcomStore(k)
                    KMDragStore(ks) = KMDragStore(k)
                    KrearStore(ks) = KrearStore(k)
                    DistFStore(ks) = DistFStore(k)
                    HFactStore(ks) = HFactStore(k)
                    LineWStore(ks) = LineWStore(k)
                Next
            End If
            ' The state just drawn is stored at Nstore, so Button6 can return to the state one
            ' slot below.
            For j = 1 To FL3LCom.Nelem
                KdrawStore(Nstore, j) = FL3LCom.KdrawElem(j)
            Next
            KE1Store(Nstore) = FL3LCom.KE1 : KE2Store(Nstore) = FL3LCom.KE2
            KcomStore(Nstore) = FL3LCom.KcomSide
            KMDragStore(Nstore) = KmouseDrag
            KrearStore(Nstore) = FL3LCom.KrearTreat
            DistFStore(Nstore) = FL3LCom.DistFactor
            HFactStore(Nstore) = FL3LCom.HFactor
            LineWStore(Nstore) = LineWidth

        End If
        ' Both flags are one-shot: they are cleared after every frame, so each caller must set
        ' them again before asking for a rebuild or a rotation redraw.
        KparamChange = 0 : KindRot = 0
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Draws the selection rectangle between mouse corners 1 and 2 in whichever order they lie.
    ''' DrawReversibleFrame works in screen coordinates and inverts the pixels, so drawing the same
    ''' rectangle twice erases it, which is how MouseMove clears the previous frame.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim rect As Rectangle, pTopLeft As Point, pBottomRight As Point
        If FL3LCom.Xmouse(1) <= FL3LCom.Xmouse(2) Then
            pTopLeft.X = FL3LCom.Xmouse(1)
            pBottomRight.X = FL3LCom.Xmouse(2)
        Else
            pTopLeft.X = FL3LCom.Xmouse(2)
            pBottomRight.X = FL3LCom.Xmouse(1)
        End If
        If FL3LCom.Ymouse(1) <= FL3LCom.Ymouse(2) Then
            pTopLeft.Y = FL3LCom.Ymouse(1)
            pBottomRight.Y = FL3LCom.Ymouse(2)
        Else
            pTopLeft.Y = FL3LCom.Ymouse(2)
            pBottomRight.Y = FL3LCom.Ymouse(1)
        End If
        pTopLeft = PictureBox1.PointToScreen(pTopLeft)
        pBottomRight = PictureBox1.PointToScreen(pBottomRight)

        rect.X = pTopLeft.X
        rect.Y = pTopLeft.Y
        rect.Width = pBottomRight.X - pTopLeft.X
        rect.Height = pBottomRight.Y - pTopLeft.Y
        ControlPaint.DrawReversibleFrame(rect, Color.DarkGray, FrameStyle.Dashed)
    End Sub
    ''' <summary>
    ''' Runs FL3LCom.KHSolver for up to 100 iterations from the s, t, u passed in and sets ic to 1
    ''' when the resulting natural coordinates all lie within ±1.001; s, t, u are returned even when
    ''' the point is outside.
    ''' </summary>
    Private Sub ElemCheck2(ByRef ic As Integer, ByRef s As Single, ByRef t As Single, ByRef u As Single, ByVal xb As Single, ByVal yb As Single, ByVal zb As Single)
        Dim icount As Integer, imax As Integer = 100
        Dim dsa As Single, dta As Single
        ic = 0
        FL3LCom.KHSolver(icount, imax, dsa, dta, s, t, u, xb, yb, zb)
        ' The 0.001 allowance counts points on a face as inside; s = 1.0005 passes, s = 1.002
        ' fails.
        If s > -1.001 And s < 1.001 AndAlso t > -1.001 And t < 1.001 AndAlso u > -1.001 And u < 1.001 Then ic = 1
    End Sub
    ''' <summary>
    ''' Searches the elements in number order and stops at the first one whose FL3LCom.ElemCheck
    ''' reports the point inside, so a point on a shared face goes to the lower-numbered element. ik
    ''' is 0 when found and -1 when no element holds the point; s, t, u come from the last check
    ''' made.
    ''' </summary>
    Private Sub ElemFix(ByRef ik As Integer, ByRef kelem As Integer, ByRef s As Single, ByRef t As Single, ByRef u As Single, ByVal xi As Single, ByVal yi As Single, ByVal zi As Single)
        Dim ie As Integer, ic As Integer
        kelem = 0
        For ie = 1 To FL3LCom.Nelem
            FL3LCom.ElemCheck(ic, ie, s, t, u, xi, yi, zi)
            If ic > 0 Then
                ik = 0 : kelem = ie
                Exit For
            End If
        Next
        If kelem = 0 Then ik = -1
    End Sub
    ''' <summary>
    ''' Traces every flow line from its start point in steps of length DeltaStd along the local
    ''' velocity, storing positions, elements and cumulative time. A start point outside every
    ''' element shows a message and returns with ik below 0, leaving that and later lines untraced.
    ''' </summary>
    Private Sub FlowLineCalc2(ByRef ik As Integer)
        Dim j As Integer, k As Integer, ic As Integer, ie As Integer, jc As Integer, je As Integer, ke As Integer, kend As Integer
        Dim dx As Single, dy As Single, dz As Single, ds As Single
        Dim vx As Single, vy As Single, vz As Single, v As Single
        Dim s1 As Single, t1 As Single, u1 As Single
        Dim x1 As Single, y1 As Single, z1 As Single, x2 As Single, y2 As Single, z2 As Single, xd As Single, yd As Single, zd As Single
        Application.DoEvents()
        For j = 1 To FL3LCom.Nflow
            x1 = FL3LCom.Xstart(j) : y1 = FL3LCom.Ystart(j) : z1 = FL3LCom.Zstart(j)
            ElemFix(ik, ke, s1, t1, u1, x1, y1, z1)
            If ik < 0 Then
                MsgBox("流跡線" + LTrim(Str(j)) + "の始点が構造内に存在しません！", , "データエラー")
                Exit Sub
            End If
            k = 0
            ' Point 0 is the start itself at time 0.
            Xflow(j, k) = x1 : Yflow(j, k) = y1 : Zflow(j, k) = z1 : KEflow(j, k) = ke
            TimeFlow(j, k) = 0
            kend = 0
            Do
                VelCalc(ke, s1, t1, u1, vx, vy, vz)
                v = Math.Sqrt(vx * vx + vy * vy + vz * vz)
                ' Dividing by speed makes every step cover the same distance DeltaStd, and ds is
                ' the time that step takes. Where the flow stands still, as on a wall, the line
                ' ends at this point.
                If v = 0 Then Exit Do
                ds = DeltaStd / v
                ' Example: DeltaStd 0.1 and speed 2 give ds 0.05, and the point moves 2 × 0.05 =
                ' 0.1 along the velocity.
                x2 = x1 + vx * ds : y2 = y1 + vy * ds : z2 = z1 + vz * ds
                ' The cheap test against the current element comes first; a full search of all
                ' elements runs only when the point has left it.
                FL3LCom.ElemCheck(ic, ke, s1, t1, u1, x2, y2, z2)
                If ic = 0 Then
                    ElemFix(jc, je, s1, t1, u1, x2, y2, z2)
                    If jc < 0 Then    '要素外流跡点
                        ' No element holds the new point, so it lies outside the model; CrossPoint
                        ' pulls it back to the boundary of the element just left and the line ends
                        ' there.
                        CrossPoint(ie, ke, x1, y1, z1, x2, y2, z2, xd, yd, zd)
                        If ie > 0 Then
                            x2 = xd : y2 = yd : z2 = zd
                            dx = x2 - x1 : dy = y2 - y1 : dz = z2 - z1
                            ' The time for the shortened step uses the speed from the start of the
                            ' step, so a step cut to half its length takes half the time.
                            ds = Math.Sqrt(dx * dx + dy * dy + dz * dz) / v
                        Else   '流跡が見つからない場合
                            ' Boundary not found: the line ends with the last point stored once
                            ' more, with no time added.
                            x2 = x1 : y2 = y1 : z2 = z1
                            ds = 0
                        End If
                        kend = 1
                    Else
                        ' The point lies in another element, which supplies the velocity for the
                        ' next step; s1, t1, u1 already hold the natural coordinates from
                        ' ElemFix's successful check.
                        ke = je
                    End If
                End If
                k = k + 1 : Xflow(j, k) = x2 : Yflow(j, k) = y2 : Zflow(j, k) = z2 : KEflow(j, k) = ke
                TimeFlow(j, k) = TimeFlow(j, k - 1) + ds
                x1 = x2 : y1 = y2 : z1 = z2
                Application.DoEvents()
            Loop Until kend > 0 Or k = FL3LCom.Nall
            ' NFmax is the index of the last point, so a line whose first velocity is zero has
            ' NFmax 0 and only its start point.
            NFmax(j) = k
        Next j
    End Sub
    ''' <summary>
    ''' Draws each line as segments between consecutive points, then a filled circle at each marker.
    ''' Points in hidden elements (KdrawElem 0) break the line, so no segment crosses a hidden
    ''' region. k1 and k2 are not used.
    ''' </summary>
    Private Sub FlowLineDraw2(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, ByVal rlenscreen As Single)
        Dim i As Integer, jc As Integer, je As Integer, pe As Integer, ic As Integer, iw As Single, j As Integer, k As Integer
        Dim vx As Single, xw As Single, xw1 As Single, yw As Single, yw1 As Single, zw As Single
        Dim brush2 As New SolidBrush(Color.White)
        Dim pen1 As New Pen(Color.Blue)
        pen1.Width = LineWidth
        For i = 1 To FL3LCom.Nflow
            k = NFmax(i)
            ic = 0
            ' ic is 1 only when the previous point was drawn, so a segment needs both of its
            ' points in visible elements.
            For j = 0 To k
                jc = KEflow(i, j)
                If FL3LCom.KdrawElem(jc) > 0 Then
                    If ic > 0 Then
                        xw1 = xw : yw1 = yw
                    End If
                    ' Flow points keep original coordinates, so they are centred with the same
                    ' CenterPos as the model and rotated with TransMatA.
                    xw = Xflow(i, j) - FL3LCom.CenterPos(1)
                    yw = Yflow(i, j) - FL3LCom.CenterPos(2)
                    zw = Zflow(i, j) - FL3LCom.CenterPos(3)
                    ModelTrans2(xw, yw, zw)
                    ' Swaps Y and Z so the model's Z becomes screen vertical, and turns the
                    ' rotated Y plus Rlenmodel into the depth from the eye.
                    vx = yw : yw = zw : zw = vx + FL3LCom.Rlenmodel
                    ' Perspective scale: rlenscreen 8 at depth 40 gives 0.2, so a point 10 across
                    ' becomes 2; the vertical value is taken relative to the eye height Eyeh
                    ' before scaling.
                    vx = rlenscreen / zw
                    xw = vx * xw : yw = vx * (yw - FL3LCom.Eyeh)
                    FL3LCom.XYCalc(xw, yw)
                    If ic > 0 Then
                        ' KFcolor values 1 to 10 pick a colour; any other value keeps the colour
                        ' last set, which starts as blue.
                        iw = FL3LCom.KFcolor(i)
                        Select Case iw
                            Case 1 : pen1.Color = Color.Blue
                            Case 2 : pen1.Color = Color.Green
                            Case 3 : pen1.Color = Color.Cyan
                            Case 4 : pen1.Color = Color.Red
                            Case 5 : pen1.Color = Color.Magenta
                            Case 6 : pen1.Color = Color.Brown
                            Case 7 : pen1.Color = Color.Orange
                            Case 8 : pen1.Color = Color.Lime
                            Case 9 : pen1.Color = Color.BlueViolet
                            Case 10 : pen1.Color = Color.Olive
                        End Select
                        gr.DrawLine(pen1, xw1, yw1, xw, yw)
                    End If
                    ic = 1
                Else
                    ic = 0
                End If
            Next j
        Next i
        ' Marker radius is twice the line width; LineWidth 2 gives a radius of 4 and a circle 8
        ' pixels wide.
        iw = 2 * LineWidth
        For i = 1 To FL3LCom.Nflow
            ' Here too an unlisted colour number keeps the last brush colour, which starts as
            ' white.
            Select Case FL3LCom.KFcolor(i)
                Case 1 : brush2.Color = Color.Blue
                Case 2 : brush2.Color = Color.Green
                Case 3 : brush2.Color = Color.Cyan
                Case 4 : brush2.Color = Color.Red
                Case 5 : brush2.Color = Color.Magenta
                Case 6 : brush2.Color = Color.Brown
                Case 7 : brush2.Color = Color.Orange
                Case 8 : brush2.Color = Color.Lime
                Case 9 : brush2.Color = Color.BlueViolet
                Case 10 : brush2.Color = Color.Olive
            End Select
            ' Only markers sitting in a visible element are drawn.
            For j = 1 To NFdisp
                pe = NPflow(i, j)
                je = KEflow(i, pe)
                If FL3LCom.KdrawElem(je) > 0 Then
                    xw = Xflow(i, pe) - FL3LCom.CenterPos(1)
                    yw = Yflow(i, pe) - FL3LCom.CenterPos(2)
                    zw = Zflow(i, pe) - FL3LCom.CenterPos(3)
                    ModelTrans2(xw, yw, zw)
                    vx = yw : yw = zw : zw = vx + FL3LCom.Rlenmodel
                    vx = rlenscreen / zw
                    xw = vx * xw : yw = vx * (yw - FL3LCom.Eyeh)
                    FL3LCom.XYCalc(xw, yw)
                    vx = 2 * iw
                    gr.FillEllipse(brush2, xw - iw, yw - iw, vx, vx)
                End If
            Next j
        Next i
        pen1.Dispose() : brush2.Dispose()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Redraws from scratch into PicImage and resets the wheel zoom and pan, since the new image is
    ''' shown at its own size.
    ''' </summary>
    Private Sub InitDrawExe()
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        DrawRatio = 1
        ' InitFlag 2 makes later redraws keep the view just built instead of recentring again.
        InitFlag = 2
        Xmove = 0 : Ymove = 0
        gr.Dispose()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Places NFdisp markers along each line at even index spacing and sets the frame time step. It
    ''' rereads the animation boxes and redimensions the marker arrays, so any running positions are
    ''' lost.
    ''' </summary>
    Public Sub InitialSetA()
        Dim j As Integer, k As Integer, ki As Integer, kp1 As Integer
        Dim tt As Single
        TextInputAnim()
        ReDim NPflow(FL3LCom.Nflow, NFdisp), TimeSum(FL3LCom.Nflow, NFdisp)
        FL3LCom.TimeMax = 0
        For k = 1 To FL3LCom.Nflow
            ' Integer assignment rounds the quotient: NFmax 23 with 5 markers gives 4.6 → 5 and
            ' markers at points 0, 5, 10, 15, 20; NFmax 7 with 2 markers gives 3.5 → 4 and points
            ' 0, 4.
            ki = NFmax(k) / NFdisp
            kp1 = 0
            For j = 1 To NFdisp
                NPflow(k, j) = kp1
                TimeSum(k, j) = TimeFlow(k, kp1)
                kp1 = kp1 + ki
                ' On a short line the rounded spacing can run past the last point; the points
                ' left over wait there.
                If kp1 > NFmax(k) Then kp1 = NFmax(k)
            Next j
            ' The last point's time is the line's total travel time; TimeMax is the largest over
            ' all lines.
            tt = TimeFlow(k, NFmax(k))
            If tt > FL3LCom.TimeMax Then FL3LCom.TimeMax = tt
        Next k
        ' The longest line is crossed in NFrame frames; TimeMax 12 with NFrame 100 gives 0.12 time
        ' units per frame.
        DeltaTime = FL3LCom.TimeMax / NFrame
    End Sub
    ''' <summary>
    ''' Sizes the step and the point arrays from the model's extent, traces all flow lines, and sets
    ''' up markers when every start point was found.
    ''' </summary>
    Public Sub InitialSetS()
        Dim idim As Integer, kp As Integer
        Dim zw As Single, dw As Single, xw As Single
        FL3LCom.AxisCheck(FL3LCom.KE1, FL3LCom.KE2, zw)
        dw = 0
        For idim = 1 To 3
            xw = FL3LCom.AxisMax(idim) - FL3LCom.AxisMin(idim)
            If xw > dw Then dw = xw
        Next
        ' Example: extents 10, 4 and 2 with MeshStd 50 give DeltaStd 0.2.
        DeltaStd = dw / FL3LCom.MeshStd
        ' At most 3 × MeshStd steps, so with the numbers above a line can run up to 150 × 0.2 =
        ' 30, three times the largest extent.
        FL3LCom.Nall = 3 * FL3LCom.MeshStd
        ReDim KEflow(FL3LCom.Nflow, FL3LCom.Nall), NFmax(FL3LCom.Nflow), NPflow(FL3LCom.Nflow, NFdisp), TimeFlow(FL3LCom.Nflow, FL3LCom.Nall), TimeSum(FL3LCom.Nflow, NFdisp)
        ReDim Xflow(FL3LCom.Nflow, FL3LCom.Nall), Yflow(FL3LCom.Nflow, FL3LCom.Nall), Zflow(FL3LCom.Nflow, FL3LCom.Nall)
        kp = 0
        FL3LCom.CInc = 3.0 : FL3LCom.CRed = 0.2
        FlowLineCalc2(kp)
        ' On failure FlowLineCalc2 has already shown which start point lies outside, and the
        ' marker setup is skipped.
        If kp < 0 Then
            MsgBox("流跡線を計算できません。", , "計算エラー")
            Exit Sub
        End If
        InitialSetA()
    End Sub
    ''' <summary>
    ''' Applies the top three rows of TransMatA to a point: a 3×3 rotation plus the translation in
    ''' column 4.
    ''' </summary>
    Private Sub ModelTrans2(ByRef xb As Single, ByRef yb As Single, ByRef zb As Single)
        Dim i As Integer, j As Integer
        Dim ws As Single
        Dim vec(3) As Single
        vec(1) = xb : vec(2) = yb : vec(3) = zb
        For i = 1 To 3
            ws = 0
            For j = 1 To 3
                ws = ws + TransMatA(i, j) * vec(j)
            Next
            ws = ws + TransMatA(i, 4)
            Select Case i
                Case 1 : xb = ws
                Case 2 : yb = ws
                Case 3 : zb = ws
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Copies the factors, animation settings and the two display options from FL3LCom into the
    ''' controls.
    ''' </summary>
    Private Sub ParamDisp()
        TextDispAll()
        If FL3LCom.KrearTreat = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        If FL3LCom.KcomSide = 0 Then
            RadioButton3.Checked = True
        Else
            RadioButton4.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Reads the factor boxes and the two option button pairs back into FL3LCom.
    ''' </summary>
    Private Sub ParamInp()
        TextInputAll()
        If RadioButton1.Checked Then
            FL3LCom.KrearTreat = 0
        Else
            FL3LCom.KrearTreat = 1
        End If
        If RadioButton3.Checked Then
            FL3LCom.KcomSide = 0
        Else
            FL3LCom.KcomSide = 1
        End If
    End Sub
    ''' <summary>
    ''' Redraws into PicImage and then paints it on the control with the current wheel zoom and pan,
    ''' unlike InitDrawExe, which resets them.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim jw As Integer, iw As Integer
        Dim gr As Graphics
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        gr.Dispose()
        gr = PictureBox1.CreateGraphics()
        jw = DrawRatio * PicImage.Width
        iw = DrawRatio * PicImage.Height
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, jw, iw)
        gr.Dispose()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Draws element faces in one of two modes. With KrearTreat nonzero it walks the sorted face
    ''' list, filling each face white and then drawing its edges, so nearer faces cover farther
    ''' ones. Otherwise it draws the edges of all six faces of every visible element from k1 to k2,
    ''' without hiding.
    ''' </summary>
    Private Sub SurfaceDraw2(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer)
        Dim i As Integer, j As Integer, iic As Integer, ie As Integer, k As Integer, k1ord As Integer, kp As Integer, kpd As Integer, kside As Integer, kpt As Integer
        Dim ik As Integer, ne1 As Integer, neb As Integer, nside As Integer
        Dim bx As Single, by As Single, xw As Single, yw As Single, xw1 As Single, yw1 As Single
        ' Face counts and points per face are set only for KindElem 0.
        If FL3LCom.KindElem = 0 Then ne1 = 6
        If FL3LCom.KindElem = 0 Then
            neb = 8
            nside = 4
        End If
        If FL3LCom.KrearTreat > 0 Then
            For k1ord = 1 To FL3LCom.NSdraw
                ie = FL3LCom.KEorder(k1ord) : kp = FL3LCom.KSorder(k1ord)
                If FL3LCom.KindElem = 0 Then
                    ' SurfaceSet fills KsurfPoint with the eight boundary points of face kp, which
                    ' are then used as corner and mid-side points around the face.
                    FL3LCom.SurfaceSet(ie, kp, FL3LCom.KsurfPoint)
                End If
                For i = 1 To neb
                    kpd = FL3LCom.KsurfPoint(i)
                    bx = FL3LCom.Xscreen(kpd) : by = FL3LCom.Yscreen(kpd)
                    FL3LCom.XYCalc(bx, by)
                    FL3LCom.Xdraw(i) = bx : FL3LCom.Ydraw(i) = by
                Next
                ' The white fill covers any edges and lines drawn earlier behind this face.
                FL3LCom.PaintExe(gr, neb, Color.White, 0)
                For ik = 1 To nside
                    kside = FL3LCom.KSideLine(ie, kp, ik)
                    ' With KcomSide 0, a side whose KinnerLine entry is nonzero is not drawn.
                    If FL3LCom.KcomSide = 0 AndAlso FL3LCom.KinnerLine(kside) <> 0 Then
                        iic = 0
                    Else
                        iic = 1
                    End If
                    If iic > 0 Then
                        '要素辺（四辺形）の描画
                        j = 2 * ik - 1
                        ' Side ik runs through points 2ik-1, 2ik and 2ik+1, wrapping past 8: for
                        ' ik 4 that is points 7, 8 and 1.
                        kpt = FL3LCom.KsurfPoint(j)
                        xw1 = FL3LCom.Xscreen(kpt) : yw1 = FL3LCom.Yscreen(kpt)
                        FL3LCom.XYCalc(xw1, yw1)
                        For i = 1 To 2
                            j += 1
                            If j > neb Then j = 1
                            kpt = FL3LCom.KsurfPoint(j)
                            xw = FL3LCom.Xscreen(kpt) : yw = FL3LCom.Yscreen(kpt)
                            FL3LCom.XYCalc(xw, yw)
                            gr.DrawLine(Pens.Black, xw1, yw1, xw, yw)
                            If i = 1 Then xw1 = xw : yw1 = yw
                        Next
                    End If
                Next
            Next
        Else
            For ie = k1 To k2
                If FL3LCom.KdrawElem(ie) > 0 Then
                    For k = 1 To ne1
                        If FL3LCom.KindElem = 0 Then
                            FL3LCom.SurfaceSet(ie, k, FL3LCom.KsurfPoint)
                        End If
                        ' The loop starts from point 8 so the eight segments close the face
                        ' outline back to point 8.
                        j = FL3LCom.KsurfPoint(8)
                        xw1 = FL3LCom.Xscreen(j) : yw1 = FL3LCom.Yscreen(j)
                        FL3LCom.XYCalc(xw1, yw1)
                        For i = 1 To 8
                            j = FL3LCom.KsurfPoint(i)
                            xw = FL3LCom.Xscreen(j) : yw = FL3LCom.Yscreen(j)
                            FL3LCom.XYCalc(xw, yw)
                            gr.DrawLine(Pens.Black, xw1, yw1, xw, yw)
                            xw1 = xw : yw1 = yw
                        Next
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shows DistFactor, HFactor and the animation settings in their boxes.
    ''' </summary>
    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(FL3LCom.DistFactor))
        TextBox2.Text = LTrim(Str(FL3LCom.HFactor))
        TextBox5.Text = Str(NFdisp)
        TextBox4.Text = Str(NFrame)
        TextBox3.Text = Str(TimeWait)
    End Sub
    Private Sub TextDispAll2()
        TextBox6.Text = LTrim(Str(LineWidth))
    End Sub
    ''' <summary>
    ''' Reads the two factor boxes and sets KparamChange to 1 when either value differs from the one
    ''' held before, so DrawExecute rebuilds the projection only when needed.
    ''' </summary>
    Private Sub TextInputAll()
        Dim k As Integer
        Dim ws As Single
        Dim wsa(2) As Single
        If InitFlag > 0 Then      'InitFlag=0 の場合は wsaへの代入を行わない
            wsa(1) = FL3LCom.DistFactor : wsa(2) = FL3LCom.HFactor
        End If
        FL3LCom.DistFactor = Val(TextBox1.Text) : FL3LCom.HFactor = Val(TextBox2.Text)
        If InitFlag > 0 Then
            For k = 1 To 2
                Select Case k
                    Case 1
                        ws = FL3LCom.DistFactor
                    Case 2
                        ws = FL3LCom.HFactor
                End Select
                If ws <> wsa(k) Then KparamChange = 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Val gives 0 for blank or non-numeric text, so the width is clamped to 1 to 3 pixels.
    ''' </summary>
    Private Sub TextInputAll2()
        LineWidth = Val(TextBox6.Text)
        If LineWidth < 1 Then
            LineWidth = 1
        Else
            If LineWidth > 3 Then LineWidth = 3
        End If
    End Sub
    ''' <summary>
    ''' Clamps the animation settings: at least 1 marker and 6 frames. A blank wait box gives 0,
    ''' which is not negative and so stays 0; Button1_Click then computes frames without drawing or
    ''' waiting.
    ''' </summary>
    Private Sub TextInputAnim()
        NFdisp = Val(TextBox5.Text)
        If NFdisp < 1 Then NFdisp = 1
        NFrame = Val(TextBox4.Text)
        If NFrame < 6 Then NFrame = 6
        TimeWait = Val(TextBox3.Text)
        If TimeWait < 0 Then TimeWait = 0.1
    End Sub
    ''' <summary>
    ''' Returns the seconds from date1 to date2 with millisecond resolution. One day is added
    ''' whenever the calendar dates differ, so 23:59:59.900 to 00:00:00.100 on the next day gives
    ''' 86400.1 − 86399.9 = 0.2.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As Date, ByVal date2 As Date) As Single
        Dim t1 As Single, t2 As Single, dayint As Single = 0
        If Date.Compare(date1.Date, date2.Date) <> 0 Then dayint = 86400
        t1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        t1 = t1 + 0.001 * date1.Millisecond
        t2 = dayint + 3600 * date2.Hour + 60 * date2.Minute
        t2 = t2 + date2.Second
        t2 = t2 + 0.001 * date2.Millisecond
        TimeLap = t2 - t1
    End Function
    ''' <summary>
    ''' kind 0 copies FL3LCom.TransMat into TransMatA; any other kind sets TransMatA to TransMat ×
    ''' TransMatA, so the new rotation acts after those already gathered.
    ''' </summary>
    Private Sub TmatAcalc(ByVal kind As Integer)
        Dim i As Integer, j As Integer, k As Integer
        Dim wsum As Single
        ' The product goes through TA because TransMatA is read while each entry is computed;
        ' writing in place would mix old and new entries.
        Dim TA(4, 4) As Single
        If kind = 0 Then
            For i = 1 To 4
                For j = 1 To 4
                    TransMatA(i, j) = FL3LCom.TransMat(i, j)
                Next
            Next
        Else
            For i = 1 To 4
                For j = 1 To 4
                    wsum = 0
                    For k = 1 To 4
                        wsum = wsum + FL3LCom.TransMat(i, k) * TransMatA(k, j)
                    Next
                    TA(i, j) = wsum
                Next
            Next
            For i = 1 To 4
                For j = 1 To 4
                    TransMatA(i, j) = TA(i, j)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Interpolates the nodal velocities at natural coordinates s, t, u of element kelem using the
    ''' 20 shape values, after ShapeFuncS has been called with the same s, t, u. For any other
    ''' element kind ke stays 0 and the velocity is zero, which ends every line at its start.
    ''' </summary>
    Private Sub VelCalc(ByVal kelem As Integer, ByVal s As Single, ByVal t As Single, ByVal u As Single, ByRef velx As Single, ByRef vely As Single, ByRef velz As Single)
        Dim j As Integer, ke As Integer, kp As Integer
        If FL3LCom.KindElem = 0 Then
            ke = 20
            FL3LCom.ShapeFuncS(s, t, u)
        End If
        velx = 0 : vely = 0 : velz = 0
        For j = 1 To ke
            ' Velocities are stored three per node, so node 5 uses Tfp entries 13, 14 and 15.
            kp = FL3LCom.NNelem(kelem, j) * 3 - 2
            velx = velx + FL3LCom.Shape(j) * FL3LCom.Tfp(kp)
            vely = vely + FL3LCom.Shape(j) * FL3LCom.Tfp(kp + 1)
            velz = velz + FL3LCom.Shape(j) * FL3LCom.Tfp(kp + 2)
        Next
    End Sub
    ''' <summary>
    ''' Runs the animation: markers restart from their even spacing, and each frame moves every
    ''' marker forward by DeltaTime of travel time, waits until TimeWait seconds have passed since
    ''' the frame began, then redraws. Button2 stays hidden until the run ends.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim k As Integer, j As Integer, i As Integer, ki As Integer, ki2 As Integer
        Dim ftime As Single, sumtime As Single
        Dim stime As DateTime
        PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = PicImage
        Dim fontgc1 As New Font("ＭＳ ゴシック", 9)
        Dim brush1 As New SolidBrush(Color.Green)
        'フレーム１の設定
        InitialSetA()
        Button2.Enabled = False : Button2.Visible = False
        For j = 1 To NFrame
            'システム時刻をチェック
            If TimeWait > 0 Then stime = Now()
            For i = 1 To FL3LCom.Nflow
                For k = 1 To NFdisp
                    ki2 = NPflow(i, k)
                    ' A marker that would pass the end of its line wraps to the start with the
                    ' leftover time: total 5.0, marker at 4.95 and DeltaTime 0.12 give 5.07, so it
                    ' continues at time 0.07 from point 0.
                    sumtime = TimeSum(i, k) + DeltaTime
                    ftime = TimeFlow(i, NFmax(i))
                    If ftime >= sumtime Then
                        ki = ki2
                    Else
                        sumtime = sumtime - ftime : ki = 0
                    End If
                    ' The exact time is kept, while the marker snaps to the first point at or past
                    ' it, so rounding to points does not build up over frames.
                    TimeSum(i, k) = sumtime
                    ' The search starts from the marker's current point, or from 0 after a wrap,
                    ' since time only grows along a line.
                    For ki = ki To NFmax(i)
                        If TimeFlow(i, ki) >= sumtime Then
                            NPflow(i, k) = ki
                            Exit For
                        End If
                    Next
                Next k
            Next i
            If TimeWait > 0 Then
                ' Busy wait measured from the start of this frame's position update, so the update
                ' time counts towards TimeWait.
                Do
                Loop While TimeLap(stime, Now()) <= TimeWait
                'フレームの書き替え
                PicImage.Dispose()
                PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
                PictureBox1.Image = PicImage
                Dim gr As Graphics
                gr = Graphics.FromImage(PictureBox1.Image)
                gr.Clear(Color.White)
                DrawExecute(gr)
                gr.Dispose()
            End If
        Next
        Button2.Enabled = True
        Button2.Visible = True
        MsgBox("アニメーションが終了しました！", , "動作終了")
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Opens the FL3LPos5 form and closes this one.
        Dim FL3LPos51 As New FL3LPos5 : FL3LPos51.Show() : Me.Close()
    End Sub
    ''' <summary>
    ''' Shows all elements and resets the view: new history slot, recentring, eye height from
    ''' HFactor and a 30 rotation about the vertical axis.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim i As Integer
        FL3LCom.KE1 = 1 : FL3LCom.KE2 = FL3LCom.Nelem
        For i = 1 To FL3LCom.Nelem
            FL3LCom.KdrawElem(i) = 1
        Next
        Nstore += 1 : InitFlag = 0 : KmouseDrag = 0 : KindRot = 0 : KparamChange = 1
        FL3LCom.ZRotate = 30
        InitDrawExe()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Restarts the markers at their spacing and redraws with the current view; KparamChange is
        ' not set, so the projection from the last rebuild is reused.
        InitFlag = 2 : FL3LCom.ZRotate = 0 : Nstore += 1 : KmouseDrag = 0
        InitialSetA()
        InitDrawExe()
    End Sub
    ''' <summary>
    ''' Restores the default factors 3 and 2 and line width 1 in the boxes, and flags a rebuild when
    ''' a factor changed; the view is not redrawn until the next redraw.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim k As Integer
        Dim ws As Single
        Dim wsa(2) As Single
        If InitFlag > 0 Then      'InitFlag=0 の場合は wsaへの代入を行わない
            wsa(1) = FL3LCom.DistFactor : wsa(2) = FL3LCom.HFactor
        End If
        FL3LCom.DistFactor = 3 : FL3LCom.HFactor = 2
        TextDispAll()
        LineWidth = 1 : TextDispAll2()
        For k = 1 To 2
            Select Case k
                Case 1
                    ws = FL3LCom.DistFactor
                Case 2
                    ws = FL3LCom.HFactor
            End Select
            If ws <> wsa(k) Then KparamChange = 1
        Next
    End Sub
    ''' <summary>
    ''' Undo: steps Nstore down one slot and restores the state stored there. Kbackward stops
    ''' DrawExecute from storing the restored state as a new entry.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim i As Integer, ik As Integer
        If Nstore > 0 Then
            Kbackward = -1
            ' The drag flag is taken from the slot being left: if it was reached by a rectangle
            ' zoom, the restored view is rebuilt from a fresh recentred model rotated by 30,
            ' otherwise the current orientation is kept.
            ik = KMDragStore(Nstore) : Nstore -= 1
            FL3LCom.KE1 = KE1Store(Nstore) : FL3LCom.KE2 = KE2Store(Nstore)
            FL3LCom.KcomSide = KcomStore(Nstore)
            FL3LCom.KrearTreat = KrearStore(Nstore)
            FL3LCom.DistFactor = DistFStore(Nstore) : FL3LCom.HFactor = HFactStore(Nstore)
            ParamDisp()
            LineWidth = LineWStore(Nstore) : TextDispAll2()
            ' Visibility is restored only for elements KE1 to KE2 of the restored slot.
            For i = FL3LCom.KE1 To FL3LCom.KE2
                FL3LCom.KdrawElem(i) = KdrawStore(Nstore, i)
            Next
            KmouseDrag = 0 : KindRot = 0
            If ik > 0 Then
                InitFlag = 0 : FL3LCom.ZRotate = 30
            Else
                InitFlag = 2 : FL3LCom.ZRotate = 0
            End If
            KparamChange = 1
            InitDrawExe()
            Kbackward = 0
        End If

    End Sub
    ''' <summary>
    ''' Switches between filling the screen's working area and a fixed-size layout, saves the choice
    ''' with OptFileOut, then rebuilds the image at the new size.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If FL3LCom.Kscreen = 0 Then
            FL3LCom.Kscreen = 1
        Else
            FL3LCom.Kscreen = 0
        End If
        FL3LCom.OptFileOut()
        If FL3LCom.Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)
        Else
            Me.SetDesktopBounds(0, 0, 792, 651)
            PictureBox1.Size = New Size(600, 450)
        End If
        InitFlag = 2 : KmouseDrag = 0 : KindRot = 1 : KparamChange = 1 : FL3LCom.ZRotate = 0
        DrawAreaSet()
        PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Resets rotation to 30 and recentres; KindRot 1 uses OuterReset and keeps this redraw out
        ' of the history.
        FL3LCom.ZRotate = 30 : InitFlag = 0 : KmouseDrag = 0 : KindRot = 1 : KparamChange = 1
        InitDrawExe()
    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim E3DPlaneCut1 As New E3DPlaneCut() : E3DPlaneCut1.Show()
    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Shift+left starts a rotation drag with both corners at the press point; a plain left
        ' press starts a zoom rectangle and keeps the press point in index 0 for MouseMove.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                ' Presses on the picture's outermost edge (X or Y equal to 0) or outside it are
                ' ignored.
                If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X : Ymb = e.Y
                    FL3LCom.Xmouse(1) = Xmb : FL3LCom.Ymouse(1) = Ymb
                    FL3LCom.Xmouse(2) = Xmb : FL3LCom.Ymouse(2) = Ymb
                End If
            Else
                If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X : Ymb = e.Y
                    FL3LCom.Xmouse(1) = Xmb : FL3LCom.Ymouse(1) = Ymb
                    FL3LCom.Xmouse(0) = Xmb : FL3LCom.Ymouse(0) = Ymb
                    KmouseDrag = 1
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' Xm1 starts at the press point, so a release before any handled move pans by nothing.
            If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then Xm0 = e.X : Ym0 = e.Y : Xm1 = Xm0 : Ym1 = Ym0
        End If
    End Sub
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Select()
    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim jw As Integer
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                ' During a rotation drag only the end corner follows the mouse; nothing is drawn
                ' until release.
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X : Ymb = e.Y
                        FL3LCom.Xmouse(2) = Xmb : FL3LCom.Ymouse(2) = Ymb
                    End If
                End If
            Else
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        ' The previous frame is still on screen while KmouseDrag is 2, so drawing
                        ' it again removes it before the new one is drawn.
                        If KmouseDrag > 1 Then
                            '前のフォーカスをクリア
                            DrawFocusRect2()
                            KmouseDrag = 1
                        End If
                        Xmb = e.X : Ymb = e.Y
                        FL3LCom.Xmouse(2) = Xmb : FL3LCom.Ymouse(2) = Ymb
                        ' Keep corner 1 at the top left. The swap may move the press point into
                        ' corner 2, so each move starts again from the press point in index 0.
                        FL3LCom.Xmouse(1) = FL3LCom.Xmouse(0) : FL3LCom.Ymouse(1) = FL3LCom.Ymouse(0)
                        If FL3LCom.Xmouse(1) > FL3LCom.Xmouse(2) Then
                            jw = FL3LCom.Xmouse(1) : FL3LCom.Xmouse(1) = FL3LCom.Xmouse(2) : FL3LCom.Xmouse(2) = jw
                        End If
                        If FL3LCom.Ymouse(1) > FL3LCom.Ymouse(2) Then
                            jw = FL3LCom.Ymouse(1) : FL3LCom.Ymouse(1) = FL3LCom.Ymouse(2) : FL3LCom.Ymouse(2) = jw
                        End If
                        XYfocus.X = FL3LCom.Xmouse(1) : XYfocus.Y = FL3LCom.Ymouse(1)
                        XYfocus.Width = FL3LCom.Xmouse(2) - FL3LCom.Xmouse(1) : XYfocus.Height = FL3LCom.Ymouse(2) - FL3LCom.Ymouse(1)
                        DrawFocusRect2()
                        KmouseDrag = 2
                    End If
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            jw = 5
            ' Moves within 5 pixels of the press point or of the last pan drawn are ignored, to
            ' avoid redrawing for jitter.
            If Math.Abs(e.X - Xm0) > jw Or Math.Abs(e.Y - Ym0) > jw Then
                If Math.Abs(e.X - Xm1) > jw Or Math.Abs(e.Y - Ym1) > jw Then
                    If e.X > 0 And e.Y > 0 AndAlso e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm1 = e.X : Ym1 = e.Y
                        ' The shift is previewed only; Xmove and Ymove take it on release.
                        Dim xa As Single = Xmove + Xm1 - Xm0, ya As Single = Ymove + Ym1 - Ym0
                        Dim xb As Integer, yb As Integer
                        Dim gr As Graphics
                        gr = PictureBox1.CreateGraphics()
                        xb = DrawRatio * PicImage.Width
                        yb = DrawRatio * PicImage.Height
                        gr.Clear(Color.White)
                        gr.DrawImage(PicImage, xa, ya, xb, yb)
                        gr.Dispose()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finishes the drag started in MouseDown: a Shift+left drag rotates, a plain left drag may
    ''' zoom into the rectangle, and a middle drag commits the pan.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim ics As Integer, ie As Integer, je As Integer, k As Integer
        Dim xa As Single, ya As Single, xb As Single, yb As Single, bs As Single, bt As Single, bu As Single
        Dim TmatA(4, 4) As Single
        Dim gr As Graphics
        gr = PictureBox1.CreateGraphics()
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                KindRot = 1 : InitFlag = 2
                ie = FL3LCom.Xmouse(2) - FL3LCom.Xmouse(1) : je = FL3LCom.Ymouse(2) - FL3LCom.Ymouse(1)
                ' Drags under 51 pixels in both directions do nothing.
                If Math.Abs(ie) > 50 Or Math.Abs(je) > 50 Then
                    xa = 0.2 * PictureBox1.Width : xb = 0.8 * PictureBox1.Width
                    ya = 0.2 * PictureBox1.Height : yb = 0.8 * PictureBox1.Height
                    ' Both ends in the top or bottom fifth of the picture turn the model about the
                    ' vertical axis by 3 per 50 pixels across; a 100-pixel drag gives 6.
                    If (FL3LCom.Ymouse(1) < ya And FL3LCom.Ymouse(2) < ya) Or (FL3LCom.Ymouse(1) > yb And FL3LCom.Ymouse(2) > yb) Then
                        bs = 3 * ie / 50
                        FL3LCom.TmatrixCalD(0, 0, bs, FL3LCom.TransMat)
                        FL3LCom.ModelTrans(FL3LCom.Npoint, FL3LCom.Xmodel, FL3LCom.Ymodel, FL3LCom.Zmodel)
                    ElseIf (FL3LCom.Xmouse(1) < xa And FL3LCom.Xmouse(2) < xa) Or (FL3LCom.Xmouse(1) > xb And FL3LCom.Xmouse(2) > xb) Then
                        bt = 3 * je / 50
                        FL3LCom.TmatrixCalD(bt, 0, 0, FL3LCom.TransMat)
                        FL3LCom.ModelTrans(FL3LCom.Npoint, FL3LCom.Xmodel, FL3LCom.Ymodel, FL3LCom.Zmodel)
                    Else
                        ' Otherwise the drag's midpoint picks a quadrant: top right 1, top left 2,
                        ' bottom left 3, bottom right 4; RotateCalc turns that into the angle bu.
                        bt = FL3LCom.Xmouse(1) + FL3LCom.Xmouse(2)
                        If (FL3LCom.Ymouse(1) + FL3LCom.Ymouse(2)) < PictureBox1.Height Then
                            If bt < PictureBox1.Width Then ie = 2 Else ie = 1
                        Else
                            If bt < PictureBox1.Width Then ie = 3 Else ie = 4
                        End If
                        FL3LCom.RotateCalc(ie, bu)
                        If ie > 0 Then
                            ' EyeAngle is the eye's elevation in degrees: Eyeh 2 over Rlenmodel
                            ' 3.46 gives about 30. The rotation by bu is wrapped between a tilt by
                            ' 90 − EyeAngle and the reverse tilt.
                            FL3LCom.EyeAngle = Math.Atan(FL3LCom.Eyeh / FL3LCom.Rlenmodel) * 180 / FL3LCom.Pai
                            FL3LCom.TmatrixCalE(90 - FL3LCom.EyeAngle, 0, 0, FL3LCom.TransMat)
                            FL3LCom.TmatrixCalD(0, 0, bu, TmatA)
                            FL3LCom.TmatMulti(FL3LCom.TransMat, TmatA)
                            FL3LCom.TmatrixCalE(FL3LCom.EyeAngle - 90, 0, 0, FL3LCom.TransMat)
                            FL3LCom.TmatMulti(TmatA, FL3LCom.TransMat)
                            FL3LCom.ModelTrans(FL3LCom.Npoint, FL3LCom.Xmodel, FL3LCom.Ymodel, FL3LCom.Zmodel)
                        Else
                            ' A nonpositive ie from RotateCalc skips the redraw and goes straight
                            ' to disposing gr.
                            GoTo Exit001
                        End If
                    End If
                    ' The same rotation is folded into TransMatA so the flow lines turn with the
                    ' surfaces; KparamChange 2 keeps the eye height.
                    TmatAcalc(1)
                    KparamChange = 2
                    InitDrawExe()
                    ' The end corner becomes the new start, so further drags continue from here.
                    FL3LCom.Xmouse(1) = FL3LCom.Xmouse(2)
                    FL3LCom.Ymouse(1) = FL3LCom.Ymouse(2)
                End If
            Else
                ics = 0
                KindRot = 0
                FL3LCom.DrawFocusRect(gr)
                xa = FL3LCom.Xmouse(1) : ya = FL3LCom.Ymouse(1)
                xb = FL3LCom.Xmouse(2) : yb = FL3LCom.Ymouse(2)
                ' Only a drawn rectangle (KmouseDrag 2) is offered for zooming; a plain click
                ' redraws.
                If e.Button = Windows.Forms.MouseButtons.Left And KmouseDrag > 1 Then
                    ie = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")
                    If ie = vbYes Then
                        ' Undoes the wheel zoom and pan to get image coordinates: screen X 300
                        ' with Xmove 50 and DrawRatio 1.25 gives (300 − 50) / 1.25 = 200.
                        FL3LCom.Xmouse(1) = (xa - Xmove) / DrawRatio : FL3LCom.Ymouse(1) = (ya - Ymove) / DrawRatio
                        FL3LCom.Xmouse(2) = (xb - Xmove) / DrawRatio : FL3LCom.Ymouse(2) = (yb - Ymove) / DrawRatio
                        FL3LCom.MouseCalc()
                        ' The element range and visibility are saved so they can be restored when
                        ' ElemSearch finds nothing inside the rectangle.
                        Dim ke1b As Integer, ke2b As Integer, kdra2(FL3LCom.Nelem) As Integer
                        ke1b = FL3LCom.KE1 : ke2b = FL3LCom.KE2
                        For k = ke1b To ke2b
                            kdra2(k) = FL3LCom.KdrawElem(k)
                        Next
                        FL3LCom.ElemSearch(FL3LCom.KE1, FL3LCom.KE2)
                        If FL3LCom.KE1 < 1 Then
                            MsgBox("拡大する要素がありません！", , "操作エラー")
                            FL3LCom.KE1 = ke1b : FL3LCom.KE2 = ke2b
                            For k = ke1b To ke2b
                                FL3LCom.KdrawElem(k) = kdra2(k)
                            Next
                        Else
                            ics = 1
                        End If
                    End If
                End If

                If ics = 0 Then        '選択要素が無い場合
                    ReDrawExe()
                Else
                    ' KmouseDrag 1 makes DrawExecute keep the current centre and rotation and is
                    ' stored with the new history entry, which Button6 reads.
                    Nstore += 1 : KmouseDrag = 1 : InitFlag = 0 : KparamChange = 1
                    'PictureBox1を新たに定義する必要あり
                    PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
                    InitDrawExe()

                End If
                KmouseDrag = 0
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            KindRot = 0
            ' Commits the previewed pan offset.
            Xmove = Xmove + Xm1 - Xm0 : Ymove = Ymove + Ym1 - Ym0
        End If
Exit001:
        gr.Dispose()
    End Sub
    ''' <summary>
    ''' Scales the shown image by 1.1 per wheel step forward or 0.9 per step back, keeping the image
    ''' point under the cursor in place.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim jb As Integer, ib As Integer, jw As Integer, iw As Integer
        Dim ratio As Single
        If e.Delta = 0 Then
            Exit Sub
        End If
        jw = e.X - Xmove : iw = e.Y - Ymove
        Dim gr As Graphics
        gr = PictureBox1.CreateGraphics()
        If e.Delta > 0 Then
            ratio = 1.1
        Else
            ratio = 0.9
        End If
        DrawRatio = ratio * DrawRatio
        ' Example: cursor X 300 and Xmove 100 put the cursor 200 into the image; after scaling by
        ' 1.1 that point lies 220 in, so Xmove becomes 300 − 220 = 80.
        Xmove = e.X - ratio * jw : Ymove = e.Y - ratio * iw
        jb = DrawRatio * PicImage.Width
        ib = DrawRatio * PicImage.Height
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, jb, ib)
        gr.Dispose()
    End Sub
    ''' <summary>
    ''' Prints the title, time label, mesh line and both view factors, then the current picture at
    ''' 600×450.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim gr As Graphics, buf1 As String
        gr = e.Graphics
        Dim font1 As New Font("ＭＳ ゴシック", 12)
        Dim font2 As New Font("ＭＳ ゴシック", 10)
        Dim brush1 As Brush = New SolidBrush(Color.Black)
        gr.DrawString(FL3LCom.Title, font1, brush1, 20, 20)
        gr.DrawString(LabBuf, font2, brush1, 20, 40)
        buf1 = Lab5Buf
        gr.DrawString(buf1, font2, brush1, 20, 60)
        buf1 = "    視点とモデルの距離倍率＝"
        buf1 = buf1 + Str(FL3LCom.DistFactor)
        gr.DrawString(buf1, font2, brush1, 20, 80)
        buf1 = "    視点の高さ倍率＝"
        buf1 = buf1 + Str(FL3LCom.HFactor)
        gr.DrawString(buf1, font2, brush1, 20, 100)
        gr.DrawImage(PictureBox1.Image, 20, 120, 600, 450)
        ' e.Graphics belongs to the print controller, which still ends the page with it.
        font1.Dispose() : font2.Dispose() : brush1.Dispose()
    End Sub
    ''' <summary>
    ''' Each activation redraws and opens a new history slot. When KE3DCut(1) is set the flag is
    ''' cleared and the view is rebuilt with recentring and a 30 rotation; otherwise the current
    ''' view is kept.
    ''' </summary>
    Private Sub FL3LPos7_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If FL3LCom.KE3DCut(1) = 0 Then
            InitFlag = 2 : FL3LCom.ZRotate = 0
        Else
            InitFlag = 0 : FL3LCom.ZRotate = 30 : KparamChange = 1
            FL3LCom.KE3DCut(1) = 0
        End If
        Nstore = Nstore + 1
        InitDrawExe()
    End Sub
    Private Sub FL3LPos7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Any key released clears the Shift state, whichever key it is.
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then KeyShift = 1
    End Sub
    Private Sub FL3LPos7_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        KeyShift = 0
    End Sub
    ''' <summary>
    ''' Sets the layout, labels and defaults, traces the flow lines and draws the first frame.
    ''' </summary>
    Private Sub FL3LPos7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '初期設定
        ReDim FL3LCom.Xmouse(2), FL3LCom.Ymouse(2)
        If FL3LCom.Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)
        Else
            Me.SetDesktopBounds(0, 0, 800, 651)
            PictureBox1.Size = New Size(600, 450)
        End If
        Dim buf1 As String, tmax As Single
        If FL3LCom.Mstat = 0 Then
            LabBuf = ""
        Else
            ' The time label scales TimeMax by Ktime over Ntime.
            tmax = FL3LCom.TimeMax * FL3LCom.Ktime / FL3LCom.Ntime
            LabBuf = "時間＝" + Str(tmax)
        End If
        Lab5Buf = "流跡線図　　　軸方向長さの基準分割数＝" + Str(FL3LCom.MeshStd)
        buf1 = FL3LCom.Title
        If FL3LCom.Mstat > 0 Then buf1 = buf1 + "　　　" + LabBuf
        Label1.Text = buf1 + vbCrLf + Lab5Buf
        FL3LCom.KrearTreat = 1 : FL3LCom.KcomSide = 1 : FL3LCom.Rlenmax = 0
        If FL3LCom.DistFactor = 0 Then
            FL3LCom.DistFactor = 3 : FL3LCom.HFactor = 2
        End If
        NFdisp = 5
        NFrame = 100 : TimeWait = 0.1
        ' ParamDisp must come before InitialSetS, since InitialSetA reads the marker count, frame
        ' count and wait from the boxes it fills.
        ParamDisp()
        LineWidth = 1 : TextDispAll2()
        InitialSetS()
        ' The history array is sized after the element count is known, with slots 0 to 8.
        ReDim KdrawStore(8, FL3LCom.Nelem)
        Nstore = 0 : KmouseDrag = 0 : InitFlag = 0 : KparamChange = 1 : KindRot = 0
        FL3LCom.ZRotate = 30
        DrawAreaSet()
        PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        ' Turning off the filled-face mode also forces all sides to be drawn, since the side
        ' filter is applied only in the filled mode.
        FL3LCom.KrearTreat = 0 : FL3LCom.KcomSide = 1 : RadioButton4.Checked = True
    End Sub
    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        FL3LCom.KrearTreat = 1
    End Sub

    Private Sub RadioButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        ' Hiding common sides needs the filled-face mode, so it is switched on as well.
        FL3LCom.KcomSide = 0 : FL3LCom.KrearTreat = 1 : RadioButton2.Checked = True
    End Sub
    Private Sub RadioButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.Click
        FL3LCom.KcomSide = 1
    End Sub
    Private Sub FL3LPos7_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Resizing before the first draw is ignored; afterwards the window is kept at least
        ' 800×651 and the image rebuilt at the new size with zoom and pan reset.
        If InitFlag > 0 Then
            If Me.Width < 800 Then Me.Width = 800
            If Me.Height < 651 Then Me.Height = 651
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)
            InitFlag = 2 : KparamChange = 1
            PicImage = New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics = Graphics.FromImage(PictureBox1.Image)
            DrawAreaSet()
            gr.Clear(Color.White)
            DrawExecute(gr)
            DrawRatio = 1
            Xmove = 0 : Ymove = 0
            gr.Dispose()
        End If
    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim MouseShift1 As New MouseShift() : MouseShift1.Show()
    End Sub
End Class
