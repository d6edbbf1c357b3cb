''' <summary>
''' Opens FL3LMenu and checks the backup option, the recent-file items and the unsaved-change
''' warning. All of these are held in shared globals that the tests set and restore.
''' </summary>
Public Class MenuTests

    <Fact>
    Public Sub Start_ShowsTheStoredBackupOptionAndRecentFiles()
        Run(Sub()
                Dim opt As String = Path.Combine(Application.StartupPath, "FL3LMenu.tmp")
                Dim recent As String = Path.Combine(Application.StartupPath, "FL3LUFileA.tmp")
                ' The option file's first value, 0, is read into KdataBackup and leaves MenuItem4
                ' unchecked.
                File.WriteAllLines(opt, {"0", "0"})
                File.WriteAllLines(recent, {"/d/aL.dat", "/d/bL.dat"})
                ' Cleared so the menu shows only what the recent file holds; with two names there,
                ' the third item stays disabled.
                Array.Clear(UFileA, 0, UFileA.Length)
                Try
                    Dim menu As New FL3LMenu
                    menu.Show()
                    Assert.Equal(0, KdataBackup)
                    Assert.False(menu.MenuItem4.Checked)
                    Assert.Equal("1: /d/aL.dat", menu.UseFileA1.Text)
                    Assert.Equal("2: /d/bL.dat", menu.UseFileA2.Text)
                    Assert.False(menu.UseFileA3.Enabled)
                Finally
                    ' Removed again so later tests start without these files.
                    File.Delete(opt)
                    File.Delete(recent)
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub BackupOption_FlipsAndIsKeptForTheNextStart()
        Run(Sub()
                Dim menu As New FL3LMenu
                menu.Show()
                DirOpen = NewDir()
                Dim was As Integer = KdataBackup
                menu.MenuItem4.PerformClick()
                Assert.Equal(1 - was, KdataBackup)
                Assert.Equal(KdataBackup > 0, menu.MenuItem4.Checked)
                ' Seven is neither stored value, so the check below shows that OptFileIn read back
                ' the flipped option.
                KdataBackup = 7
                OptFileIn()
                Assert.Equal(1 - was, KdataBackup)
            End Sub)
    End Sub

    <Fact>
    Public Sub QuitAndRecentFile_WithUnsavedChangesAnsweredNo_KeepTheData()
        Run(Sub()
                Dim menu As New FL3LMenu
                menu.Show()
                KdataChange = 1
                UFileA(1) = "/d/aL.dat"
                ' No to each data-change warning, so both quitting and opening the recent file are
                ' abandoned.
                Dim said As List(Of String) = Answer("No", "No")
                menu.menuEnd.PerformClick()
                menu.UseFileA1.PerformClick()
                Assert.Equal({"データ変更の警告", "データ変更の警告"}, said)
                Assert.Empty(Application.OpenForms.OfType(Of AnalDat6)())
                Assert.Equal(1, KdataChange)
                ' Reset because the flag is shared with the tests that follow.
                KdataChange = 0
            End Sub)
    End Sub
End Class
