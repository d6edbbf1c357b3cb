''' <summary>
''' Drives FL3LPos5, which reads the results at Fy and opens a path-line view: FL3LPos6 for kind 0
''' and FL3LPos7 for kind 1. The traced points are checked against the sample's exact flow. The
''' tests also check that steps out of range are refused and that results files missing a marker are
''' reported. In a still flow each line must keep only its start.
''' </summary>
Public Class PathLineTests

    ''' <summary>FL3LPos5 for KindPost kind, with the time step given, its 設定 pressed.</summary>
    Friend Shared Sub Specify(kind As Integer, Optional timeStep As String = Nothing)
        KindPost = kind
        Dim spec As New FL3LPos5
        spec.Show()
        ' Left alone when no step is given, so the form's own value stands.
        If timeStep IsNot Nothing Then spec.TextBox2.Text = timeStep
        spec.Button1.PerformClick()
    End Sub

    <Fact>
    Public Sub DrawingTracesEachLineFromItsStartPointToWhereItLeavesTheMeshInItsColour()
        Run(Sub()
                LoadSample("pot")
                Specify(0)
                Dim view As FL3LPos6 = OpenForm(Of FL3LPos6)()
                Dim xf(,) As Single = Field(view, "Xflow"), yf(,) As Single = Field(view, "Yflow"), zf(,) As Single = Field(view, "Zflow")
                Dim last() As Integer = Field(view, "NFmax")
                For i As Integer = 1 To Nflow
                    ' Point 0 of each line is its start point.
                    Assert.Equal({Xstart(i), Ystart(i), Zstart(i)}, {xf(i, 0), yf(i, 0), zf(i, 0)})
                    ' The sample's velocity (1, 0.05 x, 0.1) gives y = y0 + 0.025 x², z = z0 + 0.1 x:
                    ' a line leaves through the outflow face x = 3, or through the top z = 1 first.
                    Dim xe As Single = Math.Min(3.0F, (1.0F - Zstart(i)) / 0.1F)
                    ' The last traced point must lie within 0.005 of the exact exit.
                    Assert.InRange(xf(i, last(i)) - xe, -0.005F, 0.005F)
                    Assert.InRange(yf(i, last(i)) - Ystart(i) - 0.025F * xe * xe, -0.005F, 0.005F)
                    Assert.InRange(zf(i, last(i)) - Zstart(i) - 0.1F * xe, -0.005F, 0.005F)
                Next

                Dim picture As Bitmap = view.PictureBox1.Image
                Dim colours As New HashSet(Of Integer)
                For x As Integer = 0 To picture.Width - 1
                    For y As Integer = 0 To picture.Height - 1
                        colours.Add(picture.GetPixel(x, y).ToArgb())
                    Next
                Next
                ' One colour for each of the sample's nine lines must show somewhere in the
                ' picture.
                For Each c As Color In {Color.Blue, Color.Green, Color.Cyan, Color.Red, Color.Magenta, Color.Brown, Color.Orange, Color.Lime, Color.BlueViolet}
                    Assert.Contains(c.ToArgb(), colours)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub TransientResultsAreReadAtTheChosenStepAndAStepBelowOneOrPastTheLastIsRefused()
        Run(Sub()
                LoadSample("visct")
                Dim said As List(Of String) = Answer("OK", "OK")
                Specify(0, "3")
                ' Step 3 is past the sample's last step and step 0 is below one; both are refused
                ' with an input error.
                Specify(0, "0")
                Assert.Equal({"入力エラー", "入力エラー"}, said)
                Assert.Empty(Application.OpenForms.OfType(Of FL3LPos6)())

                Specify(0, "2")
                Assert.NotNull(OpenForm(Of FL3LPos6)())
                ' Step 2 of the sample doubles vy = 0.15 x / 3.
                For n As Integer = 1 To Npoint
                    ' Tfp keeps three values per node, so 3n - 1 is the middle one; at x = 3 the
                    ' expected value is 0.3.
                    Assert.Equal(0.1F * Xdata(n), Tfp(3 * n - 1), 4)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub AResultsFileWithoutItsMarkerIsReportedInsteadOfHanging()
        Run(Sub()
                ' The potential-flow results without the node marker.
                LoadSample("pot")
                Fy = Altered("pot", Function(l) If(l = "＊＊ 節点の結果出力 ＊＊", Nothing, l)) & ".rep"
                ' Invoke goes through reflection, which wraps what the reader throws, so the inner
                ' exception is checked; Within turns a hang into a timeout.
                Within(Sub() Assert.IsType(Of EndOfStreamException)(Assert.Throws(Of Reflection.TargetInvocationException)(Sub() Invoke(New FL3LPos5, "CfileInputIVU", Fy)).InnerException))
                Dim said As List(Of String) = Answer("OK", "OK", "OK")
                Specify(0)

                ' The viscous results without the flow-kind line and the velocity marker.
                LoadSample("visc")
                Fy = Altered("visc", Function(l) If(l = "等温流" Or l = "＊＊ 速度・圧力等の出力 ＊＊", Nothing, l)) & ".rep"
                ' CfileIn1U must still finish without throwing on this file.
                Within(Sub() CfileIn1U(Fy))
                Within(Sub() Assert.IsType(Of EndOfStreamException)(Assert.Throws(Of Reflection.TargetInvocationException)(Sub() Invoke(New FL3LPos5, "CfileInput1U", 0, Fy)).InnerException))
                Specify(0)

                ' The transient results without step 2.
                LoadSample("visct")
                ' Drops the header line of step 2, so the step asked for below is never found.
                Fy = Altered("visct", Function(l) If(l.StartsWith("＜時間メッシュ番号、時間＞,2,"), Nothing, l)) & ".rep"
                Specify(0, "2")
                Assert.Equal({"入力エラー", "入力エラー", "入力エラー"}, said)
                Assert.Empty(Application.OpenForms.OfType(Of FL3LPos6)())
            End Sub)
    End Sub

    <Fact>
    Public Sub WhereTheFlowStandsStillALineEndsAtItsStart()
        Run(Sub()
                LoadSample("pot")
                ' Every five-field line starting with a number keeps that number and gets four
                ' zeros, so the flow is zero everywhere.
                Fy = Altered("pot", Function(l) If(l.Split(","c).Length = 5 AndAlso IsNumeric(l.Split(","c)(0)), l.Split(","c)(0) & ",0,0,0,0", l)) & ".rep"
                Specify(0)
                Specify(1)
                For Each view As Form In {OpenForm(Of FL3LPos6)(), OpenForm(Of FL3LPos7)()}
                    Dim xf(,) As Single = Field(view, "Xflow"), last() As Integer = Field(view, "NFmax")
                    For i As Integer = 1 To Nflow
                        ' Each line holds only its start point in both views.
                        Assert.Equal(0, last(i))
                        Assert.Equal(Xstart(i), xf(i, 0))
                    Next
                Next
            End Sub)
    End Sub
End Class
