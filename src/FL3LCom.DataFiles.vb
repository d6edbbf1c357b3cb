' Loads a structure (mesh) file into the module's shared counts and arrays, loads a flow-line
' settings file that names a structure file and lists flow-line start points, and writes that
' settings file back. DfileInputU reads its own header and title, then calls DfileInput2U on the
' named structure file before reading anything else, so the mesh counts are set before the
' flow-line rows are read. A failure there is rethrown, and the rows are never read. DfileOutU
' writes lines in the order DfileInputU reads them. Each data line is split on commas, with a
' label or row number in field 0 and values from field 1 on.
Imports System.IO

Partial Module FL3LCom

#Region "構造データファイルの読み込み/複数同時入力"
    ''' <summary>
    ''' Reads the structure file. Its header must name Flow3DLiq, and only hexahedral elements
    ''' (KindElem 0) are accepted. A rejected file shows a message and throws, so that the caller's
    ''' Catch stops the load. The mesh arrays then keep their earlier contents.
    ''' </summary>
    Public Sub DfileInput2U(ByVal fxx As String)

        Dim i, ie, jk, mm, kk, k As Integer
        Dim aa As String
        Dim list() As String
        Dim frid As StreamReader

        ' StreamReader(path) decodes UTF-8 by default, unless a byte-order mark names another
        ' encoding.
        frid = New StreamReader(fxx)

        ' The first line must hold the fixed label in field 0 and the program name in field 1; a
        ' first line with no comma makes list(1) throw, which also ends the load.
        list = frid.ReadLine().Split(",")
        If list(0) <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", MsgBoxStyle.OkOnly, "データエラー")
            frid.Close()
            Throw New IO.InvalidDataException(fxx)
        End If
        If list(1) <> "Flow3DLiq" Then
            MsgBox("データファイルが違います！", MsgBoxStyle.OkOnly, "データエラー")
            frid.Close()
            Throw New IO.InvalidDataException(fxx)
        End If

        ' Field 1 of the second line is the element kind; the third line is taken whole as the
        ' title, commas included.
        list = frid.ReadLine().Split(",")
        KindElem = CInt(list(1))
        Title = frid.ReadLine()

        ' mm is the node count per element, 20 for the quadratic hexahedron, matching the twenty
        ' shape functions in ShapeFuncS; it sets NNelem's second bound and how many node fields
        ' each element row supplies.
        If KindElem = 0 Then
            mm = 20
        Else
            MsgBox("六面体要素以外は使用できません！", MsgBoxStyle.OkOnly, "データエラー")
            ' The mesh kept from before is of hexahedra, the only kind ever accepted.
            KindElem = 0
            frid.Close()
            Throw New IO.InvalidDataException(fxx)

        End If

        ' The counts follow in a fixed order, one per line with the value in field 1; a line out
        ' of place shifts every later value.
        list = frid.ReadLine().Split(",")
        IncVisc = CInt(list(1))

        list = frid.ReadLine().Split(",")
        Npoint = CInt(list(1))

        list = frid.ReadLine().Split(",")
        Nelem = CInt(list(1))

        list = frid.ReadLine().Split(",")
        NboundP = CInt(list(1))

        list = frid.ReadLine().Split(",")
        NboundS = CInt(list(1))

        ' When IncVisc is 1 the header is longer: NBtempP, NBtempS, Kvisc and two unused lines sit
        ' among the counts, and only this layout supplies Ndim, which the boundary loops below
        ' use.
        If IncVisc = 1 Then
            list = frid.ReadLine().Split(",")
            NBtempP = CInt(list(1))

            list = frid.ReadLine().Split(",")
            NBtempS = CInt(list(1))

            list = frid.ReadLine().Split(",")
            Nflux = CInt(list(1))

            list = frid.ReadLine().Split(",")
            Kvisc = CInt(list(1))

            list = frid.ReadLine().Split(",")
            KBodyForce = CInt(list(1))

            ' Both lines are read only to move past them; their contents are not kept.
            aa = frid.ReadLine()
            aa = frid.ReadLine()

            list = frid.ReadLine().Split(",")
            Ngaus = CInt(list(1))

            list = frid.ReadLine().Split(",")
            Ndim = CInt(list(1))

        Else
            list = frid.ReadLine().Split(",")
            Nflux = CInt(list(1))

            list = frid.ReadLine().Split(",")
            KBodyForce = CInt(list(1))

            list = frid.ReadLine().Split(",")
            Ngaus = CInt(list(1))

        End If

        ' ReDim without Preserve discards the old contents and gives bounds 0..N; every loop below
        ' fills from index 1, so index 0 stays unused. JfixP, VfixP, JfixS and VfixS allow up to
        ' four values per entry.
        ReDim NNelem(Nelem, mm), Xdata(Npoint), Ydata(Npoint), Zdata(Npoint), NrestP(NboundP), JfixP(NboundP, 4)
        ReDim VfixP(NboundP, 4), KsurfRest(NboundS, 2), JfixS(NboundS, 4), VfixS(NboundS, 4), KsurfFlux(Nflux, 2)
        ReDim Pnorm(Nflux)

        ' One caption line precedes the element rows.
        aa = frid.ReadLine()
        ' Each element takes two lines: fields 1..10 of the first give nodes 1..10 (field 0 is
        ' skipped), and fields 0..9 of the second give nodes 11..20, e.g. node 11 from field 0 and
        ' node 20 from field 9.
        For ie = 1 To Nelem
            list = frid.ReadLine().Split(",")
            For jk = 1 To 10
                NNelem(ie, jk) = CInt(list(jk))
            Next
            If mm > 10 Then
                list = frid.ReadLine().Split(",")
                For kk = 11 To mm
                    NNelem(ie, kk) = CInt(list(kk - 11))
                Next
            End If
        Next

        ' After one caption line, each node row gives x, y and z in fields 1..3; row i fills node
        ' i, whatever field 0 says.
        aa = frid.ReadLine()
        For i = 1 To Npoint
            list = frid.ReadLine().Split(",")
            Xdata(i) = CSng(list(1))
            Ydata(i) = CSng(list(2))
            Zdata(i) = CSng(list(3))
        Next

        ' Two caption lines precede these rows. Field 1 gives the node; with IncVisc 0 a single
        ' value follows in field 2, otherwise Ndim pairs of an integer and a value follow: k = 1
        ' in fields 2 and 3, k = 2 in fields 4 and 5, k = 3 in fields 6 and 7.
        If NboundP > 0 Then
            aa = frid.ReadLine()
            aa = frid.ReadLine()
            For i = 1 To NboundP
                list = frid.ReadLine().Split(",")
                NrestP(i) = CInt(list(1))
                If IncVisc = 0 Then
                    VfixP(i, 1) = CSng(list(2))
                Else
                    For k = 1 To Ndim
                        kk = 2 * k
                        JfixP(i, k) = CInt(list(kk))
                        VfixP(i, k) = CSng(list(kk + 1))
                    Next
                End If

            Next
        End If

        ' Same layout shifted one field right, since fields 1 and 2 both go to KsurfRest: with
        ' IncVisc 1, k = 1 reads fields 3 and 4, k = 2 fields 5 and 6.
        If NboundS > 0 Then
            aa = frid.ReadLine()
            aa = frid.ReadLine()
            For i = 1 To NboundS
                list = frid.ReadLine().Split(",")
                KsurfRest(i, 1) = CInt(list(1))
                KsurfRest(i, 2) = CInt(list(2))
                If IncVisc = 0 Then
                    VfixS(i, 1) = CSng(list(3))
                Else
                    For k = 1 To Ndim
                        kk = 2 * k
                        JfixS(i, k) = CInt(list(kk + 1))
                        VfixS(i, k) = CSng(list(kk + 2))
                    Next
                End If
            Next
        End If

        ' These blocks are read line by line and dropped, so that the flux block below starts on
        ' the right line; each has one caption line plus one line per entry.
        If IncVisc = 1 Then
            If NBtempP > 0 Then
                aa = frid.ReadLine()
                For i = 1 To NBtempP
                    aa = frid.ReadLine()
                Next
            End If

            If NBtempS > 0 Then
                aa = frid.ReadLine()
                For i = 1 To NBtempS
                    aa = frid.ReadLine()
                Next
            End If

        End If

        ' One caption line, then for each entry two integers in fields 1 and 2 and the Pnorm value
        ' in field 3.
        If Nflux > 0 Then
            aa = frid.ReadLine()
            For i = 1 To Nflux
                list = frid.ReadLine().Split(",")
                KsurfFlux(i, 1) = CInt(list(1))
                KsurfFlux(i, 2) = CInt(list(2))
                Pnorm(i) = CSng(list(3))
            Next
        End If

        frid.Close()

    End Sub
#End Region

#Region "構造データファイルの読み込み"
    ''' <summary>
    ''' Reads the flow-line settings file, whose header must name Flow3DLine, and then loads the
    ''' structure file it names. A file refused here, or a structure file that cannot be loaded, is
    ''' reported and thrown on, so that the caller does not take the read as done.
    ''' </summary>
    Public Sub DfileInputU(ByVal fxx As String)

        Dim i As Integer
        Dim aa As String
        Dim list() As String
        Dim fid As StreamReader

        fid = New StreamReader(fxx)

        list = fid.ReadLine().Split(",")
        If list(0) <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", MsgBoxStyle.OkOnly, "データエラー")
            fid.Close()
            Throw New IO.InvalidDataException(fxx)
        End If
        If list(1) <> "Flow3DLine" Then
            MsgBox("データファイルが違います！", MsgBoxStyle.OkOnly, "データエラー")
            fid.Close()
            Throw New IO.InvalidDataException(fxx)
        End If

        ' The second line, taken whole, is this file's own title.
        Title = fid.ReadLine()

        list = fid.ReadLine().Split(",")
        ' Field 1 of the third line is the path handed to DfileInput2U.
        Fstruct = list(1)

        ' DfileInput2U overwrites Title with the structure file's title, so this one is held in aa
        ' and put back afterwards, but only if it is not empty; an empty title here leaves the
        ' structure file's title in place.
        aa = Title
        ' Any exception from the structure load, including the one it throws after its own
        ' message, shows a second message here, closes this reader and is rethrown unchanged by
        ' the bare Throw.
        Try
            DfileInput2U(Fstruct)
        Catch ex As Exception
            MsgBox("構造ファイルを読み込めません！", MsgBoxStyle.OkOnly, "データエラー")
            fid.Close()
            Throw
        End Try

        If aa <> "" Then Title = aa

        list = fid.ReadLine().Split(",")
        Fy = list(1)

        list = fid.ReadLine().Split(",")
        Nflow = CInt(list(1))

        ' These arrays get bounds 0..Nflow; the rows fill 1..Nflow.
        ReDim KFcolor(Nflow), NPstart(Nflow), Xstart(Nflow), Ystart(Nflow), Zstart(Nflow)

        aa = fid.ReadLine()
        ' One caption line precedes the rows; field 0 (the row number) is ignored, fields 1 and 2
        ' go to KFcolor and NPstart, and fields 3..5 give the start point.
        For i = 1 To Nflow
            list = fid.ReadLine().Split(",")
            KFcolor(i) = CInt(list(1))
            NPstart(i) = CInt(list(2))
            Xstart(i) = CSng(list(3))
            Ystart(i) = CSng(list(4))
            Zstart(i) = CSng(list(5))
        Next

        fid.Close()

    End Sub
#End Region

#Region "構造データファイルの書き出し"
    ''' <summary>
    ''' StreamWriter(path) creates or overwrites the file. Str puts a leading space before
    ''' non-negative numbers, so Str(3) gives " 3" and a row looks like " 1,    2,    15, ..."; the
    ''' row number in field 0 is ignored when read back.
    ''' </summary>
    Public Sub DfileOutU(ByVal fxx As String)

        Dim i As Integer
        Dim aa As String
        Dim fid As StreamWriter

        fid = New StreamWriter(fxx)

        aa = "プログラム名,Flow3DLine"
        fid.WriteLine(aa)

        fid.WriteLine(Title)
        aa = "［構造データファイル］," & Fstruct
        fid.WriteLine(aa)

        aa = "［解析結果ファイル］," & Fy
        fid.WriteLine(aa)

        aa = "流跡線数," & Str(Nflow)
        fid.WriteLine(aa)

        aa = "流跡線指定データ（No.、色番号、節点番号、始点Ｘ、始点Ｙ、始点Ｚ）"
        fid.WriteLine(aa)

        For i = 1 To Nflow
            aa = Str(i) & ",   " & Str(KFcolor(i))
            aa = aa & ",   " & Str(NPstart(i))
            aa = aa & ",   " & Str(Xstart(i))
            aa = aa & ",   " & Str(Ystart(i))
            aa = aa & ",   " & Str(Zstart(i))
            fid.WriteLine(aa)
        Next

        fid.Close()

        aa = "データをファイルへ保存しました。"
        ' The confirmation appears only after the writer has been closed.
        MsgBox(aa, MsgBoxStyle.OkOnly, "ファイル保存完了")

    End Sub
#End Region

End Module
