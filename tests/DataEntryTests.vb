''' <summary>
''' Feeds FL3LDat1 the sample's structure and results files and checks the start points it leaves in
''' the shared globals, or the error it reports. EnterData fills the file boxes and the node skip,
''' picks the mode and presses the button. FL3LDat2 opens when the read succeeds and not when it
''' fails.
''' </summary>
Public Class DataEntryTests

    ''' <summary>FL3LDat1 with the files of the sample, in the given mode and node skip.</summary>
    Private Shared Sub EnterData(name As String, mode As RadioButton, skip As String, d As FL3LDat1)
        d.TextBox3.Text = Path.Combine(DataDir, name & ".dat")
        d.TextBox4.Text = Path.Combine(DataDir, name & ".rep")
        d.TextBox5.Text = skip
        ' The chosen radio button picks how start points are set; RadioButton3 is the automatic
        ' inflow choice here.
        mode.Checked = True
        d.Button1.PerformClick()
    End Sub

    <Fact>
    Public Sub AutomaticStartPoints_TakeTheInflowNodesOffTheWalls()
        Run(Sub()
                Nflow = 0
                Dim d As New FL3LDat1
                d.Show()
                EnterData("pot", d.RadioButton3, "0", d)
                Assert.NotNull(OpenForm(Of FL3LDat2)())
                Assert.Equal(9, Nflow)
                For i As Integer = 1 To Nflow
                    ' Every start point lies on the inflow face x = 0 and strictly inside y 0..2
                    ' and z 0..1, so none sits on a wall.
                    Assert.Equal(0.0F, Xstart(i))
                    Assert.InRange(Ystart(i), 0.1F, 1.9F)
                    Assert.InRange(Zstart(i), 0.1F, 0.9F)
                    Assert.Equal(Xdata(NPstart(i)), Xstart(i))
                Next

                d = New FL3LDat1
                d.Show()
                EnterData("pot", d.RadioButton2, "0", d)
                ' Index 0 is unused; this mode leaves two start points, nodes 68 and 79.
                Assert.Equal({0, 68, 79}, NPstart)

                d = New FL3LDat1
                d.Show()
                EnterData("pot", d.RadioButton3, "1", d)
                ' A node skip of 1 leaves six automatic start points.
                Assert.Equal({0, 45, 49, 75, 79, 101, 105}, NPstart)
            End Sub)
    End Sub

    <Fact>
    Public Sub AStructureFileThatCannotBeReadIsReportedAndTheGridDoesNotOpen()
        Run(Sub()
                Nflow = 0
                Dim d As New FL3LDat1
                d.Show()
                ' Answered before the click, as the error box is modal and blocks it.
                Dim said As List(Of String) = Answer("OK")
                EnterData("none", d.RadioButton3, "0", d)
                Assert.Equal({"入力エラー"}, said)
                Assert.Empty(Application.OpenForms.OfType(Of FL3LDat2)())
            End Sub)
    End Sub

    <Theory>
    <InlineData("visc")>
    <InlineData("visct")>
    Public Sub AutomaticStartPoints_ReadTheViscousResults(name As String)
        Run(Sub()
                Nflow = 0
                Dim d As New FL3LDat1
                d.Show()
                EnterData(name, d.RadioButton3, "0", d)
                Assert.Equal(1, IncVisc)
                Assert.Equal({0, 45, 49, 64, 68, 75, 79, 86, 101, 105}, NPstart)
            End Sub)
    End Sub

    <Fact>
    Public Sub AResultsFileWithoutItsMarkerIsReportedInsteadOfHangingAndTheGridDoesNotOpen()
        Run(Sub()
                Dim said As List(Of String) = Answer("OK", "OK")
                ' Each pair is a sample and the marker line that its results file loses.
                For Each marker As String() In {New String() {"pot", "＊＊ 節点の結果出力 ＊＊"}, New String() {"visc", "＊＊ 速度・圧力等の出力 ＊＊"}}
                    Dim bad As String = Altered(marker(0), Function(l) If(l = marker(1), Nothing, l))
                    DfileInput2U(bad & ".dat")
                    Fy = bad & ".rep"
                    KindFLSet = 2
                    Dim d As New FL3LDat1
                    ' Called directly, the read runs out of file; Within limits it to ten seconds,
                    ' so a loop that keeps looking fails instead of stalling.
                    Within(Sub() Assert.Throws(Of EndOfStreamException)(Sub() d.FLSetData()))

                    Nflow = 0
                    d.Show()
                    EnterData(bad, d.RadioButton3, "0", d)
                    ' Through the form the same failure is reported, and no start point is kept.
                    Assert.Equal(0, Nflow)
                Next
                Assert.Equal({"入力エラー", "入力エラー"}, said)
                Assert.Empty(Application.OpenForms.OfType(Of FL3LDat2)())
            End Sub)
    End Sub
End Class
