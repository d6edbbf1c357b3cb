''' <summary>
''' Checks the FL3LPos7 animation of the pot sample by reading its private arrays through Field. A
''' kind-1 path-line specification opens the form. Answer presses OK on the end message, so the
''' blocking click can return.
''' </summary>
Public Class AnimationTests

    <Fact>
    Public Sub StartMovesThePointsAlongTheirLinesAndEndsWithItsMessage()
        Run(Sub()
                LoadSample("pot")
                PathLineTests.Specify(1)
                Dim anim As FL3LPos7 = OpenForm(Of FL3LPos7)()
                anim.TextBox4.Text = "6"
                anim.TextBox3.Text = "0.01"
                ' Answer is set up before the click, since the end message is modal and the click
                ' only returns once it is dismissed.
                Dim said As List(Of String) = Answer("OK")
                anim.Button1.PerformClick()
                Assert.Equal({"動作終了"}, said)
                Assert.True(anim.Button2.Enabled)

                Dim times(,) As Single = Field(anim, "TimeFlow"), sums(,) As Single = Field(anim, "TimeSum")
                Dim at(,) As Integer = Field(anim, "NPflow")
                For i As Integer = 1 To Nflow
                    ' Each line's first moving point has a time above zero, which shows the run
                    ' advanced.
                    Assert.True(sums(i, 1) > 0)
                    For k As Integer = 1 To 5
                        ' Each point stands at the first point of its line reached at its time.
                        Assert.True(times(i, at(i, k)) >= sums(i, k))
                        ' The guard is needed because index 0 has no earlier point to compare
                        ' with.
                        If at(i, k) > 0 Then Assert.True(times(i, at(i, k) - 1) < sums(i, k))
                    Next
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub MorePointsThanALineCanSpaceOutStartOnIt()
        Run(Sub()
                LoadSample("pot")
                PathLineTests.Specify(1)
                Dim anim As FL3LPos7 = OpenForm(Of FL3LPos7)()
                ' Sixty points, the count that the loop over k below walks through.
                anim.TextBox5.Text = "60"
                ' The first step of 開始: the moving points are spaced out along each line.
                anim.InitialSetA()
                Dim at(,) As Integer = Field(anim, "NPflow"), last() As Integer = Field(anim, "NFmax")
                For i As Integer = 1 To Nflow
                    For k As Integer = 1 To 60
                        Assert.InRange(at(i, k), 0, last(i))
                    Next
                Next
            End Sub)
    End Sub
End Class
