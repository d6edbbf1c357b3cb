''' <summary>
''' Clicks faces of the pot sample's drawing in FL3LDraw through its private handler. It then edits
''' start lines in the FL3LDraw2 grid that the pick opens. FacePoint finds a click point by passing
''' a face's eight nodes through XYCalc and averaging them.
''' </summary>
Public Class StructureDrawTests

    ''' <summary>Where face kb of element ie shows in the picture: the mean of its eight nodes.</summary>
    Private Shared Function FacePoint(ie As Integer, kb As Integer) As Point
        ' Indexed 1 to 8; index 0 is unused.
        Dim nodes(8) As Integer
        Dim x, y, xb, yb As Single
        SurfaceSet(ie, kb, nodes)
        For n As Integer = 1 To 8
            xb = Xscreen(nodes(n))
            yb = Yscreen(nodes(n))
            XYCalc(xb, yb)
            x += xb / 8
            y += yb / 8
        Next
        ' CInt rounds the mean to the nearest pixel.
        Return New Point(CInt(x), CInt(y))
    End Function

    <Fact>
    Public Sub PickingAFaceOpensItsElementAndANodeAddedThereBecomesAStartPoint()
        Run(Sub()
                LoadSample("pot")
                Elem3DPrep()
                Dim draw As New FL3LDraw
                draw.Show()
                Dim p As Point = FacePoint(10, 1)
                Invoke(draw, "PictureBox1_MouseClick", draw.PictureBox1, New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
                ' The click picks face 1 of element 10.
                Assert.Equal({10, 1}, {KmouseElem, KmouseSurf})

                Dim edit As FL3LDraw2 = OpenForm(Of FL3LDraw2)()
                ' Three start lines belong to element 10, plus one row for adding a node.
                Assert.Equal(3 + 1, edit.DataGrid1.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
                Answer("115|OK")
                edit.Button3.PerformClick()
                edit.Button1.PerformClick()
                Assert.Equal(10, Nflow)
                ' The added node becomes the tenth and last line.
                Assert.Equal(115, NPstart(10))
                Assert.Equal({Xdata(115), Ydata(115), Zdata(115)}, {Xstart(10), Ystart(10), Zstart(10)})
                Assert.Equal(1, KmouseDchange)
                Invoke(draw, "FL3LDraw_Activated", draw, EventArgs.Empty)
                ' The edit sets the change flag, and activating the drawing form again clears it.
                Assert.Equal(0, KmouseDchange)
            End Sub)
    End Sub

    <Fact>
    Public Sub ANodePastTheLastIsRefusedAndTheLinesStayInPlace()
        Run(Sub()
                LoadSample("pot")
                Elem3DPrep()
                Dim nodes As List(Of Integer) = NPstart.Skip(1).ToList()
                Dim draw As New FL3LDraw
                draw.Show()
                Dim p As Point = FacePoint(10, 1)
                Invoke(draw, "PictureBox1_MouseClick", draw.PictureBox1, New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
                Dim edit As FL3LDraw2 = OpenForm(Of FL3LDraw2)()
                ' KDset(1) gives the line number held by the first grid row.
                Dim inElement() As Integer = Field(edit, "KDset")
                ' The add row given node 9999 while a line is deleted, then set again with 115.
                edit.DataGrid1.Rows(0).Cells(1).Value = "0"
                edit.DataGrid1.Rows(3).Cells(1).Value = "1"
                edit.DataGrid1.Rows(3).Cells(2).Value = "9999"
                Dim said As List(Of String) = Answer("OK", "115|OK", "OK")
                ' 9999 is past the last node, so the edit is refused and the form stays open.
                edit.Button1.PerformClick()
                Assert.False(edit.IsDisposed)
                edit.DataGrid1.Rows(3).Cells(2).Value = "115"
                edit.Button1.PerformClick()
                ' The deleted row's line is dropped and node 115 joins at the end.
                nodes.RemoveAt(inElement(1) - 1)
                nodes.Add(115)
                Assert.Equal(nodes, NPstart.Skip(1).Take(Nflow))

                ' 節点追加 while the grid holds node 9999: nothing is added.
                Invoke(draw, "PictureBox1_MouseClick", draw.PictureBox1, New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
                edit = OpenForm(Of FL3LDraw2)()
                edit.DataGrid1.Rows(0).Cells(2).Value = "9999"
                ' With node 9999 in the grid, adding a node is refused and Nflow stays 9.
                edit.Button3.PerformClick()
                Assert.Equal(9, Nflow)
                ' Three dialogs were answered across both parts, and the first and last are data
                ' errors.
                Assert.Equal(3, said.Count)
                Assert.Equal({"データエラー", "データエラー"}, {said(0), said(2)})
            End Sub)
    End Sub
End Class
