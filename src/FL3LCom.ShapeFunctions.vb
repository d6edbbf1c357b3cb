' Evaluates the twenty quadratic shape functions of a hexahedron at a local point, and finds, by a
' derivative-free coordinate search, the local point whose interpolated position lies nearest a
' target. KHSolver starts from the given (s, t, u) and calls CalFunc for each trial point. CalFunc
' calls ShapeFuncS, so the element's node coordinates must already be in XE, YE, ZE.
Partial Module FL3LCom

#Region "形状関数の算定"
    Public Sub ShapeFuncS(ByVal s As Single, ByVal t As Single, ByVal u As Single)

        Dim d1, d2, d3, d4, d5, d6, d7, d8, d9 As Single

        ' Each function is 1 at its own node and 0 at the others. Corners (odd nodes 1..7 at u =
        ' 1, 13..19 at u = -1) use (1 ± s)(1 ± t)(1 ± u)(±s ± t ± u - 2)/8; mid-side nodes use a
        ' (1 - s²), (1 - t²) or (1 - u²) factor over 4. Example: at (-1, -1, 1), Shape(1) is 2 × 2
        ' × 2 × 1 / 8 = 1 and Shape(2) is 0.
        d1 = 1.0 + s : d2 = 1.0 - s : d3 = 1.0 - s * s
        d4 = 1.0 + t : d5 = 1.0 - t : d6 = 1.0 - t * t
        d7 = 1.0 + u : d8 = 1.0 - u : d9 = 1.0 - u * u
        Shape(1) = d2 * d5 * d7 * (-s - t + u - 2.0F) / 8.0
        Shape(2) = d3 * d5 * d7 / 4.0
        Shape(3) = d1 * d5 * d7 * (s - t + u - 2.0F) / 8.0
        Shape(4) = d1 * d6 * d7 / 4.0
        Shape(5) = d1 * d4 * d7 * (s + t + u - 2.0F) / 8.0
        Shape(6) = d3 * d4 * d7 / 4.0
        Shape(7) = d2 * d4 * d7 * (-s + t + u - 2.0F) / 8.0
        Shape(8) = d2 * d6 * d7 / 4.0
        ' Nodes 9..12 sit at u = 0, on the four edges joining the two layers.
        Shape(9) = d2 * d5 * d9 / 4.0 : Shape(10) = d1 * d5 * d9 / 4.0
        Shape(11) = d1 * d4 * d9 / 4.0 : Shape(12) = d2 * d4 * d9 / 4.0
        Shape(13) = d2 * d5 * d8 * (-s - t - u - 2.0F) / 8.0
        Shape(14) = d3 * d5 * d8 / 4.0
        Shape(15) = d1 * d5 * d8 * (s - t - u - 2.0F) / 8.0
        Shape(16) = d1 * d6 * d8 / 4.0
        Shape(17) = d1 * d4 * d8 * (s + t - u - 2.0F) / 8.0
        Shape(18) = d3 * d4 * d8 / 4.0
        Shape(19) = d2 * d4 * d8 * (-s + t - u - 2.0F) / 8.0
        Shape(20) = d2 * d6 * d8 / 4.0
    End Sub
#End Region

#Region "要素内座標の探索"
    ''' <summary>
    ''' Minimises CalFunc over (s, t, u) one coordinate at a time. It tries the value minus and plus
    ''' a step and keeps whichever lowers the distance; it then scales that coordinate's step ratio
    ''' by CInc after a gain, or by CRed after none. It returns the point in s, t, u, the start
    ''' distance in s0, the best distance in sfm and the rounds used in k. It stops after kmax
    ''' rounds, or when a round leaves every value and step as before.
    ''' </summary>
    Public Sub KHSolver(ByRef k As Integer, ByVal kmax As Integer, ByRef s0 As Single, ByRef sfm As Single, ByRef s As Single, ByRef t As Single, ByRef u As Single, ByVal xc As Single, ByVal yc As Single, ByVal zc As Single)

        Dim i, kchange, j, kcont, nv As Integer
        Dim drb, dx, sf, xa, xbest As Single
        Dim xold(), dxold() As Single

        nv = 3
        Xvar(1) = s : Xvar(2) = t : Xvar(3) = u
        For i = 1 To nv
            ' The step ratio starts at 0.1 of the current value, with a floor of 0.0001.
            Dratio(i) = 0.1
            EpsX(i) = 0.0001
        Next
        ReDim xold(nv), dxold(nv)

        k = 0
        CalFunc(s0, s, t, u, xc, yc, zc)
        sfm = s0
        Do
            kcont = 0
            k = k + 1
            For i = 1 To nv
                xa = Xvar(i)
                xbest = xa
                ' Example: s 0.2 with ratio 0.1 gives a step of 0.02, trying 0.18 and 0.22; a
                ' value near 0 gets the floor step.
                dx = xa * Dratio(i)
                If Math.Abs(dx) < EpsX(i) Then dx = EpsX(i)
                ' The first round always continues; later rounds continue only if some value or
                ' step changed since the previous one.
                If k = 1 Or xbest <> xold(i) Or dx <> dxold(i) Then kcont = 1
                xold(i) = xbest
                dxold(i) = dx
                kchange = 0
                For j = 1 To 2
                    If j = 1 Then
                        Xvar(i) = xa - dx
                    Else
                        Xvar(i) = xa + dx
                    End If
                    CalFunc(sf, Xvar(1), Xvar(2), Xvar(3), xc, yc, zc)
                    If sf < sfm Then
                        kchange = 1
                        sfm = sf
                        xbest = Xvar(i)
                    End If
                Next
                ' The coordinate is updated at once, so the next coordinate in the same round is
                ' tried from the improved point.
                Xvar(i) = xbest
                If kchange > 0 Then
                    Dratio(i) = CInc * Dratio(i)
                Else
                    drb = Dratio(i)
                    Dratio(i) = CRed * drb
                    ' The reduced ratio is undone when the step would fall below the floor, so
                    ' steps stop shrinking and a round can end with nothing changed.
                    If Math.Abs(Xvar(i) * Dratio(i)) < EpsX(i) Then Dratio(i) = drb
                End If
            Next
        Loop While k < kmax And kcont = 1

        s = Xvar(1) : t = Xvar(2) : u = Xvar(3)

    End Sub
#End Region

End Module
