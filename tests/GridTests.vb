''' <summary>
''' Edits FL3LDat2's grid of start lines on the pot sample and checks what its buttons leave in the
''' shared arrays. Button6 adds a node asked for in an input box, Button4 pastes from the clipboard
''' and Button5 cancels. Button1 stores the lines and returns to FL3LDat1.
''' </summary>
Public Class GridTests

    <Fact>
    Public Sub SetStoresEditedCellsDeletedRowsAndAddedNodes()
        Run(Sub()
                LoadSample("pot")
                Dim grid As New FL3LDat2
                grid.Show()
                Dim node3 As Integer = NPstart(3)
                ' Column 1 holds the colour: 5 becomes KFcolor(1), and -1 on the second row
                ' deletes that line.
                grid.DataGrid1.Rows(0).Cells(1).Value = "5"
                grid.DataGrid1.Rows(1).Cells(1).Value = "-1"
                Invoke(grid, "DataGrid1_MouseUp", grid.DataGrid1, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                ' Types 12 into the input box and presses OK; the new line lands last, so nine
                ' lines remain after one was deleted.
                Answer("12|OK")
                grid.Button6.PerformClick()
                grid.Button1.PerformClick()

                Assert.NotNull(OpenForm(Of FL3LDat1)())
                Assert.Equal(9, Nflow)
                Assert.Equal(5, KFcolor(1))
                ' The lines after the deleted one each move up by one.
                Assert.Equal(node3, NPstart(2))
                Assert.Equal(12, NPstart(9))
                Assert.Equal({Xdata(12), Ydata(12), Zdata(12)}, {Xstart(9), Ystart(9), Zstart(9)})
            End Sub)
    End Sub

    <Fact>
    Public Sub PasteFillsTheCellsFromTheCurrentOneAndCancelPutsThemBack()
        Run(Sub()
                LoadSample("pot")
                Dim grid As New FL3LDat2
                grid.Show()
                Dim y1 As Single = Ystart(1)
                grid.DataGrid1.CurrentCell = grid.DataGrid1.Item(3, 0)
                Clipboard.SetText("1.5" & vbTab & "0.25" & vbCrLf & "2.5" & vbCrLf)
                grid.Button4.PerformClick()
                Assert.Equal({1.5F, 0.25F, 2.5F}, {Xstart(1), Ystart(1), Xstart(2)})
                Assert.Equal("2.5", Trim(grid.DataGrid1.Item(3, 1).Value))

                grid.Button5.PerformClick()
                ' Cancel restores the earlier values, with X back to 0 on the inflow face.
                Assert.Equal({0.0F, y1, 0.0F}, {Xstart(1), Ystart(1), Xstart(2)})
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelAfterANodeWasAddedPutsThePastedCellsBackAndKeepsTheNewLine()
        Run(Sub()
                LoadSample("pot")
                Dim grid As New FL3LDat2
                grid.Show()
                grid.DataGrid1.CurrentCell = grid.DataGrid1.Item(3, 0)
                Clipboard.SetText("1.5")
                grid.Button4.PerformClick()
                Answer("12|OK")
                grid.Button6.PerformClick()
                grid.Button5.PerformClick()
                Assert.Equal(10, Nflow)
                ' The pasted X is undone, while the added line, tenth of ten, stays.
                Assert.Equal({0.0F, 12}, {Xstart(1), NPstart(10)})
            End Sub)
    End Sub

    <Fact>
    Public Sub PasteAfterLinesWereDeletedGoesToTheChosenLine()
        Run(Sub()
                LoadSample("pot")
                Dim nodes() As Integer = NPstart.Clone()
                Dim grid As New FL3LDat2
                grid.Show()
                grid.DataGrid1.Rows(0).Cells(1).Value = "0"
                grid.DataGrid1.CurrentCell = grid.DataGrid1.Item(3, 3)
                Clipboard.SetText("1.5")
                grid.Button4.PerformClick()
                Assert.Equal({8, nodes(4)}, {Nflow, NPstart(3)})
                Assert.Equal(1.5F, Xstart(3))
                grid.Button5.PerformClick()
                Assert.Equal(nodes.Skip(2).ToArray(), NPstart.Skip(1).ToArray())
                Assert.Equal(0.0F, Xstart(3))

                ' Near the bottom, with more lines deleted above than are left below.
                For n As Integer = 0 To 4
                    grid.DataGrid1.Rows(n).Cells(1).Value = "0"
                Next
                grid.DataGrid1.CurrentCell = grid.DataGrid1.Item(3, 7)
                grid.Button4.PerformClick()
                Assert.Equal({3, nodes(9)}, {Nflow, NPstart(3)})
                Assert.Equal(1.5F, Xstart(3))

                ' Every line deleted after the paste, then a node added: the paste is no longer undone.
                For n As Integer = 0 To 2
                    grid.DataGrid1.Rows(n).Cells(1).Value = "0"
                Next
                Invoke(grid, "DataGrid1_MouseUp", grid.DataGrid1, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                Answer("12|OK")
                grid.Button6.PerformClick()
                grid.Button5.PerformClick()
                Assert.Equal({0, 12}, NPstart)
            End Sub)
    End Sub
End Class
