''' <summary>
''' Writes and reads settings files through AnalDat6, with InOut 1 to save and 0 to read. It checks
''' the backup copy, the recent-file list and the shared data brought back. WriteSettings builds a
''' small file that names the sample's structure and results files and holds two start lines. A
''' failed read must leave the data and names of the last good one.
''' </summary>
Public Class SettingsFileTests

    ''' <summary>AnalDat6 in mode InOut, file name typed in, its 設定 pressed.</summary>
    Private Shared Function Dialog(mode As Integer, name As String) As AnalDat6
        InOut = mode
        Dim d As New AnalDat6
        d.Show()
        d.TextBox1.Text = name
        d.Button1.PerformClick()
        Return d
    End Function

    ''' <summary>A settings file naming the sample's files (or structure), with two start points.</summary>
    Private Shared Function WriteSettings(Optional structureFile As String = Nothing) As String
        Dim name As String = Path.Combine(NewDir(), "sampleL.dat")
        ' Six header lines, then one line per start point.
        File.WriteAllLines(name, {"プログラム名,Flow3DLine", "読み込み試験",
            "［構造データファイル］," & If(structureFile, Path.Combine(DataDir, "pot.dat")),
            "［解析結果ファイル］," & Path.Combine(DataDir, "pot.rep"),
            "流跡線数, 2", "流跡線指定データ", " 1,  3,  45,  0,  .666667,  .25", " 2,  7,  0,  .5,  1,  .5"})
        Return name
    End Function

    <Fact>
    Public Sub Save_WritesTheFileFirstInTheRecentListAndKeepsABackupWhenTheOptionIsOn()
        Run(Sub()
                LoadSample("pot")
                Dim folder As String = DirOpen
                Dim name As String = Path.Combine(folder, "potL.dat")
                KdataBackup = 1
                KdataChange = 1
                Dim said As List(Of String) = Answer("OK", "OK")
                Dialog(1, name)
                ' The first save has no earlier file to back up.
                Assert.False(File.Exists(Path.Combine(folder, "potL.bak")))
                Dialog(1, name)
                Assert.Equal({"ファイル保存完了", "ファイル保存完了"}, said)
                ' The second save keeps the first as potL.bak; both hold the same data.
                Assert.Equal(File.ReadAllText(name), File.ReadAllText(Path.Combine(folder, "potL.bak")))
                Assert.Equal(name, UFileA(1))
                Assert.Equal(name, File.ReadAllLines(Path.Combine(folder, "FL3LUFileA.tmp"))(0))
                ' Saving clears the unsaved-change flag.
                Assert.Equal(0, KdataChange)

                Dim lines() As String = File.ReadAllLines(name)
                Assert.Equal("プログラム名,Flow3DLine", lines(0))
                ' Six header lines plus the sample's nine start lines.
                Assert.Equal(6 + 9, lines.Length)

                KdataBackup = 0
                Answer("OK")
                Dim other As String = Path.Combine(folder, "otherL.dat")
                File.WriteAllText(other, "old")
                Dialog(1, other)
                ' With the option off, overwriting an existing file leaves no backup.
                Assert.False(File.Exists(Path.Combine(folder, "otherL.bak")))
            End Sub)
    End Sub

    <Fact>
    Public Sub Read_BringsBackStartPointsFilesAndMesh_AndReportsAMissingFile()
        Run(Sub()
                DirOpen = NewDir()
                ' Cleared so that the count of 18 below can only come from this read.
                Nelem = 0
                Dim name As String = WriteSettings()
                Dialog(0, name)
                Assert.Equal("読み込み試験", Title)
                Assert.Equal(Path.Combine(DataDir, "pot.rep"), Fy)
                Assert.Equal(18, Nelem)
                Assert.Equal(152, Npoint)
                Assert.Equal(2, Nflow)
                ' The second field of each start line is its colour; the fourth is its x.
                Assert.Equal({0, 3, 7}, KFcolor)
                Assert.Equal({0.0F, 0.5F}, {Xstart(1), Xstart(2)})
                Assert.Equal(name, UFileA(1))
                Assert.Equal(1, KnewUFileA)

                Dim said As List(Of String) = Answer("OK")
                Dim d As AnalDat6 = Dialog(0, Path.Combine(DirOpen, "none.dat"))
                Assert.Equal({"ファイルエラー"}, said)
                Assert.False(d.IsDisposed)
                ' The dialog stays open and Fm keeps the file that was read before.
                Assert.Equal(name, Fm)
            End Sub)
    End Sub

    <Fact>
    Public Sub RecentFileOne_ReadsThatFileAgainAndKeepsItOnceInTheList()
        Run(Sub()
                Dim menu As New FL3LMenu
                menu.Show()
                DirOpen = NewDir()
                Dim name As String = WriteSettings()
                Array.Clear(UFileA, 0, UFileA.Length)
                UFileA(1) = name
                UFileA(2) = "/d/bL.dat"
                Nflow = 0
                menu.UseFileA1.PerformClick()
                Dim d As AnalDat6 = OpenForm(Of AnalDat6)()
                Assert.Equal(name, d.TextBox1.Text)
                d.Button1.PerformClick()
                Assert.Equal(2, Nflow)
                ' The name is listed once at the top; the second entry stays and the third is
                ' still empty.
                Assert.Equal({name, "/d/bL.dat", Nothing}, UFileA.Skip(1).Take(3).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub Read_OfAnotherKindOfFileOrOfOneNamingARefusedStructure_KeepsTheDataAndTheName()
        Run(Sub()
                DirOpen = NewDir()
                Dim name As String = WriteSettings()
                Dialog(0, name)
                Nflow = 0

                ' A structure file of other elements than hexahedra.
                Dim other As String = Path.Combine(NewDir(), "quad.dat")
                ' The structure file's second line is given element kind 1, which the read
                ' refuses.
                File.WriteAllLines(other, File.ReadAllLines(Path.Combine(DataDir, "pot.dat")).Select(Function(l, i) If(i = 1, "要素の種類,1", l)))
                Dim said As List(Of String) = Answer("OK", "OK", "OK", "OK", "OK")
                Dim d As AnalDat6 = Dialog(0, WriteSettings(other))
                Assert.False(d.IsDisposed)
                ' The structure file itself in place of a settings file.
                Dialog(0, Path.Combine(DataDir, "pot.dat"))
                ' Five dialogs are answered in all across the two refused reads.
                Assert.Equal({"データエラー", "データエラー", "ファイルエラー", "データエラー", "ファイルエラー"}, said)
                ' Nflow, reset after the good read, stays 0, and the name of that read is kept.
                Assert.Equal(0, Nflow)
                Assert.Equal(name, Fm)
                Assert.Equal(name, UFileA(1))
                Assert.Equal(0, KindElem)
            End Sub)
    End Sub
End Class
