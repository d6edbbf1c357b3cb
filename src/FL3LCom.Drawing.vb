' Maps projected node coordinates to pixels and draws element faces, either filled in a
' precomputed order or as wire outlines, with optional node, face and element numbers. DrawScale
' must run before XYCalc, because XYCalc uses the Cfix and XYscale it sets, together with
' XaxisMin, YaxisMin, Xlower and Yupper. SurfaceDraw gets each face's eight nodes from SurfaceSet
' through the shared KsurfPoint and converts them with XYCalc into Xdraw and Ydraw. PaintExe then
' fills the polygon from those arrays.
Partial Module FL3LCom

#Region "マッピング四辺形の内部に写像"
    Public Sub PaintExe(ByRef gr As Graphics, ByVal ncount As Integer, ByVal colorx As Color, ByVal kind As Integer)

        Dim i As Integer
        ' Xdraw and Ydraw are filled from index 1, so point i goes to slot i - 1; with Xdraw
        ' declared to index 8, ncount can be at most 8.
        Dim bspointX(ncount - 1) As System.Drawing.Point
        Dim brush As New SolidBrush(colorx)

        For i = 1 To ncount
            ' CInt rounds to the nearest integer, halves to even.
            bspointX(i - 1).X = CInt(Xdraw(i))
            bspointX(i - 1).Y = CInt(Ydraw(i))
        Next
        gr.FillPolygon(brush, bspointX)

        ' Any kind above zero adds a black outline over the fill.
        If kind > 0 Then
            gr.DrawPolygon(System.Drawing.Pens.Black, bspointX)
        End If
        brush.Dispose()

    End Sub
#End Region

#Region "画面座標への変換"
    ''' <summary>
    ''' Converts a point in place. The vertical axis is flipped because pixel y grows downward, and
    ''' Cfix is applied to the same axis DrawScale scaled by it. Example with Cfix 1, XaxisMin 0,
    ''' XYscale 10, Xlower 20: x 3 becomes 3 × 10 + 20 = 50.
    ''' </summary>
    Public Sub XYCalc(ByRef xb As Single, ByRef yb As Single)

        Dim xa, ya As Single

        xa = xb - XaxisMin
        ya = yb - YaxisMin
        If Cfix < 1.0 Then
            xb = xa * XYscale + Xlower
            yb = Yupper - ya * XYscale * Cfix
        Else
            xb = xa * XYscale / Cfix + Xlower
            yb = Yupper - ya * XYscale
        End If

    End Sub
#End Region

#Region "描画スケールの設定"
    Public Sub DrawScale(ByVal dpixb As Single, ByVal dpiyb As Single, ByVal xlen As Single, ByVal ylen As Single, ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single)

        Dim xw, yw, xs, ys As Single

        ' Cfix is the vertical over horizontal dpi ratio; dividing the scale of one axis by it,
        ' and XYCalc multiplying back, makes a unit length span the same physical distance on both
        ' axes.
        Cfix = dpiyb / dpixb
        xw = xmax - xmin
        yw = ymax - ymin
        If Cfix < 1.0 Then
            If xw <> 0.0 Then xs = xlen / xw
            If yw <> 0.0 Then ys = ylen / yw / Cfix
        Else
            If xw <> 0.0 Then xs = Cfix * xlen / xw
            If yw <> 0.0 Then ys = ylen / yw
        End If

        ' The smaller scale is taken so the range fits on both axes, and a zero-width axis yields
        ' to the other. Example with Cfix 1: xlen 400 over xw 10 gives 40, ylen 300 over yw 5
        ' gives 60, so XYscale is 40. If both widths are zero, XYscale becomes 0.
        If xw = 0.0 Then
            XYscale = ys
        ElseIf yw = 0.0 Then
            XYscale = xs
        ElseIf ys < xs Then
            XYscale = ys
        Else
            XYscale = xs
        End If

    End Sub
#End Region

#Region "境界面の描画"
    ''' <summary>
    ''' With KrearTreat above zero, the faces listed in KEorder and KSorder are painted white in
    ''' list order, so a later face covers an earlier one; otherwise every face of each drawable
    ''' element from k1 to k2 is outlined. kind is passed to PaintExe to choose the outline.
    ''' </summary>
    Public Sub SurfaceDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer, ByVal kind As Integer)

        Dim a As String
        Dim ie, j, jb, je, jm, js, k, kd, kb, ke, kh, kk As Integer
        Dim xt, xb, xc, yt, yb, yc As Single
        Dim kext(3) As Integer
        Dim fnt1 As New Font("ＭＳ ゴシック", KnumSize)
        Dim fnts As New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)

        Dim JslruB, JslruL, JslruM As Integer

        ' Counts for the hexahedron: six faces, eight nodes per face, twenty per element; for any
        ' other KindElem they stay 0 and the loops below do nothing.
        If KindElem = 0 Then
            JslruB = 6
            JslruL = 8
            JslruM = 20
        End If

        ' kext copies the three label switches for element, node and face numbers, so the extra
        ' pass below can force all three on.
        If KrearTreat > 0 Then
            If KdispENum > 0 Then
                kext(1) = 1
            Else
                kext(1) = 0
            End If
            If KdispPNum > 0 Then
                kext(2) = 1
            Else
                kext(2) = 0
            End If
            If KdispSNum > 0 Then
                kext(3) = 1
            Else
                kext(3) = 0
            End If
            ' When KmouseElem is set, one extra pass draws the labels of face
            ' KmouseElem/KmouseSurf over everything else with all three labels on; kd stays 0 if
            ' that face is not in the list, and the pass is skipped.
            If KmouseElem > 0 Then
                kh = NSdraw + 1
            Else
                kh = NSdraw
            End If
            For kk = 1 To kh
                If kk <= NSdraw Then
                    ie = KEorder(kk)
                    kb = KSorder(kk)
                    If ie = KmouseElem And kb = KmouseSurf Then
                        kd = ie
                        ke = kb
                    End If
                Else
                    If kd = 0 Then Exit For
                    ie = kd
                    kb = ke
                    kext(1) = 1
                    kext(2) = 1
                    kext(3) = 1
                End If
                If KindElem = 0 Then SurfaceSet(ie, kb, KsurfPoint)

                For jb = 1 To JslruL
                    js = KsurfPoint(jb)
                    xc = Xscreen(js)
                    yc = Yscreen(js)
                    XYCalc(xc, yc)
                    Xdraw(jb) = xc
                    Ydraw(jb) = yc
                Next
                ' The extra pass only adds labels and does not repaint the face.
                If kk <= NSdraw Then PaintExe(gr, JslruL, Color.White, kind)

                If KnumDisp > 0 Then
                    xt = 0 : yt = 0
                    For jb = 1 To JslruL
                        xt = xt + Xdraw(jb) : yt = yt + Ydraw(jb)
                        If kext(2) > 0 Then
                            js = KsurfPoint(jb)
                            xb = Xdraw(jb) : yb = Ydraw(jb) : a = LTrim(Str(js))
                            gr.DrawString(a, fnt1, Brushes.Black, xb, yb)
                        End If
                    Next
                    ' Face numbers sit at the mean of the eight projected face points, and element
                    ' numbers, in bold, at the mean of the element's twenty projected nodes.
                    If kext(3) > 0 Then
                        xb = xt / JslruL : yb = yt / JslruL : a = "(" & LTrim(Str(kb)) & ")"
                        gr.DrawString(a, fnt1, Brushes.Black, xb, yb)
                    End If
                    If kext(1) > 0 Then
                        xt = 0 : yt = 0
                        For j = 1 To JslruM
                            k = NNelem(ie, j)
                            xb = Xscreen(k) : yb = Yscreen(k)
                            XYCalc(xb, yb) : xt = xt + xb : yt = yt + yb
                        Next
                        xb = xt / JslruM : yb = yt / JslruM : a = LTrim(Str(ie))
                        gr.DrawString(a, fnts, Brushes.Black, xb, yb)
                    End If
                End If
            Next

        Else
            ' The outline path draws eight segments per face. It starts from the last face point,
            ' so the first segment closes the loop from point 8 to point 1. Faces shared by two
            ' elements are drawn twice.
            For ie = k1 To k2
                If KdrawElem(ie) > 0 Then
                    For je = 1 To JslruB
                        If KindElem = 0 Then SurfaceSet(ie, je, KsurfPoint)
                        js = KsurfPoint(JslruL)
                        xb = Xscreen(js) : yb = Yscreen(js) : XYCalc(xb, yb)
                        xc = 0 : yc = 0
                        For jm = 1 To JslruL
                            js = KsurfPoint(jm)
                            xt = Xscreen(js) : yt = Yscreen(js)
                            XYCalc(xt, yt) : xc = xc + xt : yc = yc + yt
                            gr.DrawLine(System.Drawing.Pens.Black, xb, yb, xt, yt)
                            xb = xt : yb = yt
                        Next
                        If KnumDisp > 0 And KdispSNum > 0 Then
                            xt = xc / JslruL : yt = yc / JslruL
                            a = "(" & LTrim(Str(je)) & ")"
                            gr.DrawString(a, fnt1, Brushes.Black, xt, yt)
                        End If
                    Next
                End If
            Next

            ' Node numbers are written per element, so a node shared by several elements is
            ' written several times at the same spot.
            If KnumDisp > 0 Then
                For ie = k1 To k2
                    If KdrawElem(ie) > 0 Then
                        xc = 0 : yc = 0
                        For jm = 1 To JslruM
                            j = NNelem(ie, jm)
                            xb = Xscreen(j) : yb = Yscreen(j) : XYCalc(xb, yb)
                            If KdispPNum > 0 Then
                                a = LTrim(Str(j))
                                gr.DrawString(a, fnt1, Brushes.Black, xb, yb)
                            End If
                            xc = xc + xb : yc = yc + yb
                        Next
                        If KdispENum > 0 Then
                            xt = xc / JslruM : yt = yc / JslruM
                            a = LTrim(Str(ie))
                            gr.DrawString(a, fnts, Brushes.Black, xt, yt)
                        End If

                    End If
                Next
            End If
        End If
        ' Both fonts are created on each call and released here.
        fnt1.Dispose() : fnts.Dispose()

    End Sub
#End Region

End Module
