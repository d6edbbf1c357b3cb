' Builds 4 × 4 rotation matrices from angles in degrees about x, y and z, multiplies transforms,
' applies TransMat to arrays of points, and turns a mouse drag into a rotation angle. Matrices act
' on column vectors, p' = M p, as ModelTrans applies them, with indices 1..4 and index 0 unused.
' TmatrixCalD and TmatrixCalE both form the product X · Y · Z. D builds it from rotations by the
' given angles, and E from their transposes, which rotate by the negated angles.
Partial Module FL3LCom

#Region "回転行列作成ルーチン"
    Public Sub TmatrixCalD(ByVal xr As Single, ByVal yr As Single, ByVal zr As Single, ByRef trbuf(,) As Single)

        Dim i, j, n As Integer
        Dim r, si, co, xrb, yrb, zrb As Single
        Dim trx(4, 4), trxx(4, 4), try0(4, 4), trz(4, 4) As Single

        ' r first holds the degree-to-radian factor, then serves as the running sum of each matrix
        ' product.
        r = Pai / 180.0

        xrb = xr * r : yrb = yr * r : zrb = zr * r

        ' X軸回りの回転
        For i = 1 To 4
            ' trx starts as the identity, so the first product only copies the x rotation into
            ' trbuf.
            trx(i, i) = 1.0
        Next

        co = Math.Cos(xrb) : si = Math.Sin(xrb)
        trxx(1, 1) = 1.0
        ' Rotation about x; e.g. at 90 degrees (0, 1, 0) goes to (0, 0, 1), up to Single rounding.
        trxx(2, 2) = co : trxx(2, 3) = -si
        trxx(3, 2) = si : trxx(3, 3) = co
        trxx(4, 4) = 1.0

        ' Y軸回りの回転
        co = Math.Cos(yrb) : si = Math.Sin(yrb)
        try0(1, 1) = co : try0(1, 3) = si
        try0(2, 2) = 1.0
        try0(3, 1) = -si : try0(3, 3) = co
        try0(4, 4) = 1.0

        ' Z軸回りの回転
        co = Math.Cos(zrb) : si = Math.Sin(zrb)
        trz(1, 1) = co : trz(1, 2) = -si
        trz(2, 1) = si : trz(2, 2) = co
        trz(3, 3) = 1.0 : trz(4, 4) = 1.0

        ' コンポジット
        For i = 1 To 4
            For j = 1 To 4
                r = 0.0
                For n = 1 To 4
                    r = r + trx(i, n) * trxx(n, j)
                Next
                trbuf(i, j) = r
            Next
        Next

        ' trx becomes X · Y and then trbuf becomes X · Y · Z; with p' = M p, the z rotation acts
        ' on a point first.
        For i = 1 To 4
            For j = 1 To 4
                r = 0.0
                For n = 1 To 4
                    r = r + trbuf(i, n) * try0(n, j)
                Next
                trx(i, j) = r
            Next
        Next

        For i = 1 To 4
            For j = 1 To 4
                r = 0.0
                For n = 1 To 4
                    r = r + trx(i, n) * trz(n, j)
                Next
                trbuf(i, j) = r
            Next
        Next

    End Sub
    Public Sub TmatrixCalE(ByVal xr As Single, ByVal yr As Single, ByVal zr As Single, ByRef trbuf(,) As Single)

        Dim i, j, n As Integer
        Dim r, si, co, xrb, yrb, zrb As Single
        Dim trx(4, 4), trxx(4, 4), try0(4, 4), trz(4, 4) As Single

        r = Pai / 180.0

        xrb = xr * r : yrb = yr * r : zrb = zr * r

        ' X軸回りの回転
        For i = 1 To 4
            trx(i, i) = 1.0
        Next

        co = Math.Cos(xrb) : si = Math.Sin(xrb)
        trxx(1, 1) = 1.0
        ' The sine signs are swapped against TmatrixCalD, giving each axis rotation by the negated
        ' angle.
        trxx(2, 2) = co : trxx(2, 3) = si
        trxx(3, 2) = -si : trxx(3, 3) = co
        trxx(4, 4) = 1.0

        ' Y軸回りの回転
        co = Math.Cos(yrb) : si = Math.Sin(yrb)
        try0(1, 1) = co : try0(1, 3) = -si
        try0(2, 2) = 1.0
        try0(3, 1) = si : try0(3, 3) = co
        try0(4, 4) = 1.0

        ' Z軸回りの回転
        co = Math.Cos(zrb) : si = Math.Sin(zrb)
        trz(1, 1) = co : trz(1, 2) = si
        trz(2, 1) = -si : trz(2, 2) = co
        trz(3, 3) = 1.0 : trz(4, 4) = 1.0

        ' コンポジット
        For i = 1 To 4
            For j = 1 To 4
                r = 0.0
                For n = 1 To 4
                    r = r + trx(i, n) * trxx(n, j)
                Next
                trbuf(i, j) = r
            Next
        Next

        For i = 1 To 4
            For j = 1 To 4
                r = 0.0
                For n = 1 To 4
                    r = r + trbuf(i, n) * try0(n, j)
                Next
                trx(i, j) = r
            Next
        Next

        For i = 1 To 4
            For j = 1 To 4
                r = 0.0
                For n = 1 To 4
                    r = r + trx(i, n) * trz(n, j)
                Next
                trbuf(i, j) = r
            Next
        Next

    End Sub
#End Region

#Region "変換行列の多重"
    ''' <summary>
    ''' Sets tr2buf to tr2buf · tr1buf. tr2buf is copied first, since it is overwritten while its
    ''' old values are still needed.
    ''' </summary>
    Public Sub TmatMulti(ByRef tr1buf(,) As Single, ByRef tr2buf(,) As Single)

        Dim i, j, n As Integer
        Dim r As Single
        Dim tra(4, 4) As Single

        For i = 1 To 4
            For j = 1 To 4
                tra(i, j) = tr2buf(i, j)
            Next
        Next

        For i = 1 To 4
            For j = 1 To 4
                r = 0.0
                For n = 1 To 4
                    r = r + tra(i, n) * tr1buf(n, j)
                Next
                tr2buf(i, j) = r
            Next
        Next

    End Sub
#End Region

#Region "図形の変換"
    ''' <summary>
    ''' Transforms nb points in place, indices 1..nb, with rows 1..3 of TransMat: the upper 3 × 3
    ''' part times the point, plus column 4 as a shift. Row 4 is not used.
    ''' </summary>
    Public Sub ModelTrans(ByVal nb As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single, ByRef zbuf() As Single)

        Dim i, j, k As Integer
        Dim a As Single
        Dim pbuf(3) As Single

        For i = 1 To nb
            ' The point is copied first, since x is overwritten before y and z are computed from
            ' the old x.
            pbuf(1) = xbuf(i) : pbuf(2) = ybuf(i) : pbuf(3) = zbuf(i)
            For k = 1 To 3
                a = 0.0
                For j = 1 To 3
                    a = a + TransMat(k, j) * pbuf(j)
                Next
                a = a + TransMat(k, 4)
                Select Case k
                    Case Is = 1
                        xbuf(i) = a
                    Case Is = 2
                        ybuf(i) = a
                    Case Is = 3
                        zbuf(i) = a
                End Select
            Next
        Next

    End Sub
#End Region

#Region "マウス移動による回転角の算定"
    ''' <summary>
    ''' Converts the drag from (Xmouse(1), Ymouse(1)) to (Xmouse(2), Ymouse(2)) into an angle of 3
    ''' per 50 pixels of drag length. For each kind 1..4, only two sign quadrants of the drag give a
    ''' sign; in the other two, isign stays 0 and theta is 0. Example: kind 1 with a drag of (30,
    ''' 40) has length 50 and gives -3.
    ''' </summary>
    Public Sub RotateCalc(ByVal kind As Integer, ByRef theta As Single)

        Dim ix, iy, isign As Integer
        Dim rb As Single

        ix = CInt(Xmouse(2) - Xmouse(1))
        iy = CInt(Ymouse(2) - Ymouse(1))

        Select Case kind
            Case 1
                If ix > 0 Then
                    If iy >= 0 Then
                        isign = -1
                    Else
                        kind = 0
                    End If
                ElseIf iy >= 0 Then
                    kind = 0
                Else
                    isign = 1
                End If
            Case 2
                If ix > 0 Then
                    If iy >= 0 Then
                        kind = 0
                    Else
                        isign = -1
                    End If
                ElseIf iy >= 0 Then
                    isign = 1
                Else
                    kind = 0
                End If
            Case 3
                If ix > 0 Then
                    If iy >= 0 Then
                        isign = 1
                    Else
                        kind = 0
                    End If
                ElseIf iy >= 0 Then
                    kind = 0
                Else
                    isign = -1
                End If
            Case 4
                If ix > 0 Then
                    If iy >= 0 Then
                        kind = 0
                    Else
                        isign = 1
                    End If
                ElseIf iy >= 0 Then
                    isign = -1
                Else
                    kind = 0
                End If
        End Select

        rb = Math.Sqrt(ix * ix + iy * iy)
        theta = isign * 3.0 * rb / 50.0

    End Sub
#End Region

End Module
