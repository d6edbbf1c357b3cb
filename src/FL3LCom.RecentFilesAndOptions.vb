Imports System.IO

Partial Module FL3LCom

#Region "使用ファイルデータを作成"

    ''' <summary>
    ''' Fills UFileA from index 1. A seventh line raises an index error that the Catch swallows, so
    ''' at most six entries are kept.
    ''' </summary>
    Public Sub UseFileAIn()

        Dim Ndatab As Integer
        Dim fname As String

        fname = DirOpen & "\FL3LUFileA.tmp"

        Try
            Dim frid As New StreamReader(fname)
            Ndatab = 0
            While frid.Peek <> -1
                Ndatab = Ndatab + 1
                UFileA(Ndatab) = frid.ReadLine()
            End While
            frid.Close()
        Catch

        End Try

    End Sub

#End Region

#Region "使用ファイルデータの書き出し"
    ''' <summary>
    ''' Writing stops at the first empty entry. Nothing compares equal to "" in VB, so unset entries
    ''' also end the list.
    ''' </summary>
    Public Sub UseFileAOut()

        Dim i, Kdim As Integer
        Dim fname As String
        Dim fwid As StreamWriter

        fname = DirOpen & "\FL3LUFileA.tmp"

        fwid = New StreamWriter(fname)
        Kdim = 6
        For i = 1 To Kdim
            If UFileA(i) = "" Then Exit For
            fwid.WriteLine(UFileA(i))
        Next

        fwid.Close()

    End Sub
#End Region

#Region "使用ファイルデータの追加"
    ''' <summary>
    ''' UFileA(0) holds the new path, which moves to position 1. If it already sits at position kk,
    ''' entries 0..kk-1 shift up over it. Otherwise all shift and entry 6 drops off. For example,
    ''' [A, B, C] with B new gives [B, A, C], and with A new stays [A, B, C].
    ''' </summary>
    Public Sub UFileAddA()

        Dim ik, kk, kc, Ndim As Integer

        Ndim = 6
        kc = 0
        For kk = 1 To Ndim
            If UFileA(kk) = UFileA(0) Then
                For ik = kk - 1 To 0 Step -1
                    UFileA(ik + 1) = UFileA(ik)
                Next
                kc = 1
                Exit For
            End If
        Next

        If kc = 0 Then
            For kk = Ndim - 1 To 0 Step -1
                UFileA(kk + 1) = UFileA(kk)
            Next
        End If

        UseFileAOut()

    End Sub
#End Region

#Region "データの書き出し"

    ''' <summary>
    ''' Val returns 0 for non-numeric text. A missing file keeps the current settings.
    ''' </summary>
    Public Sub OptFileIn()

        Dim fname As String
        Dim frid As StreamReader

        fname = DirOpen & "\FL3LMenu.tmp"

        Try
            frid = New StreamReader(fname)
            KdataBackup = Val(frid.ReadLine())
            Kscreen = Val(frid.ReadLine())
            frid.Close()
        Catch

        End Try

    End Sub

    Public Sub OptFileOut()

        Dim fname As String
        Dim fwid As StreamWriter

        fname = DirOpen & "\FL3LMenu.tmp"

        fwid = New StreamWriter(fname)

        fwid.WriteLine(KdataBackup)
        fwid.WriteLine(Kscreen)
        fwid.Close()


    End Sub
#End Region

End Module
