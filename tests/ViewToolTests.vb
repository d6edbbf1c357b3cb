''' <summary>
''' Drives the viewer forms through simulated clicks, dialogs and mouse events, then checks the
''' shared global state they leave behind. The draw flags, cut flags, axis ranges and mouse
''' coordinates are that state. Each test runs its body through Run. Drawn loads the "pot" sample
''' and opens FL3LPos6 with kind 0. Cut opens the plane-cut dialog from that view and fills it in.
''' Shown reads back which elements are still drawn.
''' </summary>
Public Class ViewToolTests

    ''' <summary>The sample's path lines drawn in FL3LPos6.</summary>
    Private Shared Function Drawn() As FL3LPos6
        LoadSample("pot")
        PathLineTests.Specify(0)
        Return OpenForm(Of FL3LPos6)()
    End Function

    ''' <summary>面切断設定 of the view, filled in and closed with button.</summary>
    Private Shared Sub Cut(view As FL3LPos6, axis As Integer, position As String, side As Integer, button As Integer)
        view.Button9.PerformClick()
        Dim dialog As E3DPlaneCut = OpenForm(Of E3DPlaneCut)()
        ' Radio buttons are found by building their names from the numbers, so axis 2 checks
        ' RadioButton2 in GroupBox1 and side 4 checks RadioButton4 in GroupBox2.
        DirectCast(dialog.GroupBox1.Controls("RadioButton" & axis), RadioButton).Checked = True
        DirectCast(dialog.GroupBox2.Controls("RadioButton" & side), RadioButton).Checked = True
        dialog.TextBox1.Text = position
        ' The tests close the dialog with button 1 when they expect the cut to apply, and with
        ' button 2 when they expect nothing to change.
        DirectCast(dialog.Controls("Button" & button), Button).PerformClick()
    End Sub

    Private Shared Function Shown() As Integer()
        ' Element numbers run from 1 to Nelem, and an element counts as shown only when its
        ' KdrawElem entry is positive.
        Return Enumerable.Range(1, Nelem).Where(Function(ie) KdrawElem(ie) > 0).ToArray()
    End Function

    <Fact>
    Public Sub PlaneCutHidesTheElementsOnTheRemovedSideAndCancelChangesNothing()
        Run(Sub()
                Dim view As FL3LPos6 = Drawn()
                Cut(view, 2, "1.0", 4, 1)
                Assert.Equal({7, 8, 9, 16, 17, 18}, Shown())
                ' The activation handler is called directly by name, and the checks after it
                ' expect KE3DCut(1) to be cleared and the second axis minimum to be about 1.33.
                Invoke(view, "FL3LPos6_Activated", view, EventArgs.Empty)
                Assert.Equal(0, KE3DCut(1))
                Assert.InRange(AxisMin(2), 1.33F, 1.34F)

                ' Side 5 at the same plane keeps the complementary six elements that side 4
                ' removed.
                view.Button3.PerformClick()
                Cut(view, 2, "1.0", 5, 1)
                Assert.Equal({1, 2, 3, 10, 11, 12}, Shown())

                ' Closing with button 2 leaves both the shown set and KE3DCut(1) exactly as the
                ' previous cut left them.
                Cut(view, 1, "2.0", 4, 2)
                Assert.Equal({1, 2, 3, 10, 11, 12}, Shown())
                Assert.Equal(0, KE3DCut(1))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExplanationShowsHowTheMouseWorksAndCloses()
        Run(Sub()
                Dim view As FL3LPos6 = Drawn()
                view.Button10.PerformClick()
                Dim help As MouseShift = OpenForm(Of MouseShift)()
                Assert.Contains("Shift＋左ドラッグ", help.Label1.Text)
                help.Button1.PerformClick()
                Assert.Empty(Application.OpenForms.OfType(Of MouseShift)())
            End Sub)
    End Sub

    <Fact>
    Public Sub CopyPrintLeavesAPdfOnThePrinterQueue()
        Run(Sub()
                Dim view As FL3LPos6 = Drawn()
                Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
                ' The baseline is 0 when the folder is missing, so only a newly written PDF
                ' passes.
                Dim before As Integer = If(Directory.Exists(folder), Directory.GetFiles(folder, "*.pdf").Length, 0)
                view.Button1.PerformClick()
                Dim waited As Integer = 0
                ' The loop polls up to 60 times at 500 ms each, which waits about 30 seconds in
                ' all.
                Do While waited < 60 AndAlso Not (Directory.Exists(folder) AndAlso Directory.GetFiles(folder, "*.pdf").Length > before)
                    Threading.Thread.Sleep(500)
                    waited += 1
                Loop
                Assert.True(Directory.GetFiles(folder, "*.pdf").Length > before)
            End Sub)
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub AZoomRectangleKeepsItsPressPoint_AClickDoesNotAskToZoom_AMiddleClickDoesNotPan(kind As Integer)
        Run(Sub()
                LoadSample("pot")
                PathLineTests.Specify(kind)
                ' Single requires that exactly one viewer form is open for either kind.
                Dim view As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) TypeOf f Is FL3LPos6 Or TypeOf f Is FL3LPos7)
                Mouse(view, "Down", MouseButtons.Left, 300, 300)
                Mouse(view, "Move", MouseButtons.Left, 200, 250)
                Mouse(view, "Move", MouseButtons.Left, 250, 260)
                ' The press point (300, 300) is kept in the second slots, and the last move (250,
                ' 260) overwrites the earlier move (200, 250) in the first slots.
                Assert.Equal({250.0F, 300.0F, 260.0F, 300.0F}, {Xmouse(1), Xmouse(2), Ymouse(1), Ymouse(2)})

                ' The list collects any question shown, and a press and release at one point must
                ' leave it empty.
                Dim said As List(Of String) = Answer("No")
                Mouse(view, "Down", MouseButtons.Left, 300, 300)
                Mouse(view, "Up", MouseButtons.Left, 300, 300)
                Assert.Empty(said)

                Mouse(view, "Down", MouseButtons.Middle, 300, 300)
                Mouse(view, "Up", MouseButtons.Middle, 302, 302)
                Assert.Equal(0.0F, Field(view, "Xmove"))
            End Sub)
    End Sub
End Class
