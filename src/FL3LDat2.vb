' Lets the user edit the start of each flow line (its colour number from 1 to 10, start node and
' X, Y, Z start coordinates) in a grid, and writes the edits back into the shared arrays KFcolor,
' NPstart, Xstart, Ystart and Zstart, indexed from 1 to Nflow. LDatDisp builds a string table,
' Dtx, from those arrays and binds it to the grid, so grid row r shows line r + 1. LDatStore reads
' Dtx back, takes the coordinates from the node when a node number is given, and deletes lines
' whose colour is 0 or less. Paste, add and the return button store pending grid edits before they
' rebuild the grid or leave the form. A paste keeps a snapshot in DataBuf, which the cancel button
' restores.
Option Explicit On

Imports System.Data.OleDb
Imports Microsoft.VisualBasic


Public Class FL3LDat2
    ''' <summary>
    ''' Snapshot of grid columns 1 to 5 taken just before a paste, indexed (column, grid row); it is
    ''' Nothing when there is nothing to undo.
    ''' </summary>
    Private DataBuf(,) As String
    ''' <summary>
    ''' Inum and Jnum are the grid row and column of the cell that was current when the last paste
    ''' began; they put the cursor and scroll position back after a redisplay.
    ''' </summary>
    Private Inum As Integer
    Private Jnum As Integer
    ''' <summary>
    ''' Set to 1 by any key or mouse release in the grid; while it is above 0, the grid is stored
    ''' before the form returns or adds a line.
    ''' </summary>
    Private Kchange As Integer
    ''' <summary>
    ''' Table bound to the grid; the grid writes edits into it, and LDatStore reads them from here.
    ''' </summary>
    Dim Dtx As New DataTable

    Private Sub CancelTreat()
        Dim n As Integer, m As Integer
        ' Nothing to undo until a paste has filled DataBuf. Lines added after the paste are not in
        ' it and stay as they are.
        If DataBuf Is Nothing Then Exit Sub
        ' DataBuf column m of grid row n - 1 goes back to line n; the cells hold Str output such
        ' as " 3", which Val reads back as 3.
        For n = 1 To UBound(DataBuf, 2) + 1
            m = n - 1
            KFcolor(n) = Val(DataBuf(1, m))
            NPstart(n) = Val(DataBuf(2, m))
            Xstart(n) = Val(DataBuf(3, m))
            Ystart(n) = Val(DataBuf(4, m))
            Zstart(n) = Val(DataBuf(5, m))
        Next n
        LDatDisp()
        ' Puts the cursor back on the cell that was current when the paste began.
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)
    End Sub

    ''' <summary>
    ''' Appends one flow line starting at node npb; the caller checks that npb is from 1 to Npoint.
    ''' </summary>
    Private Sub LDatAdd(ByVal npb As Integer)
        Dim n As Integer, ncolor As Integer, nendp As Integer
        '-------------------------------------------
        Dim KFcolorT(Nflow) As Integer
        Dim NPstartT(Nflow) As Integer
        Dim XstartT(Nflow) As Single
        Dim YstartT(Nflow) As Single
        Dim ZstartT(Nflow) As Single

        ' ReDim without Preserve clears the arrays, so the old lines are copied out first and
        ' copied back after the resize.
        For n = 1 To Nflow
            KFcolorT(n) = KFcolor(n)
            NPstartT(n) = NPstart(n)
            XstartT(n) = Xstart(n)
            YstartT(n) = Ystart(n)
            ZstartT(n) = Zstart(n)
        Next n

        nendp = Nflow + 1
        ReDim KFcolor(nendp)
        ReDim NPstart(nendp)
        ReDim Xstart(nendp)
        ReDim Ystart(nendp)
        ReDim Zstart(nendp)
        For n = 1 To Nflow
            KFcolor(n) = KFcolorT(n)
            NPstart(n) = NPstartT(n)
            Xstart(n) = XstartT(n)
            Ystart(n) = YstartT(n)
            Zstart(n) = ZstartT(n)
        Next n
        '---------------------------------------
        ncolor = KFcolor(Nflow) + 1
        ' The new line takes the colour after the last line's and wraps after 10: a last colour of
        ' 3 gives 4, and a last colour of 10 gives 1.
        If ncolor > 10 Then ncolor = 1
        KFcolor(nendp) = ncolor
        NPstart(nendp) = npb
        ' Start coordinates are copied from the node, the same rule LDatStore applies to lines
        ' that have a node number.
        Xstart(nendp) = Xdata(npb)
        Ystart(nendp) = Ydata(npb)
        Zstart(nendp) = Zdata(npb)

        ' Nflow and Nflowb are set equal after every resize, here and in LDatStore.
        Nflow = nendp
        Nflowb = nendp
    End Sub

    Private Sub LDatDisp()
        Dim dtt As New DataTable()
        dtt.MinimumCapacity = Nflow
        dtt.Columns.Add("流跡線", GetType(String))
        dtt.Columns.Add("色番号", GetType(String))
        dtt.Columns.Add("節点番号", GetType(String))
        dtt.Columns.Add("Ｘ座標", GetType(String))
        dtt.Columns.Add("Ｙ座標", GetType(String))
        dtt.Columns.Add("Ｚ座標", GetType(String))


        Dim dr As DataRow
        Dim n As Integer, ncolor As Integer
        For n = 1 To Nflow
            dr = dtt.NewRow()
            ' Column 0 shows the line number n, counted from 1, while the grid row is n - 1.
            dr.Item(0) = Str(n)
            ncolor = KFcolor(n)
            ' Only the shown colour is kept within 1 to 10; the array value is left as it is.
            If ncolor < 1 Then
                ncolor = 1
            ElseIf ncolor > 10 Then
                ncolor = 10
            End If

            dr.Item(1) = Str(ncolor)
            dr.Item(2) = Str(NPstart(n))
            dr.Item(3) = Str(Xstart(n))
            dr.Item(4) = Str(Ystart(n))
            dr.Item(5) = Str(Zstart(n))

            dtt.Rows.Add(dr)
        Next n
        '-------------------------------------------------

        Dtx = dtt

        ' Mono's grid fails to size columns while it binds, so they are sized right after.
        DataGrid1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        DataGrid1.DataSource = Dtx
        DataGrid1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ' Lines deleted since the paste can leave the remembered row past the last one.
        If Inum >= DataGrid1.RowCount Then Inum = DataGrid1.RowCount - 1
        DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub

    Private Sub LDatStore(ByRef kh As Integer)
        Dim n As Integer, ntr As Integer, ncount As Integer
        ncount = 0
        For n = 1 To Nflow
            ntr = n - 1
            KFcolor(n) = Val(Dtx.Rows(ntr).Item(1))
            NPstart(n) = Val(Dtx.Rows(ntr).Item(2))
            Xstart(n) = Val(Dtx.Rows(ntr).Item(3))
            Ystart(n) = Val(Dtx.Rows(ntr).Item(4))
            Zstart(n) = Val(Dtx.Rows(ntr).Item(5))
            If KFcolor(n) > 0 Then
                ncount = ncount + 1
                ' A node number past Npoint stops the store with kh = -1; the lines up to this one
                ' are already overwritten, the rest are not, and nothing is deleted.
                If NPstart(n) > Npoint Then
                    MsgBox("節点番号が節点数" & Str(Npoint) & "を超えています！", , "データエラー")
                    kh = -1
                    Exit Sub
                ElseIf NPstart(n) > 0 Then
                    Xstart(n) = Xdata(NPstart(n))
                    Ystart(n) = Ydata(NPstart(n))
                    Zstart(n) = Zdata(NPstart(n))
                End If
            End If
        Next n
        If ncount < Nflow Then
            Dim KFcolorT(Nflow) As Integer
            Dim NPstartT(Nflow) As Integer
            Dim XstartT(Nflow) As Single
            Dim YstartT(Nflow) As Single
            Dim ZstartT(Nflow) As Single

            For n = 1 To Nflow
                KFcolorT(n) = KFcolor(n)
                NPstartT(n) = NPstart(n)
                XstartT(n) = Xstart(n)
                YstartT(n) = Ystart(n)
                ZstartT(n) = Zstart(n)
            Next n

            ReDim KFcolor(ncount)
            ReDim NPstart(ncount)
            ReDim Xstart(ncount)
            ReDim Ystart(ncount)
            ReDim Zstart(ncount)
            ncount = 0
            For n = 1 To Nflow
                If KFcolorT(n) > 0 Then
                    ncount = ncount + 1
                    KFcolor(ncount) = KFcolorT(n)
                    NPstart(ncount) = NPstartT(n)
                    Xstart(ncount) = XstartT(n)
                    Ystart(ncount) = YstartT(n)
                    Zstart(ncount) = ZstartT(n)
                End If
            Next n
            Nflow = ncount
            Nflowb = ncount
            ' The lines have moved, so a paste made before can no longer be undone line by line.
            DataBuf = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Pastes clipboard text rightwards and downwards from the current cell, writing straight into
    ''' the arrays, then redisplays.
    ''' </summary>
    Private Sub PasteTreat()
        Dim DataRows() As Char
        Dim DataColumns() As Char
        Dim m As Integer, n As Integer, k As Integer, kt As Integer, ita As Integer
        Dim ir As Integer, ic As Integer, nt As Integer, mt As Integer, nz As Integer
        Dim kh As Integer
        Dim rowdata() As String
        Dim splitrow() As String
        Const splchar1 As Char = Chr(&HD)
        Const splchar2 As Char = Chr(&H9)
        Const splchar3 As Char = ","c
        DataRows = New Char() {splchar1}
        DataColumns = New Char() {splchar2, splchar3}

        If Not Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
            MsgBox("クリップボードのデータ形式が違います！", , "データエラー")
            Exit Sub
        End If

        ' Line feeds are dropped and rows are split on carriage returns, so both CR LF and bare CR
        ' endings work; cells are split on tab or comma.
        rowdata = Clipboard.GetText.Replace(vbLf, "").Split(DataRows)
        nt = rowdata.Length
        ' Text ending in a newline leaves an empty last piece, which is not counted as a row.
        If rowdata(nt - 1) = "" Then nt = nt - 1

        ic = DataGrid1.CurrentCell.ColumnIndex
        ir = DataGrid1.CurrentCell.RowIndex
        ' Lines above the current row that the store below deletes (colour 0 or less) move it up.
        For n = 0 To Math.Min(ir, Nflow) - 1
            If Val(Dtx.Rows(n).Item(1)) <= 0 Then ir = ir - 1
        Next n
        Inum = ir
        Jnum = ic
        ' Grid edits are stored first so they are not lost when the grid is rebuilt from the
        ' arrays below; the grid is rebuilt at once, so that the snapshot holds the stored lines.
        Call LDatStore(kh)
        If kh < 0 Then Exit Sub
        LDatDisp()
        ' kt is the last grid row; the snapshot holds columns 1 to 5 of rows 0 to kt.
        kt = Nflow - 1
        ita = 5

        ReDim DataBuf(ita, kt)
        For n = 0 To kt
            For m = 1 To ita
                DataBuf(m, n) = DataGrid1.Item(m, n).Value    ''*** ２次元データに変更 ***
            Next m
        Next n

        For k = 0 To nt - 1
            nz = ir + k
            ' Rows past the last line are dropped, so a paste never adds lines.
            If nz > kt Then Exit For
            ' kh now holds the 1-based line number of the target row.
            kh = nz + 1
            splitrow = rowdata(k).Split(DataColumns)
            mt = splitrow.Length - 1

            For m = 0 To mt
                ' Pasted cell m goes to grid column Jnum + m, and column 0 and columns past 5 are
                ' skipped. Example: from column 2, the text "12<tab>1.5" sets node 12 and X 1.5. A
                ' pasted node number leaves the coordinates unchanged until the next store.
                ic = Jnum + m
                Select Case ic
                    Case 1
                        KFcolor(kh) = Val(splitrow(m))
                    Case 2
                        NPstart(kh) = Val(splitrow(m))
                    Case 3
                        Xstart(kh) = Val(splitrow(m))
                    Case 4
                        Ystart(kh) = Val(splitrow(m))
                    Case 5
                        Zstart(kh) = Val(splitrow(m))
                End Select
            Next m
        Next k
        LDatDisp()
        DataGrid1.CurrentCell = DataGrid1.Item(Jnum, Inum)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kh As Integer
        ' Grid edits are stored only if the grid was touched; a node number past Npoint keeps the
        ' form open.
        If Kchange > 0 Then
            LDatStore(kh)
            If kh < 0 Then Exit Sub
        End If
        Dim FrmObj As FL3LDat1 = New FL3LDat1
        FrmObj.Show()
        Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Leaves without storing, so typed grid edits are lost, though values already pasted stay
        ' in the arrays.
        Dim FrmObj As FL3LDat1 = New FL3LDat1
        FrmObj.Show()
        Close()
    End Sub

    Private Sub FL3LDat2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LDatDisp()
    End Sub

    Private Sub DataGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        ' Ctrl+V pastes; every key, whether it pastes or not, marks the data as changed.
        If (e.Modifiers And Keys.Control) = Keys.Control Then
            If e.KeyCode = Keys.V Then
                Call PasteTreat()
            End If
        End If
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub DataGrid1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1
        Kchange = 1
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Copies the selected grid cells to the clipboard in the grid's own format.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Call PasteTreat()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Call CancelTreat()
    End Sub

    ''' <summary>
    ''' Asks for a node number and, after storing any pending grid edits, appends a new line that
    ''' starts at that node.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim msg As String, valstr As String
        Dim nendp As Single
        Dim kh As Single
        msg = "節点番号を入力してください。"
        Try
            valstr = InputBox(msg)
            ' An empty entry, including Cancel, ends without change; text that Val cannot read
            ' gives 0 and fails the range check.
            If valstr = "" Then Exit Sub
            nendp = Val(valstr)
        Catch
            Exit Sub
        End Try
        ' Only node numbers from 1 to Npoint are accepted; a fractional entry is converted to
        ' Integer when it is passed to LDatAdd.
        If nendp <= 0 Or nendp > Npoint Then
            MsgBox("節点番号が間違っています！", , "入力エラー")
            Exit Sub
        Else
            If Kchange > 0 Then
                LDatStore(kh)
                If kh < 0 Then Exit Sub
            End If
            Call LDatAdd(nendp)
            Call LDatDisp()
            KdataChange = 1
            Kchange = 1
        End If

    End Sub
End Class
