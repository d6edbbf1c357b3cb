Imports System.IO

Partial Module FL3LCom

#Region "ファイル名の分離"
    ''' <summary>
    ''' Cuts at the first dot, so "a.b.txt" gives "a". A dot in a folder name cuts the path there.
    ''' </summary>
    Sub FileName(ByVal fxx As String, ByRef fxb As String)

        Dim iposi As Integer

        iposi = InStr(fxx, ".")
        If iposi > 0 Then
            fxb = Left(fxx, iposi - 1)
        Else
            fxb = fxx
        End If
    End Sub
#End Region

#Region "一時ファイルの読み込み"
    ''' <summary>
    ''' Reads Fstruct, Fm and Fy in the order TmpFileOut writes them. Any exception, such as a
    ''' missing file, is swallowed and leaves the earlier values. A short file yields Nothing for
    ''' the missing lines.
    ''' </summary>
    Public Sub TmpFileIn()

        Dim frid As StreamReader
        Dim fname As String

        fname = DirOpen & "\Flow3DLine.tmp"

        Try
            frid = New StreamReader(fname)
            Fstruct = frid.ReadLine()
            Fm = frid.ReadLine()
            Fy = frid.ReadLine()
            frid.Close()
        Catch

        End Try

    End Sub
#End Region

#Region "一時ファイルの書き出し"
    ''' <summary>
    ''' Unlike TmpFileIn, errors here propagate to the caller.
    ''' </summary>
    Public Sub TmpFileOut()

        Dim fwid As StreamWriter
        Dim fname As String

        fname = DirOpen & "\Flow3DLine.tmp"
        fwid = New StreamWriter(fname)

        fwid.WriteLine(Fstruct)
        fwid.WriteLine(Fm)
        fwid.WriteLine(Fy)
        fwid.Close()

    End Sub
#End Region

#Region "流体解析データファイルの読み込み"

    ''' <summary>
    ''' Skips three lines, then takes Mstat from field 1 of the fourth. When Mstat &gt; 0, the next
    ''' line supplies TimeMax from field 1 and Ntime from field 3. A line reading exactly 等温流
    ''' sets KindTherm 0 and 非等温流 sets 1; without either, the search stops at the end of the file.
    ''' </summary>
    Public Sub CfileIn1U(ByVal fxx As String)

        Dim list() As String
        Dim frid As StreamReader
        Dim aa, astf As String

        frid = New StreamReader(fxx)
        aa = frid.ReadLine() : aa = frid.ReadLine() : aa = frid.ReadLine()
        aa = frid.ReadLine()
        list = aa.Split(",")
        Mstat = CInt(list(1))

        If Mstat > 0 Then
            aa = frid.ReadLine()
            list = aa.Split(",")
            TimeMax = CSng(list(1))
            Ntime = CInt(list(3))
        End If

        While Not frid.EndOfStream
            astf = frid.ReadLine()
            If astf = "等温流" Then
                KindTherm = 0
                Exit While
            ElseIf astf = "非等温流" Then
                KindTherm = 1
                Exit While
            End If
        End While

        frid.Close()

    End Sub
#End Region

End Module
