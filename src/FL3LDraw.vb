Public Class FL3LDraw
    Private PicImage As Bitmap

    ''' <summary>
    ''' Draws the drawable elements centred and turned 30 about Z, the visible faces filled by
    ''' SurfaceDraw with the numbers the check boxes ask for, and each start point as a dot in its
    ''' colour.
    ''' </summary>
    Private Sub DrawExecute()
        Dim i As Integer
        Dim Rlen, rlenscreen, hscale As Single
        Dim Xs(Nflow), Ys(Nflow), Zs(Nflow) As Single
        Dim FlowColor() As Color = {Color.Blue, Color.Green, Color.Cyan, Color.Red, Color.Magenta,
            Color.Brown, Color.Orange, Color.Lime, Color.BlueViolet, Color.Olive}
        Dim gr As Graphics = Graphics.FromImage(PicImage)

        KnumDisp = If(CheckBox1.Checked, 1, 0)
        KdispENum = If(CheckBox2.Checked, 1, 0)
        KdispPNum = If(CheckBox3.Checked, 1, 0)
        KdispSNum = If(CheckBox4.Checked, 1, 0)
        Xlower = 40
        Xupper = PictureBox1.Width - 40
        Ylower = 40
        Yupper = PictureBox1.Height - 40

        Call AxisCheck(KE1, KE2, Rlen)
        If Rlenmax = 0 Then
            Rlenmax = Rlen
            EpsL = Rlenmax * 0.00001
        End If
        For i = 1 To 3
            CenterPos(i) = 0.5 * (AxisMin(i) + AxisMax(i))
        Next i
        For i = 1 To Npoint
            Xmodel(i) = Xdata(i) - CenterPos(1)
            Ymodel(i) = Ydata(i) - CenterPos(2)
            Zmodel(i) = Zdata(i) - CenterPos(3)
        Next i
        ' The start points take the same turn as the nodes.
        For i = 1 To Nflow
            Xs(i) = Xstart(i) - CenterPos(1)
            Ys(i) = Ystart(i) - CenterPos(2)
            Zs(i) = Zstart(i) - CenterPos(3)
        Next i
        Eyeh = Rlenmax * HFactor
        Call TmatrixCalD(0, 0, 30, TransMat)
        Call ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
        Call ModelTrans(Nflow, Xs, Ys, Zs)

        Rlenmodel = Rlenmax * DistFactor
        Call CoordiChange(Rlenmodel)
        rlenscreen = Rlenmax * 0.8
        Call PerspecCalc(KE1, KE2, rlenscreen, Xview, Yview, Zview, Xscreen, Yscreen)
        Call AxisCheck2(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        Call DrawScale(gr.DpiX, gr.DpiY, Xupper - Xlower, Yupper - Ylower, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        ReDim KSelem(Nelem, 6)
        Call InnerCheck2(KE1, KE2)
        Call EyeCheck(KE1, KE2)
        Call SurfSort(KE1, KE2)

        gr.Clear(Color.White)
        Call SurfaceDraw(gr, KE1, KE2, 1)
        For i = 1 To Nflow
            ' Projected as FL3LPos7 projects a path point: y is the depth, z the height.
            hscale = rlenscreen / (Ys(i) + Rlenmodel)
            Xs(i) = hscale * Xs(i)
            Zs(i) = hscale * (Zs(i) - Eyeh)
            Call XYCalc(Xs(i), Zs(i))
            Using brush As New SolidBrush(FlowColor(Math.Min(Math.Max(KFcolor(i), 1), 10) - 1))
                gr.FillEllipse(brush, Xs(i) - 3, Zs(i) - 3, 6, 6)
            End Using
        Next i
        gr.Dispose()
        PictureBox1.Image = PicImage
        PictureBox1.Refresh()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '　面切断の設定
        Dim Form1 As E3DPlaneCut = New E3DPlaneCut
        Form1.Show()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '　すべて描画
        Dim ie As Integer
        KE1 = 1
        KE2 = Nelem
        For ie = 1 To Nelem
            KdrawElem(ie) = 1
        Next ie
        Call DrawExecute()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Close()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged,
        CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged
        If PicImage IsNot Nothing Then Call DrawExecute()
    End Sub

    ''' <summary>
    ''' Back from E3DPlaneCut or from the 設定 of FL3LDraw2: redraws once and clears the flag.
    ''' </summary>
    Private Sub FL3LDraw_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If KE3DCut(1) <> 0 Or KmouseDchange > 0 Then
            KE3DCut(1) = 0
            KmouseDchange = 0
            Call DrawExecute()
        End If
    End Sub

    Private Sub FL3LDraw_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = Title
        KnumSize = 8
        KnumSb = 10
        KmouseElem = 0
        DistFactor = 3
        HFactor = 2
        ' FL3LDraw2 finds the start points of an element through ElemCheck, which needs these.
        CInc = 3.0
        CRed = 0.2
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call DrawExecute()
    End Sub

    ''' <summary>
    ''' Faces are drawn in KEorder order, so the last one whose outline holds the point is the one
    ''' in front. It becomes KmouseElem / KmouseSurf, and FL3LDraw2 opens for its element.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim i, n As Integer
        Dim xb, yb As Single
        Dim pts(7) As PointF
        If e.Button <> MouseButtons.Left Then Exit Sub
        For i = NSdraw To 1 Step -1
            Call SurfaceSet(KEorder(i), KSorder(i), KsurfPoint)
            For n = 1 To 8
                xb = Xscreen(KsurfPoint(n))
                yb = Yscreen(KsurfPoint(n))
                Call XYCalc(xb, yb)
                pts(n - 1) = New PointF(xb, yb)
            Next n
            Using path As New Drawing2D.GraphicsPath()
                path.AddPolygon(pts)
                If path.IsVisible(e.X, e.Y) Then
                    KmouseElem = KEorder(i)
                    KmouseSurf = KSorder(i)
                    Call DrawExecute()
                    Dim c2 As FL3LDraw2 = New FL3LDraw2
                    c2.Show()
                    Exit Sub
                End If
            End Using
        Next i
    End Sub
End Class
