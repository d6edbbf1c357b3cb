''' <summary>
''' Traces streamlines through a mesh of twenty-node hexahedral elements and draws them in
''' blue-family colours over a perspective wireframe of those elements in PictureBox1. DrawExecute
''' renders into the off-screen bitmap PicImage and is reached through InitDrawExe, ReDrawExe and
''' the resize handler; the bitmap is then shown at zoom DrawRatio and offset Xmove/Ymove. Buttons
''' and mouse handlers set InitFlag, Kinit, KparamChange, KindRot and KmouseDrag before each redraw,
''' and these flags choose how much view setup DrawExecute repeats. Streamlines are computed the
''' first time Kinit is 0 and kept in Xflow/Yflow/Zflow, with their element numbers in KEflow. Up to
''' nine earlier views are held in the *Store arrays so that Button6 can step back through them.
''' </summary>
Public Class FL3LPos6
    ''' <summary>
    ''' Off-screen image that every full redraw paints into. When the drawing area changes size, the
    ''' old bitmap is disposed first and a new one is created at PictureBox1's size.
    ''' </summary>
    Private PicImage As Bitmap
    ''' <summary>
    ''' DeltaStd is the streamline step length, the largest axis extent divided by MeshStd.
    ''' DrawRatio is the on-screen scale of PicImage; it is reset to 1 after a full redraw and
    ''' multiplied by 1.1 or 0.9 for each wheel notch.
    ''' </summary>
    Dim DeltaStd, DrawRatio As Single
    ''' <summary>
    ''' InitFlag 0 makes DrawExecute recompute axis ranges, and 2 keeps the current view. KeyShift
    ''' is 1 while Shift is held, which turns a left drag into a rotation. KindRot 1 skips the
    ''' inner-face check and the history push. KmouseDrag is 0 when idle, 1 after a press and 2 once
    ''' a rectangle is shown. KparamChange 0 skips the view setup. LineWidth is kept between 1 and
    ''' 3.
    ''' </summary>
    Dim InitFlag, Kinit, KeyShift, KindRot, KmouseDrag, KparamChange, LineWidth As Integer
    ''' <summary>
    ''' Set to -1 only while Button6 redraws, so that the restored view is not pushed onto the
    ''' history again.
    ''' </summary>
    Dim Kbackward As Integer
    ''' <summary>
    ''' Xmb/Ymb hold the last left-button position and Xm0/Ym0 the middle-button press. Xm1/Ym1 hold
    ''' the last pan preview position, and Xmove/Ymove the committed screen offset of the image.
    ''' </summary>
    Dim Xmb, Ymb, Xm0, Ym0, Xm1, Ym1, Xmove, Ymove As Single
    Dim Lab5Buf As String                        '図名（F1用）
    Dim LabBuf As String                        '時間表示用
    ''' <summary>
    ''' Element number holding each stored streamline point, indexed by (line, step). FlowLineDraw
    ''' uses it to skip points that lie in elements not marked in KdrawElem.
    ''' </summary>
    Dim KEflow(,) As Integer
    ''' <summary>
    ''' Zoom rectangle in PictureBox1 pixel coordinates, rebuilt from the ordered corners on each
    ''' left-drag move.
    ''' </summary>
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Index of the last stored point of each streamline, so that line k uses columns 0 to
    ''' NFmax(k).
    ''' </summary>
    Dim NFmax() As Integer
    ''' <summary>
    ''' Cumulative 4×4 affine transform, indexed from 1, that ModelTrans2 applies to streamline
    ''' points. TmatAcalc(0) resets it from TransMat and TmatAcalc(1) premultiplies it, keeping the
    ''' lines aligned with the rotated model.
    ''' </summary>
    Dim TransMatA(4, 4) As Single
    ''' <summary>
    ''' Streamline point coordinates in the same frame as Xdata/Ydata/Zdata, with columns 0 to Nall.
    ''' </summary>
    Dim Xflow(,), Yflow(,), Zflow(,) As Single
    ''' <summary>
    ''' Slot of the newest history entry. Actions that open a new view increment it before drawing,
    ''' and DrawExecute caps it at 8 by shifting older slots down.
    ''' </summary>
    Dim Nstore As Integer
    ''' <summary>
    ''' History slots 0 to 8 of the element range, the shared-side choice and the per-element draw
    ''' flags (KdrawStore rows) for each stored view.
    ''' </summary>
    Dim KcomStore(8), KE1Store(8), KE2Store(8), KdrawStore(,) As Integer         '前の描画
    Dim KMDragStore(8), KrearStore(8), LineWStore(8) As Integer
    Dim DistFStore(8), HFactStore(8) As Single
    ''' <summary>
    ''' Finds where the segment from point 1, inside element ie, crosses the element boundary on its
    ''' way to point 2. It bisects in space and keeps the local coordinates of both ends as starting
    ''' guesses. If the segment runs from x=0 (inside) to x=1 (outside) with the face at 0.3, the
    ''' midpoint 0.5 is outside, so the far end moves to 0.5; then 0.25 is inside, so the near end
    ''' moves to 0.25, and so on. The answer is the last midpoint.
    ''' </summary>
    Private Sub CrossPoint(ByRef icc As Integer, ByVal ie As Integer, ByVal x1 As Single, ByVal y1 As Single, _
    ByVal z1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal z2 As Single, ByRef xc As Single, _
    ByRef yc As Single, ByRef zc As Single)
        '  icc:(Output)交点判定用（1:交点あり  0:なし）
        '  ie         (Input)  要素番号
        '  x1,y1,z1   (Input)　線分端点１の座標
        '  x2,y2,z2   (Input)  線分端点２の座標
        '  xc,yc,zc   (Output)　交点のXYZ座標
        '  s,w,u      境界近傍では 1 を返す
        Dim ii, ic, k, Nel As Integer
        Dim dx, dy, dz, sdx, swy, suz, delx As Single
        Dim s, t, u, s2, t2, u2, sc, tc, uc As Single
        ' Twenty nodes per element are read when KindElem is 0.
        If KindElem = 0 Then Nel = 20
        delx = DeltaStd * 0.001         'デルタ表面より近傍であれば交点とみなす（グラ考

        For ii = 1 To Nel               '要素の各節点について
            k = NNelem(ie, ii)          '節点番号
            XE(ii) = Xdata(k)               '座標
            YE(ii) = Ydata(k)
            ZE(ii) = Zdata(k)
        Next ii

        s = 0.2     ' 収束初期値
        t = 0.2
        u = 0.2
        ' Local coordinates are seeded at 0.2 and overwritten by ElemCheck2. If point 1 is not
        ' inside ie, no crossing is reported and xc, yc, zc are left unchanged.
        Call ElemCheck2(ic, s, t, u, x1, y1, z1)
        If ic = 0 Then
            icc = 0
            Exit Sub
        End If
        icc = 1
        s2 = s          '線分始点
        t2 = t
        u2 = u
        ' The inside/outside result of this call is not used; the call only fills s2, t2, u2 as
        ' the local coordinates of the far end.
        Call ElemCheck2(ic, s2, t2, u2, x2, y2, z2)
        ' At most 100 halvings are done. If the tolerance below is never met, xc, yc, zc still
        ' hold the last midpoint.
        For ii = 0 To 99
            xc = 0.5 * (x1 + x2)        '線分の中間点
            yc = 0.5 * (y1 + y2)
            zc = 0.5 * (z1 + z2)
            ' The midpoint's solver start is the average of the two end guesses, which keeps it
            ' near the actual answer.
            sc = 0.5 * (s + s2)
            tc = 0.5 * (t + t2)
            uc = 0.5 * (u + u2)
            Call ElemCheck2(ic, sc, tc, uc, xc, yc, zc)     '中間点がどこにあるか
            ' An outside midpoint replaces the far end and an inside one replaces the near end, so
            ' point 1 stays inside and point 2 stays outside throughout.
            If ic = 0 Then
                s2 = sc             '線分の端点を中間点に差し替える
                t2 = tc
                u2 = uc

                x2 = xc
                y2 = yc
                z2 = zc
            Else
                s = sc
                t = tc
                u = uc

                x1 = xc
                y1 = yc
                z1 = zc
            End If

            sdx = s2 - s        '収束確認
            swy = t2 - t
            suz = u2 - u
            dx = sdx
            dy = swy
            dz = suz

            ' Convergence is judged in local coordinates: the two ends must agree within 0.0001 in
            ' each of s, t and u.
            If Math.Abs(dx) < 0.0001 And Math.Abs(dy) < 0.0001 And Math.Abs(dz) < 0.0001 Then Exit For
        Next ii
    End Sub

    ''' <summary>
    ''' Writes points 0 to nx of streamline k as text lines to Fl3LPos6debug.dat in DirOpen, then
    ''' executes Stop, which breaks into the debugger.
    ''' </summary>
    Private Sub Debug1(ByVal k As Integer, ByVal nx As Integer)
        Dim IPutFile As String
        Dim StrLine As String = ""
        Dim ix, IFileNo As Integer
        IFileNo = FreeFile()
        IPutFile = DirOpen & "\Fl3LPos6debug.dat"
        ' OpenMode.Output replaces any existing file of that name.
        FileOpen(IFileNo, IPutFile, OpenMode.Output)
        WriteLine(IFileNo, "流跡線No.", k)
        StrLine = "＜点No.、X、Y、Z＞"
        WriteLine(IFileNo, StrLine)
        For ix = 0 To nx
            ' Each line is assembled with its own commas, and WriteLine then writes the whole line
            ' as a single quoted string.
            StrLine = Str(ix) & "," & Str(Xflow(k, ix))
            StrLine = StrLine & "," & Str(Yflow(k, ix))
            StrLine = StrLine & "," & Str(Zflow(k, ix))
            WriteLine(IFileNo, StrLine)
        Next ix

        FileClose(IFileNo)
        Stop
    End Sub

    ''' <summary>
    ''' Keeps a 40-pixel margin on every side of PictureBox1. It must run after PictureBox1 is
    ''' resized and before DrawExecute, which takes Xrang and Yrang from these bounds.
    ''' </summary>
    Private Sub DrawAreaSet()
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

    End Sub

    ''' <summary>
    ''' Runs the stages in order: read the controls, set axis ranges and centring (InitFlag 0),
    ''' compute streamlines (Kinit 0), set up the view (KparamChange &gt; 0), then draw faces and
    ''' streamlines, push history, and clear the one-shot flags. Skipping a stage reuses the state
    ''' that an earlier call left.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        '  機能:描画実行（初期設定・視点から見たデータへの座標変換・描画)
        '
        Dim i, ie, ix, iflow, itmp1 As Integer
        Dim Str1 As String
        Dim rlenscreen, xr, yr, Rlen, rlenx, Xrang, Yrang As Single
        ' Screen DPI is passed to DrawScale.
        xr = gr.DpiX
        yr = gr.DpiY
        Xrang = Xupper - Xlower
        Yrang = Yupper - Ylower

        ' Runs first so that edited distance and height values can raise KparamChange to 1 before
        ' the view setup is tested.
        Call ParamInp()

        If InitFlag = 0 Then

            ' Rlenmax is set only while it is still 0, as after Load, so later zooms keep the
            ' first scale. For example, Rlenmax 200 gives EpsL 0.002.
            Call AxisCheck(KE1, KE2, Rlen)
            If Rlenmax = 0 Then
                Rlenmax = Rlen
                EpsL = Rlenmax * 0.00001
            End If

            ' A rectangle zoom arrives with KmouseDrag 1, which keeps the current orientation and
            ' centre. Otherwise the model is recentred on the middle of the axis ranges (for
            ' example, 0 to 10 gives 5) and rebuilt from ZRotate alone.
            If KmouseDrag = 0 Then
                For i = 1 To 3
                    CenterPos(i) = 0.5 * (AxisMin(i) + AxisMax(i))
                Next i
                For ie = 1 To Npoint
                    Xmodel(ie) = Xdata(ie) - CenterPos(1)
                    Ymodel(ie) = Ydata(ie) - CenterPos(2)
                    Zmodel(ie) = Zdata(ie) - CenterPos(3)
                Next ie
                Eyeh = Rlenmax * HFactor

                ' TmatAcalc(0) copies the fresh matrix into TransMatA, so the streamline transform
                ' restarts together with the model points.
                Call TmatrixCalD(0, 0, ZRotate, TransMat)
                Call TmatAcalc(0)
                Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
            End If
            ' The displayed ranges are those of the element range just measured by AxisCheck.
            Str1 = "X座標 " & Str(AxisMin(1)) & "～" & Str(AxisMax(1))
            Str1 = Str1 & "    Y座標 " & Str(AxisMin(2)) & "～" & Str(AxisMax(2))
            Str1 = Str1 & "    Z座標 " & Str(AxisMin(3)) & "～" & Str(AxisMax(3))
            Label8.Text = Str1
        End If


        ' Runs once per form load. For an extent of 100 with MeshStd 50, DeltaStd is 2 and each
        ' line may take up to Nall = 150 steps.
        If Kinit = 0 Then               '初期値設定
            rlenx = 0
            For i = 1 To 3
                Rlen = AxisMax(i) - AxisMin(i)
                If Rlen > rlenx Then rlenx = Rlen
            Next i
            DeltaStd = rlenx / MeshStd

            Nall = 3 * MeshStd                  '最大ステップ数（軸方向分割数の３倍）
            ' ReDim discards any earlier streamline data.
            ReDim KEflow(Nflow, Nall)
            ReDim NFmax(Nflow)
            ReDim Xflow(Nflow, Nall), Yflow(Nflow, Nall), Zflow(Nflow, Nall)

            ' iflow is FlowLineCalc's status. ElemFix sets it to 0, or to -1 when a start point
            ' lies in no element. After that failure Kinit stays 0, so the next draw tries again.
            iflow = 0
            CInc = 3.0
            CRed = 0.2
            Call FlowLineCalc(iflow)            '流跡線の集計

            If iflow < 0 Then
                MsgBox("流跡線を計算できません。", 0, "計算エラー")
                Exit Sub
            End If

            ' Later redraws reuse the stored streamlines.
            Kinit = 1
        End If

        '  視点関連パラメータの設定

        If KparamChange > 0 Then
            ' KparamChange 1, from edited factors or buttons, recomputes the eye height. A value
            ' of 2, set after a rotation, keeps it.
            If KparamChange = 1 Then            'モデルの拡大縮小、高さの変更時のみ
                Eyeh = Rlenmax * HFactor
            End If
            ' Viewing distance. For example, Rlenmax 200 and DistFactor 3 give 600; FlowLineDraw
            ' also adds this value to the depth.
            Rlenmodel = Rlenmax * DistFactor
            Call CoordiChange(Rlenmodel)

            ' Projected figures are scaled so that the largest model length maps to 0.8 of it.
            rlenscreen = Rlenmax * 0.8                          '画面上の最大長さ

            '   ８角点の座標計算
            Call PerspecCalc(KE1, KE2, rlenscreen, Xview, Yview, Zview, Xscreen, Yscreen)


            ' Projected extents of the displayed elements feed DrawScale.
            Call AxisCheck2(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            Call DrawScale(xr, yr, Xrang, Yrang, XaxisMin, XaxisMax, YaxisMin, YaxisMax)


            ' A non-rotation draw reallocates KSelem and reruns InnerCheck2. A rotation keeps
            ' KSelem and calls OuterReset instead.
            If KindRot = 0 Then     '要素が表示されている界面を判定
                ReDim KSelem(Nelem, 6)
                Call InnerCheck2(KE1, KE2)
            Else
                Call OuterReset(KE1, KE2)
            End If
            ' Prepares the sorted-face branch of SurfaceDraw2, which reads KEorder, KSorder and
            ' NSdraw.
            If KrearTreat > 0 Then
                Call EyeCheck(KE1, KE2)
                Call SurfSort(KE1, KE2)
            End If
        End If

        Str1 = Title

        ' Mstat > 0 appends the time text that Load built into LabBuf.
        If Mstat > 0 Then
            Str1 = Str1 & "　　　" & LabBuf
        End If

        Label1.Text = Str1 & vbCrLf & Lab5Buf
        '   面ごとに描画
        Call SurfaceDraw2(gr, KE1, KE2)

        ' Recomputed here because the earlier value is set only inside the view setup block.
        rlenscreen = Rlenmax * 0.8                          '画面上の最大長さ
        Call FlowLineDraw(gr, KE1, KE2, rlenscreen)             '要素別流跡線の表示

        ' Only new, non-rotation views are recorded. When Nstore reaches 9, slots 1 to 8 move to 0
        ' to 7, which drops the oldest, and the current view goes into slot 8.
        If KindRot = 0 And Kbackward = 0 Then
            If Nstore > 8 Then
                Nstore = 8
                For ix = 1 To Nstore
                    itmp1 = ix - 1
                    For ie = 1 To Nelem
                        KdrawStore(itmp1, ie) = KdrawStore(ix, ie)
                    Next ie
                    KE1Store(itmp1) = KE1Store(ix)
                    KE2Store(itmp1) = KE2Store(ix)
                    KcomStore(itmp1) = KcomStore(ix)
                    KMDragStore(itmp1) = KMDragStore(ix)
                    KrearStore(itmp1) = KrearStore(ix)
                    DistFStore(itmp1) = DistFStore(ix)
                    HFactStore(itmp1) = HFactStore(ix)
                    LineWStore(itmp1) = LineWStore(ix)
                Next ix
            End If

            ' KdrawStore was sized to Nelem in Load, which this row copy depends on.
            For ie = 1 To Nelem
                KdrawStore(Nstore, ie) = KdrawElem(ie)
            Next ie

            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KcomStore(Nstore) = KcomSide
            KMDragStore(Nstore) = KmouseDrag
            KrearStore(Nstore) = KrearTreat
            DistFStore(Nstore) = DistFactor
            HFactStore(Nstore) = HFactor
            LineWStore(Nstore) = LineWidth

        End If

        ' Clearing these flags makes a plain redraw, such as ReDrawExe after a click, skip the
        ' view setup.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Draws a dashed XOR frame between the two mouse corners in screen coordinates. Drawing the
    ''' same frame twice removes it, and MouseMove relies on this to erase the previous rectangle.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim r As Rectangle
        Dim a, b As Point
        ' Corners are ordered so that the width and height are not negative.
        If Xmouse(1) <= Xmouse(2) Then
            a.X = Xmouse(1)
            b.X = Xmouse(2)
        Else
            a.X = Xmouse(2)
            b.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            a.Y = Ymouse(1)
            b.Y = Ymouse(2)
        Else
            a.Y = Ymouse(2)
            b.Y = Ymouse(1)
        End If
        a = PictureBox1.PointToScreen(a)
        b = PictureBox1.PointToScreen(b)
        r.X = a.X
        r.Y = a.Y
        r.Width = b.X - a.X
        r.Height = b.Y - a.Y
        ControlPaint.DrawReversibleFrame(r, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    ''' <summary>
    ''' Solves the local coordinates of a point through KHSolver, then tests each of s, t and u
    ''' against ±1.001. This band lies 0.001 beyond the ±1 faces, so a point on the surface counts
    ''' as inside: s = 1.0005 passes and s = 1.002 fails.
    ''' </summary>
    Private Sub ElemCheck2(ByRef ic As Integer, ByRef s As Single, ByRef t As Single, ByRef u As Single, _
          ByVal xb As Single, ByVal yb As Single, ByVal zb As Single)
        '  xb,yb,zb   (Input)　指定位置座標
        '   s ,t, u   (Output) 　内容積座標系の座標
        '　　　　　　　　　　　　　　（６面体の場合、指定点が要素の内側ならばs,w,uの最大値は１）
        '　　　　　　　　　　　　　　（４面体の場合、s+t+uは1未満）
        '   ic         (Output)   要素内外判定（1:内部  0:外部）

        Dim iout As Integer
        '   境界近傍では 1 を返す
        Dim delx As Single = 1.001      'デルタ表面より近傍であれば交点とみなす（グラ考


        ' Cleared first, so any KindElem other than 0 reports the point as outside.
        ic = 0
        Call KHSolver(iout, 100, 0, 0, s, t, u, xb, yb, zb)
        If KindElem = 0 Then                '要素が６面体、４面体の場合
            If s > -delx And s < delx Then        'sが-1～1の間にあるか
                If t > -delx And t < delx Then    'wが-1～1の間にあるか
                    If u > -delx And u < delx Then    'uが-1～1の間にあるか
                        ic = 1
                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Linear search for the first element that contains the point. At a shared face, the lower
    ''' element number wins. s, t and u keep the output of the last ElemCheck call, and ik is
    ''' changed only on success (0) or when no element contains the point (-1).
    ''' </summary>
    Private Sub ElemFix(ByRef ik As Integer, ByRef kelem As Integer, ByRef s As Single, ByRef t As Single, _
      ByRef u As Single, ByVal xi As Single, ByVal yi As Single, ByVal zi As Single)
        '  kelem:(Output) 要素番号
        '   ik  :(Output)  正常の場合0, エラー時は -1を返す
        '   s,t,u:(Output) 座標
        '   xi,yi,zi:(input) 座標
        Dim ie, ic As Integer
        kelem = 0
        For ie = 1 To Nelem
            Call ElemCheck(ic, ie, s, t, u, xi, yi, zi)
            If ic > 0 Then
                ik = 0
                kelem = ie
                Exit For
            End If
        Next ie
        If kelem = 0 Then ik = -1
    End Sub

    ''' <summary>
    ''' Advances each streamline in fixed-length steps along the local velocity. A velocity of (3,
    ''' 4, 0), with totv 5 and DeltaStd 2, gives dx 0.4 and a move of (1.2, 1.6, 0), which is 2 long
    ''' whatever the speed. A line ends at zero speed, at the outer boundary, or after Nall steps.
    ''' </summary>
    Private Sub FlowLineCalc(ByRef ik As Integer)
        '  機能:流跡線の計算
        '  ik :(Output)  1:正常  0 or エラー
        Application.DoEvents()
        Dim iflow, ielem1, ielem2, ic, ic2, icc, iend, nx As Integer
        Dim velx, vely, velz, xs, yw, zu, xc, yc, zc, totv As Single
        Dim dx, xp, yp, zp, s, w, u As Single       'dxは局所座標（内容積座標)での1step増分

        For iflow = 1 To Nflow              '流跡線の計算手順(No)
            xp = Xstart(iflow)                '始点座標（局所座標）
            yp = Ystart(iflow)
            zp = Zstart(iflow)

            ' The line's starting element is found by search. On failure the method returns at
            ' once, leaving the remaining lines uncomputed and ik at -1.
            Call ElemFix(ik, ielem1, s, w, u, xp, yp, zp)

            If ik < 0 Then
                MsgBox("流跡線" & LTrim(Str(iflow)) & "の始点が構造内に存在しません！", 0, "データエラー")
                Exit Sub
            End If

            nx = 0              '流跡線の計算手順(Step)
            ' Column 0 holds the start point and its element.
            Xflow(iflow, nx) = xp
            Yflow(iflow, nx) = yp
            Zflow(iflow, nx) = zp
            KEflow(iflow, nx) = ielem1
            iend = 0
            Do
                ' VelCalc uses the s, w, u left by the last ElemCheck or ElemFix call for ielem1,
                ' so the order of these calls matters.
                Call VelCalc(ielem1, s, w, u, velx, vely, velz)     '流速計算
                totv = Math.Sqrt(velx * velx + vely * vely + velz * velz)
                ' Where the flow stands still, as on a wall, the line ends at this point.
                If totv = 0 Then Exit Do

                dx = DeltaStd / totv        '1step増分(局所座標系）


                xs = xp + dx * velx                         '移動（局所座標系）
                yw = yp + dx * vely
                zu = zp + dx * velz

                ' When the new point is still in the same element, this call also refreshes s, w,
                ' u for the next velocity.
                Call ElemCheck(ic, ielem1, s, w, u, xs, yw, zu) '要素内外判定
                ' A point that leaves the current element is searched for across the whole mesh.
                ' If it is found, the line continues in that element. If it is not found, the step
                ' is clipped to the boundary crossing. When no crossing is found, nx is lowered so
                ' that the repeated previous point overwrites itself instead of adding a
                ' duplicate.
                If ic = 0 Then                              '構造外であれば...
                    Call ElemFix(ic2, ielem2, s, w, u, xs, yw, zu)      '構造内の要素を探す
                    If ic2 < 0 Then                             '構造外であったら
                        Call CrossPoint(icc, ielem1, xp, yp, zp, xs, yw, zu, xc, yc, zc)    '交点を求める
                        If icc > 0 Then
                            xs = xc
                            yw = yc
                            zu = zc
                        Else
                            xs = xp
                            yw = yp
                            zu = zp
                            nx = nx - 1
                        End If
                        iend = 1
                    Else
                        ielem1 = ielem2
                    End If
                End If
                ' The loop ends at the boundary or when nx reaches Nall, the last column of the
                ' arrays.
                nx = nx + 1
                Xflow(iflow, nx) = xs
                Yflow(iflow, nx) = yw
                Zflow(iflow, nx) = zu
                KEflow(iflow, nx) = ielem1
                xp = xs
                yp = yw
                zp = zu
                Application.DoEvents()

            Loop Until iend > 0 Or nx = Nall
            NFmax(iflow) = nx
        Next iflow

    End Sub

    ''' <summary>
    ''' Projects each streamline point the way the model is projected: it subtracts CenterPos,
    ''' applies TransMatA, and uses the transformed y plus Rlenmodel as depth. For example,
    ''' rlenscreen 160 at depth 640 gives a scale of 0.25 for x and for z − Eyeh. A segment is drawn
    ''' only between consecutive points whose elements are both marked in KdrawElem, so a hidden
    ''' element breaks the line there.
    ''' </summary>
    Private Sub FlowLineDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, _
                    ByVal rlenscreen As Single)
        '  機能:流跡線の表示
        '  入力:rlenscreen  (Single)  画面での最大軸方向長さ
        Dim ix, ie, iflow, ic1 As Integer
        Dim nx As Integer
        Dim yp, zp, hm As Single
        Dim xs1, zs1 As Single
        Dim xb1, zb1 As Single
        Dim hscale As Single
        Dim px4(7), pz4(7), wx(7), wz(7) As Single
        '  流跡線描画用ペンの設定
        Dim pen As New Pen(Color.Blue)              '描画用ペン
        ' Width comes from LineWidth, which TextInputAll keeps between 1 and 3.
        pen.Width = LineWidth

        For iflow = 1 To Nflow
            nx = NFmax(iflow)
            ic1 = 0
            For ix = 0 To nx
                ie = KEflow(iflow, ix)
                If KdrawElem(ie) > 0 Then
                    ' The previous screen point becomes the start of this segment.
                    If ic1 > 0 Then                 '前の点が表示範囲内にあったら入れ替え
                        xb1 = xs1
                        zb1 = zs1

                    End If
                    xs1 = Xflow(iflow, ix) - CenterPos(1)       '表示点（準備）
                    yp = Yflow(iflow, ix) - CenterPos(2)
                    zs1 = Zflow(iflow, ix) - CenterPos(3)

                    Call ModelTrans2(xs1, yp, zs1)

                    ' The y and z values are swapped, so depth comes from the transformed y.
                    hm = yp
                    yp = zs1
                    zp = hm + Rlenmodel
                    hscale = rlenscreen / zp
                    xs1 = hscale * xs1
                    zs1 = hscale * (yp - Eyeh)          '表示点（変換済み）XY画面座標へ
                    Call XYCalc(xs1, zs1)

                    If ic1 > 0 Then
                        ' KFcolor values 1 to 10 select a colour. Any other value keeps the colour
                        ' of the previous segment, which is blue at first.
                        Select Case KFcolor(iflow)
                            Case 1
                                pen.Color = Color.Blue
                            Case 2
                                pen.Color = Color.Green
                            Case 3
                                pen.Color = Color.Cyan
                            Case 4
                                pen.Color = Color.Red
                            Case 5
                                pen.Color = Color.Magenta
                            Case 6
                                pen.Color = Color.Brown
                            Case 7
                                pen.Color = Color.Orange
                            Case 8
                                pen.Color = Color.Lime
                            Case 9
                                pen.Color = Color.BlueViolet
                            Case 10
                                pen.Color = Color.Olive
                        End Select

                        gr.DrawLine(pen, xb1, zb1, xs1, zs1)
                    Else
                        ic1 = 1
                    End If
                Else
                    ic1 = 0
                End If
            Next ix
        Next iflow

        pen.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Binds PicImage to PictureBox1, redraws it from a clean white image, then resets zoom and
    ''' pan. InitFlag 2 afterwards means the next draw will not recentre the model unless a handler
    ''' sets it to 0 again.
    ''' </summary>
    Private Sub InitDrawExe()       '二度目からの描画実行（ズーム初期設定）
        PictureBox1.Image = PicImage
        Dim gx1 As Graphics = Graphics.FromImage(PictureBox1.Image)
        gx1.Clear(Color.White)
        Call DrawExecute(gx1)
        DrawRatio = 1
        InitFlag = 2
        Xmove = 0
        Ymove = 0
        gx1.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Applies rows 1 to 3 of TransMatA as an affine map: new coordinate i = Σ A(i, j)·x_j + A(i,
    ''' 4). All three inputs are copied first, so writing xb does not affect the later rows. An
    ''' identity rotation with A(1, 4) = 5 shifts x by 5.
    ''' </summary>
    Private Sub ModelTrans2(ByRef xb As Single, ByRef yb As Single, ByRef zb As Single)     '一点の変換
        '  機能:視点位置指定の座標変換(x,y,z一点)
        '  入力:xb,yb,zb   (Single)   視点から見た各座標
        '  戻り:xb,yb,zb    流跡線データ
        Dim i, j As Integer
        Dim sum As Single
        Dim xi(3) As Single
        xi(1) = xb
        xi(2) = yb
        xi(3) = zb

        For i = 1 To 3
            sum = 0
            For j = 1 To 3
                sum = sum + TransMatA(i, j) * xi(j)     '回転移動変換
            Next j
            sum = sum + TransMatA(i, 4)             'ベクトル移動変換
            Select Case i
                Case 1
                    xb = sum
                Case 2
                    yb = sum
                Case 3
                    zb = sum
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Copies the current factors and flags into the text boxes and radio buttons; ParamInp reads
    ''' them back.
    ''' </summary>
    Private Sub ParamDisp()
        Call TextDispAll()
        If KrearTreat = 0 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        If KcomSide = 0 Then
            RadioButton3.Checked = True
        Else
            RadioButton4.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The radio buttons are the source of KrearTreat and KcomSide at each draw, so Click handlers
    ''' only need to set the buttons.
    ''' </summary>
    Private Sub ParamInp()       '　パラメータの入力
        Call TextInputAll()     'テキストデータからパラメータを移す

        If RadioButton1.Checked = True Then             '後面処理
            KrearTreat = 0
        Else
            KrearTreat = 1
        End If
        If RadioButton3.Checked = True Then             '共通面処理
            KcomSide = 0
        Else
            KcomSide = 1
        End If

    End Sub

    ''' <summary>
    ''' Redraws into PictureBox1.Image and then paints PicImage straight onto the control at the
    ''' current zoom and pan. Unlike InitDrawExe, it keeps DrawRatio and the offsets; for example,
    ''' ratio 1.21 with width 600 paints 726 pixels wide.
    ''' </summary>
    Private Sub ReDrawExe()     ' ImageからPictureBox1へ書き込み
        Dim g1 As Graphics
        Dim Xrang, Yrang As Integer
        g1 = Graphics.FromImage(PictureBox1.Image)
        g1.Clear(Color.White)
        Call DrawExecute(g1)
        g1.Dispose()

        Dim g2 As Graphics
        g2 = PictureBox1.CreateGraphics
        Xrang = DrawRatio * PicImage.Width
        Yrang = DrawRatio * PicImage.Height
        g2.Clear(Color.White)
        g2.DrawImage(PicImage, Xmove, Ymove, Xrang, Yrang)
        g2.Dispose()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Each hexahedral face has 8 outline points: corners and mid-side nodes. With KrearTreat &gt;
    ''' 0, faces are taken in the sorted order, PaintExe is called in white first and the face's
    ''' edges are drawn after it. Side n runs through points 2n−1, 2n and 2n+1, wrapping 9 to 1, so
    ''' side 4 uses points 7, 8 and 1. Otherwise every face of each marked element in k1..k2 is
    ''' outlined, with nothing hidden.
    ''' </summary>
    Private Sub SurfaceDraw2(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer)
        '   機能:面の中の要素を描画(スピード重視)
        '   入力:k1,k2     (Integer)  表示要素範囲
        '           全要素表示の時(KrearTreat=0)はdrawElemの配列には全て1が入っている
        Dim ie, i, n, ic, j, Ns, ibc As Integer
        Dim Nsurf, Nside, NPside As Integer
        Dim x1, y1, x2, y2 As Single
        ' The face, point and side counts are set only for KindElem 0.
        If KindElem = 0 Then
            Ns = 6
            NPside = 8
            Nside = 4
        End If
        Dim ip As Integer
        Dim ne As Integer
        If KrearTreat > 0 Then                              '後面処理（面ソートの調査）
            For Nsurf = 1 To NSdraw
                ie = KEorder(Nsurf)
                ibc = KSorder(Nsurf)
                If KindElem = 0 Then                '六面体用
                    Call SurfaceSet(ie, ibc, KsurfPoint)
                End If

                For n = 1 To NPside                '面の各座標（ローカルXYZ座標）をXYスクリーン座標へ
                    j = KsurfPoint(n)
                    x1 = Xscreen(j)
                    y1 = Yscreen(j)
                    Call XYCalc(x1, y1)
                    Xdraw(n) = x1
                    Ydraw(n) = y1
                Next n
                ' PaintExe runs before the edges of this face, so the edges end up on top of
                ' whatever it paints.
                Call PaintExe(gr, NPside, Color.White, 0)       '面の各線分を順に逆向きに描画

                For n = 1 To Nside                  '１面の各辺について
                    ne = KSideLine(ie, ibc, n)      '辺の番号（KinnerLine配列ポインタ）
                    ic = 1
                    If KcomSide = 0 Then
                        ' Shared edges are skipped only in this sorted branch. The radio handlers
                        ' force rear treatment on whenever shared sides are hidden.
                        If KinnerLine(ne) <> 0 Then ic = 0      '共有面を描かない場合で共有辺だったら次の辺へ
                    End If
                    If ic > 0 Then
                        ip = 2 * n - 1                              '面の線分（始点）の番号
                        j = KsurfPoint(ip)
                        x1 = Xscreen(j)
                        y1 = Yscreen(j)
                        Call XYCalc(x1, y1)
                        For i = 1 To 2                              ' 各面の線分4つについて、表面２本を描く（削除要素の面は除く）
                            ip = ip + 1
                            If ip > NPside Then ip = 1
                            j = KsurfPoint(ip)
                            x2 = Xscreen(j)
                            y2 = Yscreen(j)
                            Call XYCalc(x2, y2)
                            gr.DrawLine(Pens.Black, x1, y1, x2, y2)

                            ' After the first half-edge, the start point moves to the mid-side
                            ' point.
                            If i = 1 Then
                                x1 = x2
                                y1 = y2
                            End If
                        Next i
                    End If
                Next n

            Next Nsurf
        Else                                            '全体描画の場合（面の選択を行わない）
            For ie = k1 To k2
                If KdrawElem(ie) > 0 Then                        '要素の囲いが表示対象であれば
                    For n = 1 To Ns                             '全ての面について（ここから）
                        If KindElem = 0 Then                '六面体用
                            Call SurfaceSet(ie, n, KsurfPoint)
                        End If
                        ' The outline starts from point 8 so that the loop closes back on itself.
                        ip = KsurfPoint(NPside)                '始点
                        x1 = Xscreen(ip)
                        y1 = Yscreen(ip)
                        Call XYCalc(x1, y1)
                        For i = 1 To NPside                             '面の外周を構成する線分について
                            ip = KsurfPoint(i)                      '線の要素座標を１辺ずつ表示
                            x2 = Xscreen(ip)
                            y2 = Yscreen(ip)
                            Call XYCalc(x2, y2)

                            gr.DrawLine(Pens.Black, x1, y1, x2, y2)
                            x1 = x2
                            y1 = y2
                        Next i
                    Next n                                      '（ここまで面別）
                End If                                          '最上位条件
            Next ie
        End If
    End Sub

    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(DistFactor))
        TextBox2.Text = LTrim(Str(HFactor))
        TextBox3.Text = LTrim(Str(LineWidth))
    End Sub

    ''' <summary>
    ''' Val returns 0 for text that does not start with a number, so an empty width becomes 1 and
    ''' "5" becomes 3. The old distance and height factors are compared only after the first draw,
    ''' and any change raises KparamChange to 1.
    ''' </summary>
    Private Sub TextInputAll()
        Dim i As Integer
        Dim par As Single
        Dim A(2) As Single

        If InitFlag > 0 Then
            A(1) = DistFactor           'A()にDistFact,HFactを別に入れておき更新されたかを判定
            A(2) = HFactor

        End If

        DistFactor = Val(TextBox1.Text)
        HFactor = Val(TextBox2.Text)
        LineWidth = Val(TextBox3.Text)
        If LineWidth < 1 Then LineWidth = 1         '流跡線の幅チェック
        If LineWidth > 3 Then LineWidth = 3

        If InitFlag > 0 Then
            For i = 1 To 2
                Select Case i
                    Case 1
                        par = DistFactor
                    Case 2
                        par = HFactor
                End Select
                If par <> A(i) Then
                    KparamChange = 1
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' kind 0 restarts TransMatA from TransMat. Any other kind premultiplies it (TransMat ×
    ''' TransMatA), so the newest rotation acts after the earlier ones. The product goes into As1
    ''' first because computing it in place would overwrite entries still needed.
    ''' </summary>
    Private Sub TmatAcalc(ByVal kind As Integer)            '回転移動行列:累積計算
        Dim i, j, k As Integer
        Dim R As Single
        Dim As1(4, 4) As Single
        If kind = 0 Then                '最初は現行行列をコピー
            For i = 1 To 4
                For j = 1 To 4
                    TransMatA(i, j) = TransMat(i, j)
                Next j
            Next i
        Else                        '積算
            For i = 1 To 4              '移動行列の積算計算（As1:作業用）
                For j = 1 To 4
                    R = 0
                    For k = 1 To 4
                        R = R + TransMat(i, k) * TransMatA(k, j)
                    Next k
                    As1(i, j) = R
                Next j
            Next i
            For i = 1 To 4              '積算行列を移動行列Aへ
                For j = 1 To 4
                    TransMatA(i, j) = As1(i, j)
                Next j
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Interpolates the velocity at local point s, t, u as the sum of Shape(i) times nodal
    ''' velocity. Tfp holds three values per node, so node 4 reads Tfp(10) to Tfp(12). ShapeFuncS is
    ''' called with s, t, u before Shape is read.
    ''' </summary>
    Private Sub VelCalc(ByVal kelem As Integer, ByVal s As Single, ByVal t As Single, ByVal u As Single, _
                        ByRef velx As Single, ByRef vely As Single, ByRef velz As Single)
        Dim i, j, Nel As Integer
        If KindElem = 0 Then                '要素が６面体の場合
            Nel = 20
            Call ShapeFuncS(s, t, u)
        End If
        velx = 0
        vely = 0
        velz = 0
        For i = 1 To Nel
            j = NNelem(kelem, i) * 3 - 2
            velx = velx + Shape(i) * Tfp(j)
            vely = vely + Shape(i) * Tfp(j + 1)
            velz = velz + Shape(i) * Tfp(j + 2)
        Next i
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '　コピー印刷
        PrintDocument1.Print()
        Call Application.DoEvents()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '　戻る（前画面の表示）
        Dim Form1 As FL3LPos5

        ' Opens the preceding form and closes this one.
        Form1 = New FL3LPos5
        Form1.Show()
        Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        '　すべて描画
        Dim ie As Integer
        ' Marks every element for drawing, opens a new history slot, and resets the orientation to
        ' the 30° home view.
        KE1 = 1
        KE2 = Nelem
        For ie = 1 To Nelem
            KdrawElem(ie) = 1
        Next ie
        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1
        ZRotate = 30
        Call InitDrawExe()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        '　再描画（元に戻す）
        InitFlag = 2
        ZRotate = 0
        Nstore = Nstore + 1
        KmouseDrag = 0
        Call InitDrawExe()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        '　標準に設定　（DistFact、Hfact）
        Dim i As Integer
        Dim par As Single
        Dim A(2) As Single

        ' Before the first draw, A stays at zero, so the nonzero defaults always count as a
        ' change.
        If InitFlag > 0 Then

            A(1) = DistFactor           'A()にDistFact,HFactを別に入れておき更新されたかを判定
            A(2) = HFactor

        End If

        DistFactor = 3
        HFactor = 2
        LineWidth = 1
        Call TextDispAll()
        For i = 1 To 2
            Select Case i
                Case 1
                    par = DistFactor
                Case 2
                    par = HFactor
            End Select
            If par <> A(i) Then
                KparamChange = 1
            End If
        Next i
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        '　前画面に戻る
        Dim ie, iflag As Integer
        ' Slot 0 is the oldest view, so there is nothing earlier to go back to.
        If Nstore <= 0 Then Exit Sub
        Kbackward = -1
        ' The zoom flag of the slot being left decides how to redraw. A view that came from a
        ' rectangle zoom re-measures axes with the home orientation, and any other view keeps the
        ' current orientation.
        iflag = KMDragStore(Nstore)
        ' Going back from slot 3, for example, restores slot 2.
        Nstore = Nstore - 1
        KE1 = KE1Store(Nstore)
        KE2 = KE2Store(Nstore)
        KcomSide = KcomStore(Nstore)
        KrearTreat = KrearStore(Nstore)
        DistFactor = DistFStore(Nstore)
        HFactor = HFactStore(Nstore)
        LineWidth = LineWStore(Nstore)
        Call ParamDisp()
        ' Draw flags are restored only for the restored element range KE1..KE2.
        For ie = KE1 To KE2
            KdrawElem(ie) = KdrawStore(Nstore, ie)
        Next ie

        KmouseDrag = 0
        KindRot = 0
        If iflag > 0 Then
            InitFlag = 0
            ZRotate = 30
        Else
            InitFlag = 2
            ZRotate = 0
        End If
        KparamChange = 1
        InitDrawExe()
        Kbackward = 0


    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        '　標準・全画面の切り換え
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()

        If Kscreen = 0 Then                               '標準サイズの場合
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)
        Else                                            '全画面の場合
            Me.SetDesktopBounds(0, 0, 792, 651)
            PictureBox1.Size = New Size(600, 450)

        End If

        ' KindRot 1 keeps the face data and keeps this redraw out of the history.
        InitFlag = 2
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1
        ZRotate = 0

        Call DrawAreaSet()
        ' The bitmap is replaced at the new size after DrawAreaSet.
        PicImage.Dispose()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()

    End Sub


    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        '　Home(Z軸から30°傾ける)
        ZRotate = 30
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1

        Call InitDrawExe()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        '　面切断の設定
        Dim Form1 As E3DPlaneCut
        ' The form is opened without closing this one; FL3LPos6_Activated looks at KE3DCut(1) when
        ' focus returns.
        Form1 = New E3DPlaneCut
        Form1.Show()
    End Sub


    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        '　左クリックの場合は矩形指示開始, 中クリックはパン(ドラッグ）開始
        If e.Button = Windows.Forms.MouseButtons.Left Then                          '左クリック
            ' With Shift held, both corners start at the press point for a rotation drag.
            ' Otherwise the press is also kept in index 0 and KmouseDrag becomes 1. Presses on or
            ' beyond the picture's edges are ignored.
            If KeyShift > 0 Then                                                    'シフトキー押下で回転状態
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X                                                           'マウス座標を記録
                    Ymb = e.Y
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb

                End If
            Else
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    Xmb = e.X                                                           'マウス座標を記録
                    Ymb = e.Y
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    Xmouse(0) = Xmb
                    Ymouse(0) = Ymb
                    KmouseDrag = 1                                          ' クリック状態１
                End If
            End If

        ElseIf e.Button = MouseButtons.Middle Then                      '中クリック
            If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                Xm0 = e.X                                                           'マウス座標を記録
                Ym0 = e.Y
                ' A release before any handled move then pans by nothing.
                Xm1 = Xm0
                Ym1 = Ym0
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Select()                '　マウスカーソルが入ると選択状態とする
    End Sub

    ''' <summary>
    ''' A left drag either updates the rotation end corner or erases and redraws the XOR zoom
    ''' rectangle. A middle drag previews the pan without committing it.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        '  左クリックであれば矩形指示、中クリックであればパン（ドラッグ移動）
        Dim ktmp As Integer
        If e.Button = Windows.Forms.MouseButtons.Left Then                          '左クリック
            If KeyShift > 0 Then                                                        'シフトキー押下で回転状態
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X                                                           'マウス座標を記録
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                End If
            Else
                If e.X <> Xmb Or e.Y <> Ymb Then                    '　座標が基点と異なれば   
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        ' With KmouseDrag at 2, a rectangle is on screen; redrawing the same frame
                        ' erases it before the new one is drawn.
                        If KmouseDrag > 1 Then                          '　１個目以降の矩形ならば消去
                            Call DrawFocusRect2()
                            KmouseDrag = 1
                        End If
                        Xmb = e.X                                                           'マウス座標を記録
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                        ' Corners are kept ordered so that Xmouse(1) ≤ Xmouse(2) and Ymouse(1) ≤
                        ' Ymouse(2). The ordering may move the press point into Xmouse(2), so each
                        ' move starts again from the press point kept in Xmouse(0), Ymouse(0).
                        Xmouse(1) = Xmouse(0)
                        Ymouse(1) = Ymouse(0)
                        If Xmouse(1) > Xmouse(2) Then
                            ktmp = Xmouse(1)
                            Xmouse(1) = Xmouse(2)
                            Xmouse(2) = ktmp
                        End If
                        If Ymouse(1) > Ymouse(2) Then
                            ktmp = Ymouse(1)
                            Ymouse(1) = Ymouse(2)
                            Ymouse(2) = ktmp
                        End If
                        XYfocus.X = Xmouse(1)
                        XYfocus.Y = Ymouse(1)
                        XYfocus.Width = Xmouse(2) - Xmouse(1)
                        XYfocus.Height = Ymouse(2) - Ymouse(1)
                        Call DrawFocusRect2()                           '　表示
                        KmouseDrag = 2                                  '　クリック状態２移行
                    End If
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then            '中クリック
            ' Movement of 5 pixels or less from the press point, or from the last preview, is
            ' ignored.
            Dim KEarly As Integer = 5
            If Math.Abs(e.X - Xm0) > KEarly Or Math.Abs(e.Y - Ym0) > KEarly Then        'KEarly画素しか動いてない時は無視する
                If Math.Abs(e.X - Xm1) > KEarly Or Math.Abs(e.Y - Ym1) > KEarly Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm1 = e.X                                                       'マウス座標を記録
                        Ym1 = e.Y
                        Dim gx2 As Graphics
                        Dim Xrang, Yrang As Integer
                        ' The preview offset is the committed offset plus the drag distance. With
                        ' Xmove 10, a press at 100 and the pointer at 130, the image is drawn at
                        ' 40; Xmove itself changes only in MouseUp.
                        Dim X3 As Single = Xmove + Xm1 - Xm0
                        Dim Y3 As Single = Ymove + Ym1 - Ym0
                        gx2 = PictureBox1.CreateGraphics
                        Xrang = DrawRatio * PicImage.Width
                        Yrang = DrawRatio * PicImage.Height
                        gx2.Clear(Color.White)
                        gx2.DrawImage(PicImage, X3, Y3, Xrang, Yrang)
                        gx2.Dispose()

                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Completes the current gesture. A Shift drag rotates the model, a left drag can zoom into a
    ''' rectangle or simply redraws, and a middle drag commits the pan.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        Dim ic, dx, dy, Np1, ie As Integer
        Dim KE1bak, KE2bak As Integer
        Dim hx, hy, angleH As Single
        Dim x1, x2 As Single
        Dim y1, y2 As Single
        Dim Dtmat(4, 4) As Single
        Dim nax As Integer
        Dim gx1 As Graphics
        gx1 = PictureBox1.CreateGraphics
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then

                KindRot = 1
                InitFlag = 2
                dx = Xmouse(2) - Xmouse(1)
                dy = Ymouse(2) - Ymouse(1)
                ' Drags of 50 pixels or less on both axes do nothing.
                If Math.Abs(dx) > 50 Or Math.Abs(dy) > 50 Then
                    x1 = 0.2 * PictureBox1.Width
                    x2 = 0.8 * PictureBox1.Width
                    y1 = 0.2 * PictureBox1.Height
                    y2 = 0.8 * PictureBox1.Height
                    ' A drag kept inside the top or bottom 20% band turns the model about Z by
                    ' 3·dx/50 degrees, so 100 pixels gives 6°. A drag inside the left or right
                    ' band turns it about X by 3·dy/50 degrees.
                    If Ymouse(1) < y1 And Ymouse(2) < y1 Or Ymouse(1) > y2 And Ymouse(2) > y2 Then
                        angleH = 3 * dx / 50
                        Call TmatrixCalD(0, 0, angleH, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)

                    ElseIf Xmouse(1) < x1 And Xmouse(2) < x1 Or Xmouse(1) > x2 And Xmouse(2) > x2 Then
                        angleH = 3 * dy / 50
                        Call TmatrixCalD(angleH, 0, 0, TransMat)
                        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)

                    Else
                        ' Anywhere else, the quadrant of the rectangle's centre selects nax 1 to
                        ' 4. hx and the y sum are twice the centre, which is why they are compared
                        ' with the full width and height.
                        hx = Xmouse(1) + Xmouse(2)
                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then      '上部
                            If hx < PictureBox1.Width Then      '左上
                                nax = 2
                            Else                                '右上（hx=幅）以上
                                nax = 1
                            End If

                        Else                                    '下部
                            If hx < PictureBox1.Width Then
                                nax = 3
                            Else                                '右上（hx=幅）以上
                                nax = 4
                            End If
                        End If
                        Call RotateCalc(nax, hy)

                        If nax > 0 Then                                                 'nax>0は極座標変換でない場合0に操作
                            ' Eye angle, scaled by 180/Pai. For example, Eyeh 400 and Rlenmodel
                            ' 600 give atan(0.667), which is 33.7°. The rotation hy is composed
                            ' between TmatrixCalE tilts by 90 − EyeAngle and its opposite.
                            EyeAngle = Math.Atan(Eyeh / Rlenmodel) * 180 / Pai
                            Call TmatrixCalE(90 - EyeAngle, 0, 0, TransMat)
                            Call TmatrixCalD(0, 0, hy, Dtmat)

                            Call TmatMulti(TransMat, Dtmat)
                            Call TmatrixCalE(EyeAngle - 90, 0, 0, TransMat)
                            Call TmatMulti(Dtmat, TransMat)
                            Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)

                        End If
                    End If
                    ' The rotation is folded into TransMatA so the streamlines follow the model.
                    ' KparamChange 2 keeps the eye height.
                    Call TmatAcalc(1)
                    KparamChange = 2
                    Call InitDrawExe()
                    Xmouse(1) = Xmouse(2)
                    Ymouse(1) = Ymouse(2)
                End If

            Else
                ic = 0
                KindRot = 0
                Call DrawFocusRect(gx1)
                '  マウスによる要素選択　KE1,KE2に番号 x3～y4は座標でxt,ytは整数（画面上の線は座標を実数）
                x1 = Xmouse(1)
                y1 = Ymouse(1)
                x2 = Xmouse(2)
                y2 = Ymouse(2)
                ' Only a drawn rectangle (KmouseDrag 2) is offered for zooming; a plain click
                ' redraws.
                If e.Button = Windows.Forms.MouseButtons.Left And KmouseDrag > 1 Then
                    ' Style 4 is Yes/No and 6 is the Yes result.
                    Np1 = MsgBox("選択領域を拡大しますか？", 4, "画像の拡大")   '拡大するか確認する
                    If Np1 = 6 Then                         '拡大
                        ' Screen corners are mapped back to image pixels by removing pan and zoom.
                        ' For example, 300 with Xmove 50 and ratio 2 gives 125.
                        Xmouse(1) = (x1 - Xmove) / DrawRatio     'マウス座標関連へ
                        Ymouse(1) = (y1 - Ymove) / DrawRatio
                        Xmouse(2) = (x2 - Xmove) / DrawRatio
                        Ymouse(2) = (y2 - Ymove) / DrawRatio

                        Call MouseCalc()    'マウス座標関連の確定とスケール
                        KE1bak = KE1                            '元の表示要素を保存
                        KE2bak = KE2
                        ' Backup of the draw flags, restored if ElemSearch finds no element in the
                        ' rectangle.
                        Dim KdrawBak(Nelem) As Integer
                        For ie = KE1bak To KE2bak
                            KdrawBak(ie) = KdrawElem(ie)
                        Next ie
                        Call ElemSearch(KE1, KE2)               'KE1 ，KE2の再設定　

                        If KE1 < 1 Then                         'KE1, KE2がマウス座標からとれないとき
                            MsgBox("拡大する要素がありません！", 0, "操作エラー")
                            KE1 = KE1bak                        '元の表示要素に戻す
                            KE2 = KE2bak
                            For ie = KE1bak To KE2bak
                                KdrawElem(ie) = KdrawBak(ie)
                            Next ie
                        Else
                            ic = 1
                        End If

                    End If
                End If
                If ic = 0 Then         '再描画
                    Call ReDrawExe()
                Else                    '選択した領域を新しい画像にする（画像スタック処理あり）
                    ' KmouseDrag 1 with InitFlag 0 re-measures the axes for the new element range
                    ' but keeps the orientation. DrawExecute also stores this 1 in KMDragStore,
                    ' which Button6 reads later.
                    Nstore = Nstore + 1
                    KmouseDrag = 1
                    InitFlag = 0
                    KparamChange = 1
                    PicImage.Dispose()
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    Call InitDrawExe()
                End If
                KmouseDrag = 0
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then     '回転未対応          中クリックの場合　（Caseの一部としてシフト判定必要）
            KindRot = 0
            ' The committed pan uses the last preview position, which equals the press point if
            ' the pointer never moved more than 5 pixels.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If
        gx1.Dispose()

    End Sub



    ''' <summary>
    ''' Zooms by 10% per notch while keeping the image point under the cursor fixed. With e.X 200,
    ''' Xmove 0 and bai 1.1, Xmove becomes 200 − 220 = −20. Only the on-screen copy is scaled, and a
    ''' zoom in followed by a zoom out gives 0.99, not 1.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel
        'マウスイベント(マウスホイール)
        '　移動(e.X,e.Y）点が固定されるように（ズーム）
        Dim deltaX, deltaY As Integer
        Dim pasX, pasY As Single
        If e.Delta = 0 Then Exit Sub
        'パスXY
        pasX = CInt(e.X - Xmove)
        pasY = CInt(e.Y - Ymove)
        Dim gra As Graphics = PictureBox1.CreateGraphics()
        Dim bai As Single
        If e.Delta > 0 Then
            bai = 1.1
        Else
            bai = 0.9
        End If
        '倍率保存
        DrawRatio = bai * DrawRatio
        '描画位置
        Xmove = e.X - bai * pasX
        Ymove = e.Y - bai * pasY

        '描画
        deltaX = CInt(DrawRatio * PicImage.Width)
        deltaY = CInt(DrawRatio * PicImage.Height)
        gra.Clear(Color.White)
        gra.DrawImage(PicImage, Xmove, Ymove, deltaX, deltaY)
        gra.Dispose()
    End Sub


    ''' <summary>
    ''' Prints the title, time text and caption, the two viewing factors, and then the current image
    ''' at 600×450 below them.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim stm As String
        Dim Gr As Graphics = e.Graphics
        Dim fontTitle As New Font("ＭＳ ゴシック", 12)
        Dim font1 As New Font("ＭＳ ゴシック", 10)
        Dim brush As New SolidBrush(Color.Black)
        Gr.DrawString(Title, fontTitle, brush, 20, 20)
        Gr.DrawString(LabBuf, font1, brush, 20, 40)
        stm = Lab5Buf
        Gr.DrawString(stm, font1, brush, 20, 60)
        stm = "    視点とモデルの距離倍率＝"                        '　DistFact
        stm = stm & Str(DistFactor)
        Gr.DrawString(stm, font1, brush, 20, 80)

        '   視点の高さ倍率
        stm = "    視点の高さ倍率＝"                        '　HFact
        stm = stm & Str(HFactor)
        Gr.DrawString(stm, font1, brush, 20, 100)

        Gr.DrawImage(PictureBox1.Image, 20, 120, 600, 450)

        ' e.Graphics belongs to the print controller, which still ends the page with it.
        fontTitle.Dispose() : font1.Dispose() : brush.Dispose()
    End Sub

    ''' <summary>
    ''' Runs on every activation and opens a new history slot. After a plane cut, indicated by
    ''' KE3DCut(1) being nonzero, it does a full home redraw and clears the flag; otherwise it keeps
    ''' the current orientation.
    ''' </summary>
    Private Sub FL3LPos6_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        '　フォーカスが当たった時

        If KE3DCut(1) = 0 Then                  '面切断での画面でない場合
            InitFlag = 2
            ZRotate = 0
        Else                                    '面切断から戻ってきた場合
            InitFlag = 0
            ZRotate = 30
            KparamChange = 1
            KE3DCut(1) = 0
        End If
        Nstore = Nstore + 1
        Call InitDrawExe()

    End Sub

    Private Sub FL3LPos6_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            KeyShift = 1
        End If

    End Sub

    Private Sub FL3LPos6_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Releasing any key ends Shift-rotation mode.
        KeyShift = 0
    End Sub

    ''' <summary>
    ''' The order matters: the picture box is sized before DrawAreaSet and the bitmap. KdrawStore is
    ''' allocated before the first history push, and Kinit 0 makes the first draw compute the
    ''' streamlines.
    ''' </summary>
    Private Sub FL3LPos6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Indices 1 and 2 are used, for the start and end corners; 0 keeps the press point of a
        ' zoom rectangle.
        Xmouse = New Single(2) {}
        Ymouse = New Single(2) {}
        If Kscreen = 0 Then                               '標準サイズの場合
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)
        Else                                            '全画面の場合
            Me.SetDesktopBounds(0, 0, 800, 651)
            PictureBox1.Size = New Size(600, 450)

        End If
        If Mstat = 0 Then
            LabBuf = ""
        Else
            Dim timeV As Single
            ' Displayed time. For example, TimeMax 10, Ktime 3 and Ntime 5 give 6.
            timeV = TimeMax * Ktime / Ntime
            LabBuf = "時間＝" & Str(timeV)
        End If
        Label1.Text = Title
        Label1.Text = Title
        Lab5Buf = "流跡線図" & "　　　" & "軸方向長さの基準分割数＝" & Str(MeshStd)
        KrearTreat = 1
        KcomSide = 1
        Rlenmax = 0
        ' A DistFactor of 0 means no factors have been set yet, so the defaults 3 and 2 are
        ' applied; otherwise the earlier values are kept.
        If DistFactor = 0 Then
            DistFactor = 3
            HFactor = 2
        End If
        LineWidth = 1
        Call ParamDisp()

        ReDim KdrawStore(8, Nelem)               '前の描画用の　一度きり
        Nstore = 0
        Kinit = 0
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30
        Call DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()

    End Sub


    Private Sub RadioButton1_Click(sender As Object, e As EventArgs) Handles RadioButton1.Click
        '  後面処理なしクリック
        KrearTreat = 0
        KcomSide = 1
        RadioButton4.Checked = True
    End Sub

    Private Sub RadioButton2_Click(sender As Object, e As EventArgs) Handles RadioButton2.Click
        '  後面処理ありクリック
        KrearTreat = 1
    End Sub

    Private Sub RadioButton3_Click(sender As Object, e As EventArgs) Handles RadioButton3.Click
        '   共通側なしクリック
        KcomSide = 0
        ' Hiding shared sides needs the sorted rear-treatment branch, so rear treatment is
        ' switched on here as well.
        KrearTreat = 1
        RadioButton2.Checked = True
    End Sub

    Private Sub RadioButton4_Click(sender As Object, e As EventArgs) Handles RadioButton4.Click
        '　共通側ありクリック
        KcomSide = 1
    End Sub

    Private Sub FL3LPos6_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        ' 　リサイズの場合
        If InitFlag > 0 Then
            If Me.Width < 800 Then Me.Width = 800               'リサイズした結果
            If Me.Height < 651 Then Me.Height = 651
            PictureBox1.Size = New Size(ClientSize.Width - 176, ClientSize.Height - 160)

            InitFlag = 2
            KparamChange = 1
            PicImage.Dispose()
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gx1 As Graphics = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()
            gx1.Clear(Color.White)
            Call DrawExecute(gx1)
            DrawRatio = 1
            Xmove = 0
            Ymove = 0
            gx1.Dispose()
        End If
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' Opens the MouseShift form alongside this one.
        Dim Form1 As MouseShift = New MouseShift
        Form1.Show()
    End Sub

End Class
