Public Class GridTests

    <Fact>
    Public Sub SetStoresEditedCellsDeletedRowsAndAddedNodes()
        Run(Sub()
                LoadSample("pot")
                Dim grid As New FL3LDat2
                grid.Show()
                Dim node3 As Integer = NPstart(3)
                grid.DataGrid1.Rows(0).Cells(1).Value = "5"
                grid.DataGrid1.Rows(1).Cells(1).Value = "-1"
                Invoke(grid, "DataGrid1_MouseUp", grid.DataGrid1, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                Answer("12|OK")
                grid.Button6.PerformClick()
                grid.Button1.PerformClick()

                Assert.NotNull(OpenForm(Of FL3LDat1)())
                Assert.Equal(9, Nflow)
                Assert.Equal(5, KFcolor(1))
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
                Assert.Equal({0.0F, y1, 0.0F}, {Xstart(1), Ystart(1), Xstart(2)})
            End Sub)
    End Sub
End Class
