' Prepares and queries the twenty-node hexahedral mesh for 3D display and for locating points
' inside elements. KdrawElem marks the drawable elements: Elem3DPrep sizes the per-node view
' arrays and sets every element drawable, PlaneCutElem and ElemSearch then clear marks, and the
' bound, projection, visibility and sort routines look only at marked elements. Face state lives
' in KSelem: InnerCheck2 sets 1 on faces shared by two elements, EyeCheck sets -1 on faces turned
' away from the eye, OuterReset returns -1 to 0, and SurfSort lists the faces still at 0 from
' farthest to nearest using DistComp and CrosPoint. Every face routine takes its eight nodes from
' SurfaceSet, with corners at odd positions, and KSideLine and SurfaceCond repeat that order.
' ElemCheck finds a point's local coordinates in one element through KHSolver, which calls
' CalFunc.
Partial Module FL3LCom

#Region "3次元グラフ要素数の設定"
    Public Sub Elem3DPrep()

        Dim i As Integer

        ' ReDim clears these arrays and sizes them 0..N; the view and screen arrays are per node,
        ' KdrawElem is per element.
        ReDim KdrawElem(Nelem), Xmodel(Npoint), Ymodel(Npoint), Zmodel(Npoint)
        ReDim Xscreen(Npoint), Yscreen(Npoint), Xview(Npoint), Yview(Npoint), Zview(Npoint)

        ' KE1..KE2 spans all elements, and each starts drawable.
        KE1 = 1
        KE2 = Nelem
        For i = KE1 To KE2
            KdrawElem(i) = 1
        Next

        ' KrearTreat 1 selects the ordered painting path in SurfaceDraw.
        KrearTreat = 1

        Rlenmax = 0.0
        DistFactor = 0.0

    End Sub
#End Region

#Region "軸の最大最小座標値の算定"
    ''' <summary>
    ''' Scans the nodes of drawable elements from k1 to k2 in Xdata, Ydata, Zdata; AxisMin and
    ''' AxisMax get the x, y, z bounds in indices 1..3, and rlenmax gets the largest extent.
    ''' Example: x from 0 to 10, y from 0 to 4, z from -1 to 2 gives extents 10, 4 and 3, so rlenmax
    ''' is 10. With no drawable element, the bounds keep their earlier values.
    ''' </summary>
    Public Sub AxisCheck(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlenmax As Single)

        Dim i, Cr, kc, ke, kk, Ln As Integer
        Dim rb As Single

        If KindElem = 0 Then Ln = 20

        Cr = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For kk = 1 To Ln
                    ke = NNelem(i, kk)
                    ' Cr records that the bounds have been seeded from the first node met, so no
                    ' sentinel start values are needed.
                    If Cr = 0 Then
                        Cr = 1
                        AxisMin(1) = Xdata(ke)
                        AxisMin(2) = Ydata(ke)
                        AxisMin(3) = Zdata(ke)
                        For kc = 1 To 3
                            AxisMax(kc) = AxisMin(kc)
                        Next
                    Else
                        For kc = 1 To 3
                            Select Case kc
                                Case 1
                                    rb = Xdata(ke)
                                Case 2
                                    rb = Ydata(ke)
                                Case 3
                                    rb = Zdata(ke)
                            End Select
                            ' The ElseIf loses nothing: once seeded, min ≤ max, so a value below
                            ' the minimum cannot also exceed the maximum.
                            If rb < AxisMin(kc) Then
                                AxisMin(kc) = rb
                            ElseIf rb > AxisMax(kc) Then
                                AxisMax(kc) = rb
                            End If
                        Next
                    End If
                Next
            End If
        Next

        rlenmax = AxisMax(1) - AxisMin(1)
        For kc = 2 To 3
            rb = AxisMax(kc) - AxisMin(kc)
            If rb > rlenmax Then rlenmax = rb
        Next

    End Sub
#End Region

#Region "画面座標の最大最小値の算定"
    ''' <summary>
    ''' Same scan over the projected Xscreen and Yscreen; with no drawable element in range, the
    ''' four ByRef outputs keep whatever the caller passed.
    ''' </summary>
    Public Sub AxisCheck2(ByVal k1 As Integer, ByVal k2 As Integer, ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single)

        Dim i, Cr, ke, kk, Ln As Integer

        If KindElem = 0 Then Ln = 20

        Cr = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For kk = 1 To Ln
                    ke = NNelem(i, kk)
                    If Cr = 0 Then
                        Cr = 1
                        xmin = Xscreen(ke) : xmax = xmin
                        ymin = Yscreen(ke) : ymax = ymin
                    Else
                        If Xscreen(ke) < xmin Then
                            xmin = Xscreen(ke)
                        ElseIf Xscreen(ke) > xmax Then
                            xmax = Xscreen(ke)
                        End If
                        If Yscreen(ke) < ymin Then
                            ymin = Yscreen(ke)
                        ElseIf Yscreen(ke) > ymax Then
                            ymax = Yscreen(ke)
                        End If
                    End If
                Next
            End If
        Next

    End Sub
#End Region

#Region "軸の最大最小座標値の算定"

    ''' <summary>
    ''' Same as AxisCheck but over the transformed Xmodel, Ymodel, Zmodel, writing into the caller's
    ''' arrays, which need indices up to 3.
    ''' </summary>
    Public Sub AxisCheckM(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlenmax As Single, ByRef axmax() As Single, ByRef axmin() As Single)

        Dim i, Cr, kc, ke, kk, Ln As Integer
        Dim rb As Single

        If KindElem = 0 Then Ln = 20

        Cr = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For kk = 1 To Ln
                    ke = NNelem(i, kk)
                    If Cr = 0 Then
                        Cr = 1
                        axmin(1) = Xmodel(ke)
                        axmin(2) = Ymodel(ke)
                        axmin(3) = Zmodel(ke)
                        For kc = 1 To 3
                            axmax(kc) = axmin(kc)
                        Next
                    Else
                        For kc = 1 To 3
                            Select Case kc
                                Case 1
                                    rb = Xmodel(ke)
                                Case 2
                                    rb = Ymodel(ke)
                                Case 3
                                    rb = Zmodel(ke)
                            End Select
                            If rb < axmin(kc) Then
                                axmin(kc) = rb
                            ElseIf rb > axmax(kc) Then
                                axmax(kc) = rb
                            End If
                        Next
                    End If
                Next
            End If
        Next

        rlenmax = axmax(1) - axmin(1)
        For kc = 2 To 3
            rb = axmax(kc) - axmin(kc)
            If rb > rlenmax Then rlenmax = rb
        Next

    End Sub
#End Region

#Region "球面型関数計算"
    ''' <summary>
    ''' Interpolates the element position at local point (s, t, u) from the twenty shape functions
    ''' and the node coordinates ElemCheck left in XE, YE, ZE, and returns in sf its squared
    ''' distance to (xc, yc, zc); KHSolver minimises this value. Example: a mapped point (1, 2, 2)
    ''' with the origin as target gives sf = 1 + 4 + 4 = 9.
    ''' </summary>
    Public Sub CalFunc(ByRef sf As Single, ByVal s As Single, ByVal t As Single, ByVal u As Single, ByVal xc As Single, ByVal yc As Single, ByVal zc As Single)

        Dim i, LN As Integer
        Dim sx, both, bothm As Single
        Dim bb, cc, dd As Single

        If KindElem = 0 Then
            LN = 20
            ' ShapeFuncS must run first, since it refreshes the shared Shape array for this (s, t,
            ' u).
            ShapeFuncS(s, t, u)
        End If

        sx = 0.0 : both = 0.0 : bothm = 0.0
        For i = 1 To LN
            sx = sx + Shape(i) * XE(i)
            both = both + Shape(i) * YE(i)
            bothm = bothm + Shape(i) * ZE(i)
        Next

        bb = sx - xc : cc = both - yc : dd = bothm - zc
        sf = bb * bb + cc * cc + dd * dd

    End Sub
#End Region

#Region "要素の湾曲度のテスト"
    ''' <summary>
    ''' Sets ic to 1 when (xb, yb, zb) lies in element ie, and returns its local coordinates in s,
    ''' t, u. A bounding-box test widened by EpsL on each axis rejects most elements cheaply, and
    ''' only then is KHSolver run. s, t and u are left unchanged when the box test fails.
    ''' </summary>
    Public Sub ElemCheck(ByRef ic As Integer, ByVal ie As Integer, ByRef s As Single, ByRef t As Single, ByRef u As Single, ByVal xb As Single, ByVal yb As Single, ByVal zb As Single)

        ' Local coordinates of the hexahedron run from -1 to 1; this tolerance lets a point found
        ' just past a face, within 0.001, still count as inside.
        Const Eps As Single = 1.001

        Dim i, icc, ke, kn, LN As Integer
        Dim sf, stb, xmax, xmin, ymax, ymin, zmax, zmin As Single

        If KindElem = 0 Then LN = 20

        ic = 0
        For i = 1 To LN
            ke = NNelem(ie, i)
            ' These copies also feed CalFunc during the search below.
            XE(i) = Xdata(ke) : YE(i) = Ydata(ke) : ZE(i) = Zdata(ke)
            If i = 1 Then
                xmin = XE(1) : xmax = xmin
                ymin = YE(1) : ymax = ymin
                zmin = ZE(1) : zmax = zmin
            Else
                If XE(i) < xmin Then
                    xmin = XE(i)
                ElseIf XE(i) > xmax Then
                    xmax = XE(i)
                End If
                If YE(i) < ymin Then
                    ymin = YE(i)
                ElseIf YE(i) > ymax Then
                    ymax = YE(i)
                End If
                If ZE(i) < zmin Then
                    zmin = ZE(i)
                ElseIf ZE(i) > zmax Then
                    zmax = ZE(i)
                End If
            End If
        Next

        icc = 0
        If xb < xmin - EpsL Then
            icc = 1
        ElseIf xb > xmax + EpsL Then
            icc = 1
        End If
        If icc = 0 Then
            If yb < ymin - EpsL Then
                icc = 1
            ElseIf yb > ymax + EpsL Then
                icc = 1
            End If
        End If
        If icc = 0 Then
            If zb < zmin - EpsL Then
                icc = 1
            ElseIf zb > zmax + EpsL Then
                icc = 1
            End If
        End If

        If icc = 0 Then
            ' KHSolver's step is the current value times Dratio, so a start of 0.2 gives first
            ' steps of 0.02; from 0 the step would drop to the floor EpsX, 0.0001.
            s = 0.2 : t = 0.2 : u = 0.2
            ' Up to 100 rounds from the starting guess.
            KHSolver(kn, 100, stb, sf, s, t, u, xb, yb, zb)
            If KindElem = 0 Then
                ' Acceptance depends on s, t and u alone. Example: (0.5, -1.0005, 0.9) counts as
                ' inside, (0.5, -1.002, 0.9) does not.
                If s > -Eps And s < Eps Then
                    If t > -Eps And t < Eps Then
                        If u > -Eps And u < Eps Then ic = 1
                    End If
                End If
            End If
        End If

    End Sub
#End Region

#Region "要素の隣接判定"
    ''' <summary>
    ''' Sets icc to 1 when elements ie and ib share a corner node, and leaves it unchanged
    ''' otherwise, so the caller must clear it beforehand. The corners are nodes 1, 3, 5, 7 and 13,
    ''' 15, 17, 19, the odd positions of faces 1 and 2 in SurfaceSet, so Step 2 from 1 and from 13
    ''' visits exactly them, with up to 64 comparisons.
    ''' </summary>
    Public Sub ElemRelation(ByRef icc As Integer, ByVal ie As Integer, ByVal ib As Integer)

        Dim i, j, kc As Integer

        If KindElem = 0 Then
            For i = 1 To 7 Step 2
                kc = NNelem(ie, i)
                For j = 1 To 7 Step 2
                    If kc = NNelem(ib, j) Then
                        icc = 1
                        Exit Sub
                    End If
                Next
                For j = 13 To 19 Step 2
                    If kc = NNelem(ib, j) Then
                        icc = 1
                        Exit Sub
                    End If
                Next
            Next
            For i = 13 To 19 Step 2
                kc = NNelem(ie, i)
                For j = 1 To 7 Step 2
                    If kc = NNelem(ib, j) Then
                        icc = 1
                        Exit Sub
                    End If
                Next
                For j = 13 To 19 Step 2
                    If kc = NNelem(ib, j) Then
                        icc = 1
                        Exit Sub
                    End If
                Next
            Next
        End If

    End Sub
#End Region

#Region "カーソルのタッチする流線群の要素検索"
    ''' <summary>
    ''' Keeps drawable only those elements whose twenty nodes all lie in the rectangle Xmouse(1) ≤
    ''' Xscreen ≤ Xmouse(2), Ymouse(2) ≤ Yscreen ≤ Ymouse(1); corners given in another order select
    ''' nothing. k1 and k2 return the lowest and highest kept element, e.g. 3 and 7 when elements 3,
    ''' 5 and 7 remain.
    ''' </summary>
    Public Sub ElemSearch(ByRef k1 As Integer, ByRef k2 As Integer)

        Dim i, kb, khnew, kk, km1, km2, mm As Integer

        Dim a, r As Single
        ' Copy of the flags, so they can be restored if nothing is selected.
        Dim KdrawElemb(Nelem) As Integer

        If KindElem = 0 Then mm = 20

        khnew = 0
        For i = 1 To Nelem
            KdrawElemb(i) = KdrawElem(i)
            If KdrawElem(i) > 0 Then
                For kk = 1 To mm
                    kb = NNelem(i, kk)
                    a = Xscreen(kb) - Xmouse(1) : r = Xscreen(kb) - Xmouse(2)
                    If a >= 0 And r <= 0 Then
                        a = Yscreen(kb) - Ymouse(2) : r = Yscreen(kb) - Ymouse(1)
                        If a >= 0 And r <= 0 Then
                            ' Reaching the last node means none failed, since a failing node
                            ' leaves the loop at once.
                            If kk = mm Then
                                KdrawElem(i) = 1
                                If khnew = 0 Then
                                    khnew = 1 : km1 = i : km2 = i
                                ElseIf i < km1 Then
                                    km1 = i
                                ElseIf i > km2 Then
                                    km2 = i
                                End If
                            End If
                        Else
                            KdrawElem(i) = 0
                            Exit For
                        End If
                    Else
                        KdrawElem(i) = 0
                        Exit For
                    End If
                Next
            End If
        Next

        k1 = km1 : k2 = km2
        ' With no element selected, km1 stays 0; the old flags are restored, leaving the previous
        ' selection, and k1 and k2 return 0.
        If k1 = 0 Then
            For i = 1 To Nelem
                KdrawElem(i) = KdrawElemb(i)
            Next
        End If

    End Sub
#End Region

#Region "要素の内側ライン検索"
    ''' <summary>
    ''' Finds faces shared by two drawable elements between k1 and k2. For each element ie, each
    ''' unmatched face is compared with every unmatched face of later elements i. A match sets
    ''' KSelem to 1 on both faces, so EyeCheck and SurfSort leave them out, and marks each face's
    ''' four edges in KinnerLine through KSideLine. KEdata keeps each face to at most one match.
    ''' </summary>
    Sub InnerCheck2(ByVal k1 As Integer, ByVal k2 As Integer)

        Dim bdata(8) As Integer
        Dim size As Integer
        Dim i, icc, ie, mm, jb, k, kbuf, kic, kk, kh, kj, kl As Integer
        Dim ke, ic As Integer
        Dim KEdata(,), lineN As Integer
        If KindElem = 0 Then
            mm = 6
            lineN = 4
            ke = 7
            ' Twelve edges per hexahedron, numbered by KSideLine from 1 to 12 × Nelem.
            ReDim KinnerLine(12 * Nelem)
        End If

        ' KEdata is local and zeroed on each call, so matches from an earlier call are not
        ' remembered, though their KSelem marks stay.
        ReDim KEdata(Nelem, mm)

        ' Pairs are searched only forward (i > ie), so the last element needs no turn of its own.
        For ie = k1 To k2 - 1
            If KdrawElem(ie) > 0 Then
                For jb = 1 To mm
                    ' icc caches adjacency: once ElemRelation reports a shared corner, icc stays 1
                    ' for the following drawable elements until a non-drawable element or the next
                    ' ie clears it, so ElemRelation filters only the elements met before the first
                    ' neighbour.
                    If jb = 1 Then icc = 0
                    If KEdata(ie, jb) = 0 Then
                        If KindElem = 0 Then SurfaceSet(ie, jb, KsurfPoint)
                        ic = 0
                        For i = ie + 1 To k2
                            If KdrawElem(i) > 0 Then
                                If icc = 0 Then ElemRelation(icc, ie, i)
                                If icc > 0 Then
                                    For k = 1 To mm
                                        If KEdata(i, k) = 0 Then
                                            If KindElem = 0 Then SurfaceSet(i, k, bdata)
                                            ' Two faces match when their corners agree in reverse
                                            ' cyclic order. Corner 1 of this face is looked up
                                            ' among the other face's corners; from there the other
                                            ' face is walked backward by two positions, wrapping
                                            ' below 1 to 7, while this face goes forward through
                                            ' 3, 5, 7. Example: other corner positions 1, 3, 5, 7
                                            ' holding c, b, a, d match this face's a, b, c, d,
                                            ' starting from position 5. Mid-side nodes are not
                                            ' compared.
                                            kbuf = KsurfPoint(1)
                                            kic = 0
                                            For kk = 1 To ke Step 2
                                                If kbuf = bdata(kk) Then
                                                    kh = kk
                                                    For kj = 3 To ke Step 2
                                                        kh = kh - 2
                                                        If kh < 1 Then kh = ke
                                                        If KsurfPoint(kj) <> bdata(kh) Then
                                                            kic = 1
                                                            Exit For
                                                        End If
                                                    Next
                                                    If kic = 0 Then
                                                        ic = 1
                                                        '要素境界面の設定
                                                        KSelem(ie, jb) = 1
                                                        KSelem(i, k) = 1
                                                        KEdata(ie, jb) = 1
                                                        KEdata(i, k) = 1

                                                        For kl = 1 To lineN
                                                            size = KSideLine(ie, jb, kl)
                                                            KinnerLine(size) = 1
                                                            size = KSideLine(i, k, kl)
                                                            KinnerLine(size) = 1
                                                        Next
                                                    End If
                                                    ' After the first position that matches corner 1,
                                                    ' the search of this face pair stops, whether or not
                                                    ' the other corners agreed.
                                                    Exit For
                                                End If
                                            Next
                                            ' A matched face needs no further partner, so the face
                                            ' and element loops end.
                                            If ic = 1 Then Exit For
                                        End If
                                    Next
                                    If ic = 1 Then Exit For
                                End If
                            Else
                                ' A non-drawable element ends the cached adjacency.
                                icc = 0
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub
#End Region

#Region "要素辺番号の算定"
    ''' <summary>
    ''' Turns edge kk (1..4) of face kb of element ib into the global edge number 12 × (ib - 1) +
    ''' kl, where kl is the element's own edge 1..12. Edge kk runs from face corner 2kk - 1 through
    ''' mid-side node 2kk. Local edges 1..4 lie on face 1, 9..12 on face 2, and 5..8 pass through
    ''' nodes 9..12. Example: element 2, face 3, edge 2 runs from node 13 through 14 to 15, which is
    ''' local edge 9, global 21.
    ''' </summary>
    Public Function KSideLine(ByVal ib As Integer, ByVal kb As Integer, ByVal kk As Integer) As Integer

        Dim kl As Integer

        If KindElem = 0 Then
            Select Case kb
                Case 1
                    kl = kk
                Case 2
                    ' Face 2 lists its nodes in reverse, so its edges come out as 12, 11, 10, 9.
                    kl = 13 - kk
                Case 3
                    Select Case kk
                        Case 1
                            kl = 5
                        Case 2
                            kl = 9
                        Case 3
                            kl = 6
                        Case 4
                            kl = 1
                    End Select
                Case 4
                    Select Case kk
                        Case 1
                            kl = 7
                        Case 2
                            kl = 11
                        Case 3
                            kl = 8
                        Case 4
                            kl = 3
                    End Select
                Case 5
                    Select Case kk
                        Case 1
                            kl = 6
                        Case 2
                            kl = 10
                        Case 3
                            kl = 7
                        Case 4
                            kl = 2
                    End Select
                Case 6
                    Select Case kk
                        Case 1
                            kl = 8
                        Case 2
                            kl = 12
                        Case 3
                            kl = 5
                        Case 4
                            kl = 4
                    End Select
            End Select
            KSideLine = 12 * (ib - 1) + kl
        End If

    End Function
#End Region

#Region "綱断面要素境界内への流線カーソルの設定"
    ''' <summary>
    ''' Inverse of XYCalc: turns the two pixel corners in Xmouse and Ymouse into drawing coordinates
    ''' in place, undoing the offset, the scale and the Cfix factor on the same axis. Example with
    ''' Cfix 1, XaxisMin 0, XYscale 10, Xlower 20: pixel 50 gives 3.
    ''' </summary>
    Public Sub MouseCalc()

        Dim k As Integer
        Dim xb, xbb, yb, ybb As Single

        For k = 1 To 2
            xb = Xmouse(k) : yb = Ymouse(k)
            If Cfix < 1.0 Then
                xbb = (xb - Xlower) / XYscale + XaxisMin
                ybb = (Yupper - yb) / XYscale / Cfix + YaxisMin
            Else
                xbb = Cfix * (xb - Xlower) / XYscale + XaxisMin
                ybb = (Yupper - yb) / XYscale + YaxisMin
            End If
            Xmouse(k) = xbb : Ymouse(k) = ybb
        Next

    End Sub
#End Region

#Region "流線開始点の節点番号の設定"
    ''' <summary>
    ''' For each flow line, sets NPstart to the node whose coordinates equal the start point exactly
    ''' as Single values, or to 0 if none does; nodes are reached through the element node lists.
    ''' </summary>
    Public Sub NodePointSet()

        Dim i, j, k, kc, kk, Ln As Integer

        If KindElem = 0 Then Ln = 20

        For i = 1 To Nflow
            kk = 0
            For j = 1 To Nelem
                For k = 1 To Ln
                    kc = NNelem(j, k)
                    If Xstart(i) = Xdata(kc) Then
                        If Ystart(i) = Ydata(kc) Then
                            If Zstart(i) = Zdata(kc) Then
                                ' Exit For leaves only the node loop, so later elements are still
                                ' searched; if two node numbers share the same coordinates, the
                                ' one met last is kept.
                                kk = kc : Exit For
                            End If
                        End If
                    End If
                Next
            Next
            NPstart(i) = kk
        Next

    End Sub
#End Region

#Region "流線指定データの節点情報の設定"
    ''' <summary>
    ''' Copies model coordinates to view coordinates with y and z exchanged and depth moved by
    ''' rlenb. Example: model (1, 2, 3) with rlenb 10 gives view (1, 3, 12).
    ''' </summary>
    Public Sub CoordiChange(ByVal rlenb As Single)

        Dim i, Kdim As Integer
        Kdim = Npoint
        For i = 1 To Kdim
            Xview(i) = Xmodel(i)
            Yview(i) = Zmodel(i)
            Zview(i) = Ymodel(i) + rlenb
        Next

    End Sub
#End Region

#Region "透視投影の計算"
    ''' <summary>
    ''' Perspective division for the nodes of drawable elements: each point is scaled by rlenscreen
    ''' over its depth, and y is measured from the eye height Eyeh. Example: rlenscreen 5, depth 10
    ''' and x 2 give 1. Nodes of elements not drawn keep their earlier screen values.
    ''' </summary>
    Public Sub PerspecCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByVal rlenscreen As Single, ByRef xvbuf() As Single, ByRef yvbuf() As Single, ByRef zvbuf() As Single, ByRef xsbuf() As Single, ByRef ysbuf() As Single)

        Dim i, ie, kk, Ln As Integer
        Dim rb As Single
        Dim kcheck(Npoint) As Integer

        If KindElem = 0 Then Ln = 20

        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For kk = 1 To Ln
                    i = NNelem(ie, kk)
                    ' A node shared by several elements is projected once, with kcheck marking
                    ' those done.
                    If kcheck(i) = 0 Then
                        rb = rlenscreen / zvbuf(i)
                        xsbuf(i) = rb * xvbuf(i)
                        ysbuf(i) = rb * (yvbuf(i) - Eyeh)
                        kcheck(i) = 1
                    End If
                Next
            End If
        Next

    End Sub
#End Region

#Region "断面による要素の切断"
    ''' <summary>
    ''' Hides each drawable element that has at least one node on the removed side of a plane across
    ''' axis KE3DCut(1) (1 x, 2 y, 3 z); it only ever clears flags. With KE3DCut(2) above zero, the
    ''' plane sits at VE3DCut(1) - VE3DCut(2) and nodes below it count; otherwise it sits at
    ''' VE3DCut(1) + VE3DCut(2) and nodes above it count. Example: axis 1, values 5 and 0.5,
    ''' KE3DCut(2) 1: the plane is at 4.5, so an element with a node at x 4 is hidden.
    ''' </summary>
    Public Sub PlaneCutElem()

        Dim icc, ie, kk, kb, Ln As Integer
        Dim rb, rcut As Single

        If KindElem = 0 Then Ln = 20

        If KE3DCut(2) > 0 Then
            rcut = VE3DCut(1) - VE3DCut(2)
        Else
            rcut = VE3DCut(1) + VE3DCut(2)
        End If

        For ie = 1 To Nelem
            If KdrawElem(ie) > 0 Then
                icc = 0
                For kk = 1 To Ln
                    kb = NNelem(ie, kk)
                    Select Case KE3DCut(1)
                        Case 1
                            rb = Xdata(kb)
                        Case 2
                            rb = Ydata(kb)
                        Case 3
                            rb = Zdata(kb)
                    End Select
                    If KE3DCut(2) > 0 Then
                        If rb < rcut Then icc = 1
                    Else
                        If rb > rcut Then icc = 1
                    End If
                    If icc > 0 Then
                        KdrawElem(ie) = 0
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub
#End Region

#Region "視点位置の考慮"
    ''' <summary>
    ''' Marks with -1 each outer face (KSelem 0) of a drawable element that faces away from the eye
    ''' point (0, -Rlenmodel, Eyeh) in model coordinates. The face centre is the mean of its four
    ''' mid-side nodes, and the normal is the cross product of the vectors from the centre to
    ''' mid-side nodes 2 and 4. A dot product with the direction to the eye of zero or less marks
    ''' the face. The normal's sign follows SurfaceSet's node order.
    ''' </summary>
    Public Sub EyeCheck(ByVal k1 As Integer, ByVal k2 As Integer)

        Dim Ismax, i, jb, k, kb, lineN, mm As Integer
        Dim a, b, c, Ks As Single
        Dim VecL(3) As Single, VecN(3) As Single, Xct(3) As Single, Yct(3) As Single, Zct(3) As Single

        Dim xdraw, ydraw, zdraw As Single

        If KindElem = 0 Then
            mm = 6
            Ismax = 8
            lineN = 4
        End If

        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For jb = 1 To mm
                    If KSelem(i, jb) = 0 Then
                        If KindElem = 0 Then SurfaceSet(i, jb, KsurfPoint)
                        xdraw = 0.0 : ydraw = 0.0 : zdraw = 0.0
                        ' kb 2, 4, 6, 8 are the mid-side positions; 2 and 4 are also kept to span
                        ' the face plane.
                        For kb = 2 To Ismax Step 2
                            k = KsurfPoint(kb)
                            xdraw = xdraw + Xmodel(k)
                            ydraw = ydraw + Ymodel(k)
                            zdraw = zdraw + Zmodel(k) - Eyeh
                            Select Case kb
                                Case 2
                                    Xct(2) = Xmodel(k)
                                    Yct(2) = Ymodel(k)
                                    Zct(2) = Zmodel(k) - Eyeh
                                Case 4
                                    Xct(3) = Xmodel(k)
                                    Yct(3) = Ymodel(k)
                                    Zct(3) = Zmodel(k) - Eyeh
                            End Select
                        Next
                        Xct(1) = xdraw / lineN
                        Yct(1) = ydraw / lineN
                        Zct(1) = zdraw / lineN

                        ' Vector from the face centre to the eye, normalised.
                        a = -Xct(1)
                        b = -(Rlenmodel + Yct(1))
                        c = -Zct(1)
                        Ks = Math.Sqrt(a * a + b * b + c * c)
                        VecL(1) = a / Ks
                        VecL(2) = b / Ks
                        VecL(3) = c / Ks

                        a = (Yct(2) - Yct(1)) * (Zct(3) - Zct(1))
                        a = a - (Zct(2) - Zct(1)) * (Yct(3) - Yct(1))
                        b = (Zct(2) - Zct(1)) * (Xct(3) - Xct(1))
                        b = b - (Xct(2) - Xct(1)) * (Zct(3) - Zct(1))
                        c = (Xct(2) - Xct(1)) * (Yct(3) - Yct(1))
                        c = c - (Yct(2) - Yct(1)) * (Xct(3) - Xct(1))

                        Ks = Math.Sqrt(a * a + b * b + c * c)
                        VecN(1) = a / Ks
                        VecN(2) = b / Ks
                        VecN(3) = c / Ks

                        a = 0.0
                        For kb = 1 To 3
                            a = a + VecL(kb) * VecN(kb)
                        Next
                        If a <= 0.0 Then KSelem(i, jb) = -1
                    End If
                Next
            End If
        Next

    End Sub
#End Region

#Region "境界面描画方向の復元"
    ''' <summary>
    ''' Undoes EyeCheck, setting each -1 back to 0 for every element in range, drawable or not;
    ''' shared-face marks of 1 stay.
    ''' </summary>
    Public Sub OuterReset(ByVal k1 As Integer, ByVal k2 As Integer)

        Dim i, kb, LN As Integer

        If KindElem = 0 Then
            LN = 6
        End If

        For i = k1 To k2
            For kb = 1 To LN
                If KSelem(i, kb) < 0 Then KSelem(i, kb) = 0
            Next
        Next

    End Sub
#End Region

#Region "帯表示に伴う境界面のソート"
    ''' <summary>
    ''' Lists the faces of drawable elements whose KSelem is 0 in KEorder and KSorder, then orders
    ''' them far to near: each position is compared with every later one by DistComp, and when the
    ''' face held there is nearer, the two trade places. SurfaceDraw paints the list in order, so
    ''' nearer faces cover farther ones. With n faces this makes n(n - 1)/2 DistComp calls, e.g. 45
    ''' for 10 faces.
    ''' </summary>
    Public Sub SurfSort(ByVal k1 As Integer, ByVal k2 As Integer)

        Dim ksurb(8) As Integer
        Dim i, icc, ie, jk, je, jj, jb, ks, jx, jm, LS As Integer
        Dim ks1 As Integer

        If KindElem = 0 Then
            LS = 6
            ks1 = 8
        End If

        NSdraw = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For jb = 1 To LS
                    If KSelem(i, jb) = 0 Then NSdraw = NSdraw + 1
                Next
            End If
        Next

        ' The first pass counts the faces so the lists can be sized exactly, with bounds
        ' 0..NSdraw.
        ReDim KEorder(NSdraw), KSorder(NSdraw) : jx = 0
        For i = k1 To k2
            If KdrawElem(i) > 0 Then
                For jb = 1 To LS
                    If KSelem(i, jb) = 0 Then
                        jx = jx + 1
                        KEorder(jx) = i : KSorder(jx) = jb
                    End If
                Next
            End If
        Next

        For je = 1 To NSdraw - 1
            ie = KEorder(je) : jj = KSorder(je)
            ' DistComp reads the first face from the shared KsurfPoint, so it is set here and kept
            ' in step with whichever face now holds position je.
            If KindElem = 0 Then SurfaceSet(ie, jj, KsurfPoint)
            For jk = je + 1 To NSdraw
                i = KEorder(jk) : jm = KSorder(jk)
                If KindElem = 0 Then SurfaceSet(i, jm, ksurb)
                DistComp(icc, ksurb)
                If icc = 0 Then
                    KEorder(je) = i : KSorder(je) = jm
                    KEorder(jk) = ie : KSorder(jk) = jj
                    ' After a swap the farther face sits at je and becomes the one compared with
                    ' the remaining faces.
                    ie = i : jj = jm
                    For ks = 1 To ks1
                        KsurfPoint(ks) = ksurb(ks)
                    Next
                End If
            Next
        Next

    End Sub
#End Region

#Region "境界面の奥行き比較"
    ''' <summary>
    ''' Sets ic to 0 when the face in KsurfPoint is nearer the eye point (0, -Rlenmodel, Eyeh) than
    ''' the face in kbuf, and to 1 otherwise, ties included. It first looks for corner-to-corner
    ''' edges of the two faces that cross on screen; at the first crossing it compares the squared
    ''' distances of the two 3D points behind it. If no edges cross, it compares the centres of the
    ''' four corners.
    ''' </summary>
    Private Sub DistComp(ByRef ic As Integer, ByVal kbuf() As Integer)

        Dim j, n1, n2, jn, kf, jb, m1, m2, jm, ks As Integer
        Dim alpha, dx, dy, dz, beta, fac, dist1, dist2, epsb, xb, yb, zb As Single
        Dim xs1(2), ys1(2), xs2(2), ys2(2) As Single

        If KindElem = 0 Then
            ks = 8
            fac = 0.25
        End If

        ic = -1
        ' Edges join corners j and j + 2, wrapping from 7 back to 1.
        For j = 1 To ks - 1 Step 2
            n1 = KsurfPoint(j)
            jn = j + 2
            If jn > ks Then jn = 1
            n2 = KsurfPoint(jn)
            xs1(1) = Xscreen(n1) : ys1(1) = Yscreen(n1)
            xs1(2) = Xscreen(n2) : ys1(2) = Yscreen(n2)
            dx = Xmodel(n1) - Xmodel(n2)
            dy = Ymodel(n1) - Ymodel(n2)
            dz = Zmodel(n1) - Zmodel(n2)
            ' Tolerance for CrosPoint: one ten-thousandth of this edge's model length.
            epsb = 0.0001 * Math.Sqrt(dx * dx + dy * dy + dz * dz)
            For jb = 1 To ks - 1 Step 2
                m1 = kbuf(jb)
                jm = jb + 2
                If jm > ks Then jm = 1
                m2 = kbuf(jm)
                kf = 0
                ' Edges that share a node are skipped; they would meet at that node, where both
                ' depths are equal.
                If n1 = m1 Or n1 = m2 Then
                    kf = 1
                ElseIf n2 = m1 Or n2 = m2 Then
                    kf = 1
                End If
                If kf = 0 Then
                    xs2(1) = Xscreen(m1) : ys2(1) = Yscreen(m1)
                    xs2(2) = Xscreen(m2) : ys2(2) = Yscreen(m2)
                    CrosPoint(alpha, beta, epsb, xs1, ys1, xs2, ys2)
                    If alpha >= 0.0 Then
                        ' alpha is the fraction along the first edge from n1, so the 3D point is
                        ' (1 - alpha) × P(n1) + alpha × P(n2); e.g. alpha 0.25 weights n1 by 0.75.
                        ' beta does the same on the other edge.
                        dx = 1.0 - alpha
                        xb = dx * Xmodel(n1) + alpha * Xmodel(n2)
                        yb = dx * Ymodel(n1) + alpha * Ymodel(n2) + Rlenmodel
                        zb = dx * Zmodel(n1) + alpha * Zmodel(n2) - Eyeh
                        dist1 = xb * xb + yb * yb + zb * zb
                        dx = 1.0 - beta
                        xb = dx * Xmodel(m1) + beta * Xmodel(m2)
                        yb = dx * Ymodel(m1) + beta * Ymodel(m2) + Rlenmodel
                        zb = dx * Zmodel(m1) + beta * Zmodel(m2) - Eyeh
                        dist2 = xb * xb + yb * yb + zb * zb
                        If dist1 < dist2 Then
                            ic = 0
                        Else
                            ic = 1
                        End If
                        ' kf -1 ends both loops at the first crossing found.
                        kf = -1
                        Exit For
                    End If
                End If
            Next
            If kf < 0 Then Exit For
        Next

        If ic < 0 Then
            xb = 0.0 : yb = 0.0 : zb = 0.0
            For j = 1 To ks - 1 Step 2
                jn = KsurfPoint(j)
                xb = xb + Xmodel(jn)
                yb = yb + Ymodel(jn)
                zb = zb + Zmodel(jn)
            Next
            ' fac 0.25 averages the four corners.
            xb = fac * xb
            yb = fac * yb + Rlenmodel
            zb = fac * zb - Eyeh
            dist1 = xb * xb + yb * yb + zb * zb
            xb = 0.0 : yb = 0.0 : zb = 0.0
            For j = 1 To ks - 1 Step 2
                jn = kbuf(j)
                xb = xb + Xmodel(jn)
                yb = yb + Ymodel(jn)
                zb = zb + Zmodel(jn)
            Next
            xb = fac * xb
            yb = fac * yb + Rlenmodel
            zb = fac * zb - Eyeh
            dist2 = xb * xb + yb * yb + zb * zb
            If dist1 < dist2 Then
                ic = 0
            Else
                ic = 1
            End If
        End If

    End Sub
#End Region

#Region "線分の交点計算"
    ''' <summary>
    ''' Intersects screen segment 1 (xbuf, ybuf) with segment 2 (xbufc, ybufc). On a crossing,
    ''' alphab and beta are the distances from each segment's first point to it, divided by the
    ''' segment's length, so they run from 0 to 1; otherwise alphab is -1 and beta is left as it
    ''' was. A segment shorter than eps, or nearly parallel segments with |det| not above eps², give
    ''' no crossing. Each line is written as a·x + b·y = c, with (a, b) normal to it.
    ''' </summary>
    Private Sub CrosPoint(ByRef alphab As Single, ByRef beta As Single, ByVal eps As Single, ByVal xbuf() As Single, ByVal ybuf() As Single, ByVal xbufc() As Single, ByVal ybufc() As Single)

        Dim a1, a2, b1, b2, dxc, dyc, det, hb, rl1, rl2, eps2 As Single
        Dim c1, c2, xc, yc, ha As Single

        alphab = -1.0
        eps2 = eps * eps
        a1 = ybuf(2) - ybuf(1)
        b1 = -(xbuf(2) - xbuf(1))
        rl1 = Math.Sqrt(a1 * a1 + b1 * b1)
        a2 = ybufc(2) - ybufc(1)
        b2 = -(xbufc(2) - xbufc(1))
        rl2 = Math.Sqrt(a2 * a2 + b2 * b2)

        If Not (rl1 < eps Or rl2 < eps) Then
            ' Segment 1 horizontal and segment 2 vertical: the crossing is simply (x of segment 2,
            ' y of segment 1).
            If Math.Abs(a1) < eps And Math.Abs(b2) < eps Then
                xc = xbufc(1)
                yc = ybuf(1)
                b1 = xc - xbuf(1)
                b2 = yc - ybufc(1)
                ' The product of the offsets to both ends is negative when the crossing lies
                ' between them, and eps² lets it touch an end. Example: ends at 0 and 4 with the
                ' crossing at 1 give 1 × (1 - 4) = -3, inside; a crossing at 5 gives 5 × 1 = 5,
                ' outside.
                ha = b1 * (xc - xbuf(2))
                hb = b2 * (yc - ybufc(2))
                If ha < eps2 And hb < eps2 Then
                    alphab = Math.Abs(b1) / rl1
                    beta = Math.Abs(b2) / rl2
                    Exit Sub
                End If
            ElseIf Math.Abs(b1) < eps And Math.Abs(a2) < eps Then
                xc = xbuf(1)
                yc = ybufc(1)
                b1 = yc - ybuf(1)
                b2 = xc - xbufc(1)
                ha = b1 * (yc - ybuf(2))
                hb = b2 * (xc - xbufc(2))
                If ha < eps2 And hb < eps2 Then
                    alphab = Math.Abs(b1) / rl1
                    beta = Math.Abs(b2) / rl2
                    Exit Sub
                End If
            Else
                ' General case by Cramer's rule; the crossing must then lie within both segments'
                ' ranges on x and on y.
                c1 = a1 * xbuf(1) + b1 * ybuf(1)
                c2 = a2 * xbufc(1) + b2 * ybufc(1)
                det = a1 * b2 - b1 * a2
                If Math.Abs(det) > eps2 Then
                    xc = (c1 * b2 - c2 * b1) / det
                    yc = (c2 * a1 - c1 * a2) / det
                    b1 = xc - xbuf(1)
                    b2 = yc - ybuf(1)
                    ha = b1 * (xc - xbuf(2))
                    hb = b2 * (yc - ybuf(2))
                    If ha < eps2 And hb < eps2 Then
                        dxc = xc - xbufc(1)
                        dyc = yc - ybufc(1)
                        ha = dxc * (xc - xbufc(2))
                        hb = dyc * (yc - ybufc(2))
                        If ha < eps2 And hb < eps2 Then
                            alphab = Math.Sqrt(b1 * b1 + b2 * b2) / rl1
                            beta = Math.Sqrt(dxc * dxc + dyc * dyc) / rl2
                        End If
                    End If
                End If
            End If
        End If

    End Sub
#End Region

#Region "境界面節点の設定"
    ''' <summary>
    ''' Fills kbuf(1..8) with the node numbers of face kb of element ib, going round the face with
    ''' corners at odd and mid-side nodes at even positions; kbuf needs index 8. Face 1 takes nodes
    ''' 1..8, and face 2 takes 13..20 in reverse from 13. Faces 3..6 each join an edge of face 1 to
    ''' an edge of face 2 through two of nodes 9..12. A kb outside 1..6 leaves kbuf as it was.
    ''' </summary>
    Public Sub SurfaceSet(ByVal ib As Integer, ByVal kb As Integer, ByRef kbuf() As Integer)

        Select Case kb
            Case Is = 1
                kbuf(1) = NNelem(ib, 1) : kbuf(2) = NNelem(ib, 2)
                kbuf(3) = NNelem(ib, 3) : kbuf(4) = NNelem(ib, 4)
                kbuf(5) = NNelem(ib, 5) : kbuf(6) = NNelem(ib, 6)
                kbuf(7) = NNelem(ib, 7) : kbuf(8) = NNelem(ib, 8)
            Case Is = 2
                kbuf(1) = NNelem(ib, 13) : kbuf(2) = NNelem(ib, 20)
                kbuf(3) = NNelem(ib, 19) : kbuf(4) = NNelem(ib, 18)
                kbuf(5) = NNelem(ib, 17) : kbuf(6) = NNelem(ib, 16)
                kbuf(7) = NNelem(ib, 15) : kbuf(8) = NNelem(ib, 14)
            Case Is = 3
                kbuf(1) = NNelem(ib, 1) : kbuf(2) = NNelem(ib, 9)
                kbuf(3) = NNelem(ib, 13) : kbuf(4) = NNelem(ib, 14)
                kbuf(5) = NNelem(ib, 15) : kbuf(6) = NNelem(ib, 10)
                kbuf(7) = NNelem(ib, 3) : kbuf(8) = NNelem(ib, 2)
            Case Is = 4
                kbuf(1) = NNelem(ib, 5) : kbuf(2) = NNelem(ib, 11)
                kbuf(3) = NNelem(ib, 17) : kbuf(4) = NNelem(ib, 18)
                kbuf(5) = NNelem(ib, 19) : kbuf(6) = NNelem(ib, 12)
                kbuf(7) = NNelem(ib, 7) : kbuf(8) = NNelem(ib, 6)
            Case Is = 5
                kbuf(1) = NNelem(ib, 3) : kbuf(2) = NNelem(ib, 10)
                kbuf(3) = NNelem(ib, 15) : kbuf(4) = NNelem(ib, 16)
                kbuf(5) = NNelem(ib, 17) : kbuf(6) = NNelem(ib, 11)
                kbuf(7) = NNelem(ib, 5) : kbuf(8) = NNelem(ib, 4)
            Case Is = 6
                kbuf(1) = NNelem(ib, 7) : kbuf(2) = NNelem(ib, 12)
                kbuf(3) = NNelem(ib, 19) : kbuf(4) = NNelem(ib, 20)
                kbuf(5) = NNelem(ib, 13) : kbuf(6) = NNelem(ib, 9)
                kbuf(7) = NNelem(ib, 1) : kbuf(8) = NNelem(ib, 8)
        End Select
    End Sub
#End Region

#Region "境界面指定の設定"
    ''' <summary>
    ''' Gives the same face node order as SurfaceSet, but as positions 1..20 within the element
    ''' rather than node numbers, together with the local coordinate fixed on that face. gpos
    ''' indices 1, 2, 3 are s, t, u of ShapeFuncS, and in each case kind plus that index is 4. Face
    ''' 1 is u = 1, face 2 u = -1, face 3 t = -1, face 4 t = 1, face 5 s = 1, face 6 s = -1. Only
    ''' that one gpos entry is written.
    ''' </summary>
    Public Sub SurfaceCond(ByVal kb As Integer, ByRef kind As Integer, ByRef kbuf() As Integer, ByRef gpos() As Double)

        '  kb:境界面No., kind:境界面軸番号, kbuf:境界面の節点番号、　gpos(1):境界面の値

        Select Case kb
            Case Is = 1
                kind = 1 : gpos(3) = 1.0 : kbuf(1) = 1 : kbuf(2) = 2
                kbuf(3) = 3 : kbuf(4) = 4 : kbuf(5) = 5 : kbuf(6) = 6
                kbuf(7) = 7 : kbuf(8) = 8
            Case Is = 2
                kind = 1 : gpos(3) = -1.0 : kbuf(1) = 13 : kbuf(2) = 20
                kbuf(3) = 19 : kbuf(4) = 18 : kbuf(5) = 17 : kbuf(6) = 16
                kbuf(7) = 15 : kbuf(8) = 14
            Case Is = 3
                kind = 2 : gpos(2) = -1.0 : kbuf(1) = 1 : kbuf(2) = 9
                kbuf(3) = 13 : kbuf(4) = 14 : kbuf(5) = 15 : kbuf(6) = 10
                kbuf(7) = 3 : kbuf(8) = 2
            Case Is = 4
                kind = 2 : gpos(2) = 1.0 : kbuf(1) = 5 : kbuf(2) = 11
                kbuf(3) = 17 : kbuf(4) = 18 : kbuf(5) = 19 : kbuf(6) = 12
                kbuf(7) = 7 : kbuf(8) = 6
            Case Is = 5
                kind = 3 : gpos(1) = 1.0 : kbuf(1) = 3 : kbuf(2) = 10
                kbuf(3) = 15 : kbuf(4) = 16 : kbuf(5) = 17 : kbuf(6) = 11
                kbuf(7) = 5 : kbuf(8) = 4
            Case Is = 6
                kind = 3 : gpos(1) = -1.0 : kbuf(1) = 7 : kbuf(2) = 12
                kbuf(3) = 19 : kbuf(4) = 20 : kbuf(5) = 13 : kbuf(6) = 9
                kbuf(7) = 1 : kbuf(8) = 8
        End Select

    End Sub
#End Region

End Module
