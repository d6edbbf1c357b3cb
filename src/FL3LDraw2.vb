''' <summary>
''' Lets the user edit the start-point records of the flow lines. These records are held in the
''' shared parallel arrays KFcolor, NPstart, Xstart, Ystart and Zstart, indexed 1 to Nflow. On load,
''' LsetCheck picks the records whose start point ElemCheck accepts for KmouseElem, and LDatDisp
''' shows them in DataGrid1 with one blank row for adding a record. OK writes the grid back through
''' LDatStore and closes unless a node number is out of range. The add-node button stores the grid
''' first, appends a record at the chosen node with LDatAdd, then reselects and redraws, because
''' every rebuild shifts the indices that KDset holds.
''' </summary>
Public Class FL3LDraw2
    ''' <summary>
    ''' Number of records shown in the grid, set by LsetCheck; it is also the row index of the blank
    ''' add row in Dtx.
    ''' </summary>
    Dim Ndata As Integer
    ''' <summary>
    ''' 1-based map from grid row to record index: grid row j shows record KDset(j+1); it is only
    ''' read when Ndata &gt; 0.
    ''' </summary>
    Dim KDset As Integer()
    ''' <summary>
    ''' Table bound to the grid; LDatStore reads it by row and column position, so its column order
    ''' must match LDatDisp.
    ''' </summary>
    Dim Dtx As New DataTable

    Private Sub LDatAdd(ByVal npb As Integer)
        Dim i, kcolor As Integer
        ' Copies of the five arrays are needed because ReDim without Preserve clears them.
        Dim KFtemp(Nflow), NPtemp(Nflow) As Integer
        Dim Xtemp(Nflow), Ytemp(Nflow), Ztemp(Nflow) As Single
        For i = 1 To Nflow
            KFtemp(i) = KFcolor(i)
            NPtemp(i) = NPstart(i)
            Xtemp(i) = Xstart(i)
            Ytemp(i) = Ystart(i)
            Ztemp(i) = Zstart(i)
        Next i
        Dim Nh As Integer
        Nh = Nflow + 1
        ReDim KFcolor(Nh), NPstart(Nh)
        ReDim Xstart(Nh), Ystart(Nh), Zstart(Nh)
        For i = 1 To Nflow
            KFcolor(i) = KFtemp(i)
            NPstart(i) = NPtemp(i)
            Xstart(i) = Xtemp(i)
            Ystart(i) = Ytemp(i)
            Zstart(i) = Ztemp(i)
        Next i
        ' The new record takes the colour after the last record's, wrapping past 10 to 1: after 4
        ' comes 5, after 10 comes 1.
        kcolor = KFcolor(Nflow) + 1
        If kcolor > 10 Then kcolor = 1
        KFcolor(Nh) = kcolor
        NPstart(Nh) = npb
        ' The coordinates come from the node data, so the caller must have checked npb against 1
        ' to Npoint.
        Xstart(Nh) = Xdata(npb)
        Ystart(Nh) = Ydata(npb)
        Zstart(Nh) = Zdata(npb)
        Nflow = Nh
        Nflowb = Nh
    End Sub

    Private Sub LDatDisp()
        Dim Dt As New DataTable
        ' One row per selected record plus the add row.
        Dt.MinimumCapacity = Ndata + 1
        Dt.Columns.Add("流跡線", GetType(String))
        Dt.Columns.Add("色番号", GetType(String))
        Dt.Columns.Add("節点番号", GetType(String))
        Dim cx, cy, cz As String
        cx = "Ｘ座標"
        cy = "Ｙ座標"
        cz = "Z座標"
        Dt.Columns.Add(cx, GetType(String))
        Dt.Columns.Add(cy, GetType(String))
        Dt.Columns.Add(cz, GetType(String))
        If Ndata > 0 Then
            Dim i, lb, kcolor As Integer
            For i = 1 To Ndata
                Dim drx As DataRow = Dt.NewRow()
                lb = KDset(i)
                ' Str puts a leading space on positive numbers; Val in LDatStore reads it back
                ' unchanged.
                drx(0) = Str(lb)
                kcolor = KFcolor(lb)
                ' The colour is clamped to 1 to 10 only for display, but on OK the clamped value
                ' is what gets written back.
                If kcolor < 1 Then
                    kcolor = 1
                ElseIf kcolor > 10 Then
                    kcolor = 10
                End If
                drx(1) = Str(kcolor)
                drx(2) = Str(NPstart(lb))
                drx(3) = Str(Xstart(lb))
                drx(4) = Str(Ystart(lb))
                drx(5) = Str(Zstart(lb))
                Dt.Rows.Add(drx)
            Next i
        End If
        ' The add row is labelled with the index a new record would get; leaving its colour at 0
        ' means nothing is added.
        Dim drz As DataRow = Dt.NewRow()
        Dim kd As Integer
        kd = Nflow + 1
        drz(0) = Str(kd)
        drz(1) = Str(0)
        drz(2) = Str(0)
        drz(3) = Str(0)
        drz(4) = Str(0)
        drz(5) = Str(0)
        Dt.Rows.Add(drz)
        Dtx = Dt
        ' Mono's grid fails to size columns while it binds, so they are sized right after.
        DataGrid1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        DataGrid1.DataSource = Dtx
        DataGrid1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    ''' <summary>
    ''' Copies grid edits back into the global flow arrays. Grid rows 0 to Ndata-1 map to flow
    ''' indices KDset(1..Ndata), and row Ndata is the blank add row. A colour of 0 or less marks a
    ''' line for deletion. Sets kh to -1 on a bad node number, and returns at once with the lines
    ''' not compacted.
    ''' </summary>
    Private Sub LDatStore(ByRef kh As Integer)
        Dim j, kdata, kcolor, Nh As Integer
        If Ndata > 0 Then
            For i = 1 To Ndata
                j = i - 1
                kdata = KDset(i)
                ' Val turns non-numeric text into 0, so a cleared colour cell also marks the
                ' record for deletion.
                KFcolor(kdata) = Val(Dtx.Rows(j)(1))
                NPstart(kdata) = Val(Dtx.Rows(j)(2))
                Xstart(kdata) = Val(Dtx.Rows(j)(3))
                Ystart(kdata) = Val(Dtx.Rows(j)(4))
                Zstart(kdata) = Val(Dtx.Rows(j)(5))
                ' Only kept records are checked. A node number from 1 to Npoint overwrites the
                ' typed coordinates from the node, while 0 or less keeps them.
                If KFcolor(kdata) > 0 Then
                    If NPstart(kdata) > Npoint Then
                        MsgBox("節点番号が節点数" & Str(Npoint) & "を超えています！", MsgBoxStyle.OkOnly, "データエラー")
                        kh = -1
                        ' Rows before this one have already been written back.
                        Exit Sub
                    ElseIf NPstart(kdata) > 0 Then
                        Xstart(kdata) = Xdata(NPstart(kdata))
                        Ystart(kdata) = Ydata(NPstart(kdata))
                        Zstart(kdata) = Zdata(NPstart(kdata))
                    End If
                End If
            Next i
        End If
        ' The add row sits at index Ndata, after the selected rows.
        kcolor = Val(Dtx.Rows(Ndata)(1))
        If kcolor > 0 Then
            Dim KFtemp(Nflow), NPtemp(Nflow) As Integer
            Dim Xtemp(Nflow), Ytemp(Nflow), Ztemp(Nflow) As Single
            For i = 1 To Nflow
                KFtemp(i) = KFcolor(i)
                NPtemp(i) = NPstart(i)
                Xtemp(i) = Xstart(i)
                Ytemp(i) = Ystart(i)
                Ztemp(i) = Zstart(i)
            Next i
            Nh = Nflow + 1
            ReDim KFcolor(Nh), NPstart(Nh)
            ReDim Xstart(Nh), Ystart(Nh), Zstart(Nh)
            ' Deleted records are dropped while copying, and the arrays keep one spare slot for
            ' the new record. Example: with Nflow = 5, records 2 and 4 coloured 0 and colour 3 in
            ' the add row, records 1, 3 and 5 move to 1 to 3, the new one goes to 4, and Nflow
            ' becomes 4.
            Nh = 0
            For i = 1 To Nflow
                If KFtemp(i) > 0 Then
                    Nh = Nh + 1
                    KFcolor(Nh) = KFtemp(i)
                    NPstart(Nh) = NPtemp(i)
                    Xstart(Nh) = Xtemp(i)
                    Ystart(Nh) = Ytemp(i)
                    Zstart(Nh) = Ztemp(i)
                End If
            Next i
            Nh = Nh + 1
            ' The colour is capped at 10 but not raised, since it is already above 0 here.
            If kcolor > 10 Then kcolor = 10
            KFcolor(Nh) = kcolor
            NPstart(Nh) = Val(Dtx.Rows(Ndata)(2))
            Xstart(Nh) = Val(Dtx.Rows(Ndata)(3))
            Ystart(Nh) = Val(Dtx.Rows(Ndata)(4))
            Zstart(Nh) = Val(Dtx.Rows(Ndata)(5))
            If NPstart(Nh) > Npoint Then
                MsgBox("節点番号が節点数" & Str(Npoint) & "を超えています！", MsgBoxStyle.OkOnly, "データエラー")
                ' The lines go back as they were before the compaction, so that KDset and Nflow
                ' still fit them when Set is pressed again.
                KFcolor = KFtemp : NPstart = NPtemp : Xstart = Xtemp : Ystart = Ytemp : Zstart = Ztemp
                kh = -1
                Exit Sub
            ElseIf NPstart(Nh) > 0 Then
                Xstart(Nh) = Xdata(NPstart(Nh))
                Ystart(Nh) = Ydata(NPstart(Nh))
                Zstart(Nh) = Zdata(NPstart(Nh))
            End If
            Nflow = Nh
            Nflowb = Nh
        End If

        ' This pass deletes records coloured 0 or less when nothing was added; after an add every
        ' record is positive, so Nh equals Nflow and the pass is skipped.
        Nh = 0
        For i = 1 To Nflow
            If KFcolor(i) > 0 Then Nh = Nh + 1
        Next i
        If Nh < Nflow Then
            Dim KFtemp(Nflow), NPtemp(Nflow) As Integer
            Dim Xtemp(Nflow), Ytemp(Nflow), Ztemp(Nflow) As Single
            For i = 1 To Nflow
                KFtemp(i) = KFcolor(i)
                NPtemp(i) = NPstart(i)
                Xtemp(i) = Xstart(i)
                Ytemp(i) = Ystart(i)
                Ztemp(i) = Zstart(i)
            Next i
            ' If every record was deleted, Nh is 0 and Nflow becomes 0.
            ReDim KFcolor(Nh), NPstart(Nh)
            ReDim Xstart(Nh), Ystart(Nh), Zstart(Nh)
            Nh = 0
            For i = 1 To Nflow
                If KFtemp(i) > 0 Then
                    Nh = Nh + 1
                    KFcolor(Nh) = KFtemp(i)
                    NPstart(Nh) = NPtemp(i)
                    Xstart(Nh) = Xtemp(i)
                    Ystart(Nh) = Ytemp(i)
                    Zstart(Nh) = Ztemp(i)
                End If
            Next i
            Nflow = Nh
            Nflowb = Nh
        End If

    End Sub

    Private Sub LsetCheck()
        Dim i, icshin, mbeCh As Integer
        Dim rxm, rym, rzm, rxh, ryh, rzh As Single
        ' Flags, by record index, for the records that pass the check.
        Dim kset(Nflow) As Integer

        icshin = 0
        If Nflow > 0 Then
            For i = 1 To Nflow
                rxh = Xstart(i)
                ryh = Ystart(i)
                rzh = Zstart(i)
                ' A record is selected when ElemCheck returns mbeCh > 0 for its start point and
                ' KmouseElem.
                Call ElemCheck(mbeCh, KmouseElem, rxm, rym, rzm, rxh, ryh, rzh)
                If mbeCh > 0 Then
                    kset(i) = 1
                    icshin = icshin + 1
                End If
            Next i
        End If
        Ndata = icshin
        If Ndata > 0 Then
            ' A second pass fills KDset in ascending record order, sized to the count from the
            ' first pass.
            ReDim KDset(Ndata)
            icshin = 0
            For i = 1 To Nflow
                If kset(i) > 0 Then
                    icshin = icshin + 1
                    KDset(icshin) = i
                End If
            Next i
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kh As Integer
        Call LDatStore(kh)
        ' This flag is set even when the store fails; the form then stays open so the node number
        ' can be corrected.
        KmouseDchange = 1
        If kh >= 0 Then Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FL3LDraw2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LsetCheck()
        Call LDatDisp()
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        ' Any mouse release on the grid marks the data as changed.
        KdataChange = 1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim sx, sh As String
        Dim mb, kh As Single
        sx = "節点番号を入力してください。"
        Try
            sh = InputBox(sx)
            ' An empty entry or Cancel returns without any change.
            If sh = "" Then Exit Sub
            mb = Val(sh)
        Catch
            Exit Sub
        End Try
        ' The node is checked against the node count before anything is stored.
        If mb <= 0 Or mb > Npoint Then
            MsgBox("節点番号が間違っています！", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End If
        kh = 0
        ' Grid edits are stored first, since LDatAdd copies the current arrays and the grid is
        ' rebuilt afterwards; on a bad node number the add is abandoned.
        Call LDatStore(kh)
        If kh < 0 Then Exit Sub
        Call LDatAdd(mb)
        ' Indices have shifted, so the selection and the grid are rebuilt from the new arrays.
        Call LsetCheck()
        Call LDatDisp()
        KdataChange = 1
    End Sub

End Class
