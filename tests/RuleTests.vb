''' <summary>
''' Checks smaller rules of the program on their own. These are locating a point in an element, the
''' recent-file list, cutting a file name at its dot, and the order in which faces are drawn.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub ElemCheckFindsAPointsElementAndLocalCoordinatesAndNoElementOutside()
        Run(Sub()
                LoadSample("pot")
                EpsL = 0.00003
                CInc = 3.0
                CRed = 0.2
                Dim ic As Integer
                Dim s, t, u As Single
                ' Element 1 spans x 0..1, y 0..2/3, z 0..1/2.
                ElemCheck(ic, 1, s, t, u, 0.75F, 0.5F, 0.125F)
                Assert.Equal(1, ic)
                ' Local coordinates run from -1 to 1 across the element: s = 2·0.75/1 - 1 = 0.5, t
                ' = 2·0.5/(2/3) - 1 = 0.5, and u = 2·0.125/0.5 - 1 = -0.5.
                Assert.Equal({0.5, 0.5, -0.5}, {Math.Round(s, 3), Math.Round(t, 3), Math.Round(u, 3)})
                ElemCheck(ic, 2, s, t, u, 0.75F, 0.5F, 0.125F)
                Assert.Equal(0, ic)
                For ie As Integer = 1 To Nelem
                    ' x = 3.2 lies past the outflow face x = 3, so no element holds it.
                    ElemCheck(ic, ie, s, t, u, 3.2F, 1.0F, 0.5F)
                    Assert.Equal(0, ic)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub UFileAddAPutsTheNewFileFirstOnceAndDropsTheSeventh()
        Run(Sub()
                DirOpen = NewDir()
                Array.Clear(UFileA, 0, UFileA.Length)
                For Each f As String In {"F", "E", "D", "C", "B", "A"}
                    UFileA(0) = f
                    UFileAddA()
                Next
                Assert.Equal({"A", "B", "C", "D", "E", "F"}, UFileA.Skip(1).ToArray())
                UFileA(0) = "C"
                UFileAddA()
                ' A name already listed moves to the front without a second copy.
                Assert.Equal({"C", "A", "B", "D", "E", "F"}, UFileA.Skip(1).ToArray())
                UFileA(0) = "C"
                UFileAddA()
                Assert.Equal({"C", "A", "B", "D", "E", "F"}, UFileA.Skip(1).ToArray())
                UFileA(0) = "G"
                UFileAddA()
                ' A new name pushes the sixth, F, off the list.
                Assert.Equal({"G", "C", "A", "B", "D", "E"}, UFileA.Skip(1).ToArray())
                Assert.Equal(UFileA.Skip(1).ToArray(), File.ReadAllLines(Path.Combine(DirOpen, "FL3LUFileA.tmp")))
            End Sub)
    End Sub

    <Fact>
    Public Sub FileNameCutsAtTheFirstDot()
        Dim name As String = ""
        FileName("/d/pot.dat", name)
        Assert.Equal("/d/pot", name)
        FileName("/d/pot", name)
        Assert.Equal("/d/pot", name)
    End Sub

    <Fact>
    Public Sub SurfSortPutsAFaceBehindAnotherBeforeIt()
        Run(Sub()
                LoadSample("pot")
                Elem3DPrep()
                ' Element 7 stands behind element 1 (y 4/3..2 against 0..2/3); face 3 is the y-min face.
                For ie As Integer = 1 To Nelem
                    ' Only elements 1 and 7 are drawn.
                    KdrawElem(ie) = If(ie = 1 Or ie = 7, 1, 0)
                Next
                Dim draw As New FL3LDraw
                draw.Show()
                ' Each drawn face is coded as 10 · element + face, so 73 is face 3 of element 7.
                Dim faces As List(Of Integer) = Enumerable.Range(1, NSdraw).Select(Function(k) 10 * KEorder(k) + KSorder(k)).ToList()
                Assert.Subset(faces.ToHashSet(), New HashSet(Of Integer)({11, 13, 71, 73}))
                ' The face behind comes first in the order.
                Assert.True(faces.IndexOf(73) < faces.IndexOf(13))
                Assert.True(faces.IndexOf(71) < faces.IndexOf(11))
            End Sub)
    End Sub
End Class
