' Main menu form that opens the program's other forms and passes each one its settings through
' shared variables such as Fm, InOut, KindPost and KdataChange. On load it applies default
' options, reads saved options and the recent-file list, and builds the six recent-file menu
' items. Actions that would discard edits first check KdataChange and ask the user to confirm, and
' they clear the flag only when the user agrees. The recent-file menu is rebuilt when it pops up,
' but only while KnewUFileA is positive, and UFileAtreat clears that flag once it has rebuilt the
' items.
Partial Public Class FL3LMenu

    ''' <summary>
    ''' Opens recent file i (1 to 6) through the same read path as MenuFile0, with InOut = 0, after
    ''' the same unsaved-change prompt.
    ''' </summary>
    Private Sub UFileAOpen(ByVal i As Integer)
        If KdataChange > 0 Then
            ' Any answer other than Yes leaves both Fm and KdataChange as they were, so the
            ' current file and its pending changes are kept.
            If MsgBox(Fm + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告") <> MsgBoxResult.Yes Then Exit Sub
            KdataChange = 0
        End If
        ' Fm is replaced only after the check passes, and AnalDat6 receives the chosen path
        ' through it.
        Fm = UFileA(i)
        InOut = 0
        Dim c2 As AnalDat6 = New AnalDat6
        c2.Show()
    End Sub
    ''' <summary>
    ''' Each of the six items shows its slot number and path, so UFileA(3) = "a.dat" gives the text
    ''' "3: a.dat"; an empty slot hides its text and disables the item so it cannot be clicked.
    ''' </summary>
    Private Sub UFileAtreat()
        If UFileA(1) <> "" Then
            UseFileA1.Enabled = True
            UseFileA1.Text = "1: " & UFileA(1)
        Else
            UseFileA1.Enabled = False
            UseFileA1.Text = ""
        End If

        If UFileA(2) <> "" Then
            UseFileA2.Enabled = True
            UseFileA2.Text = "2: " & UFileA(2)
        Else
            UseFileA2.Enabled = False
            UseFileA2.Text = ""
        End If
        If UFileA(3) <> "" Then
            UseFileA3.Enabled = True
            UseFileA3.Text = "3: " & UFileA(3)
        Else
            UseFileA3.Enabled = False
            UseFileA3.Text = ""
        End If

        If UFileA(4) <> "" Then
            UseFileA4.Enabled = True
            UseFileA4.Text = "4: " & UFileA(4)
        Else
            UseFileA4.Enabled = False
            UseFileA4.Text = ""
        End If

        If UFileA(5) <> "" Then
            UseFileA5.Enabled = True
            UseFileA5.Text = "5: " & UFileA(5)
        Else
            UseFileA5.Enabled = False
            UseFileA5.Text = ""
        End If

        If UFileA(6) <> "" Then
            UseFileA6.Enabled = True
            UseFileA6.Text = "6: " & UFileA(6)
        Else
            UseFileA6.Enabled = False
            UseFileA6.Text = ""
        End If
        ' Clearing the flag makes UseFileA_Popup skip this rebuild until KnewUFileA is set
        ' positive again.
        KnewUFileA = 0
    End Sub

    Private Sub menuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuEnd.Click
        If KdataChange > 0 Then
            ' The Visual Basic End statement stops the process at once without raising the form's
            ' closing events, so a No answer is the only way to keep the session.
            Dim R As MsgBoxResult = MsgBox(Fm +
                "ファイルが変更されていますが、保存なしでよいですか？",
                MsgBoxStyle.YesNo, "データ変更の警告")
            If R = MsgBoxResult.Yes Then
            Else
                Exit Sub
            End If
        End If
        End
    End Sub

    Private Sub FL3LMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DirOpen = Application.StartupPath
        Cr = ControlChars.CrLf

        ' Defaults are set before OptFileIn so that stored options can overwrite them; KdataBackup
        ' is read afterwards to set the menu check to the resulting value.
        Ndim = 4
        KdataBackup = 1
        OptFileIn()
        If KdataBackup > 0 Then
            MenuItem4.Checked = True
        End If

        ' UseFileAIn must fill UFileA before UFileAtreat copies it into the menu items.
        UseFileAIn()
        UFileAtreat()

    End Sub

    Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click
        If KdataChange > 0 Then
            Dim R As MsgBoxResult = MsgBox(Fm +
                "ファイルが変更されていますが、保存なしでよいですか？",
                MsgBoxStyle.YesNo, "データ変更の警告")
            If R = MsgBoxResult.Yes Then
                KdataChange = 0
            Else
                Exit Sub
            End If
        End If

        ' AnalDat6 is shown with InOut = 0 here and from the recent-file items, and with InOut = 1
        ' from MenuFile2.
        InOut = 0
        Dim c2 As AnalDat6 = New AnalDat6
        c2.Show()
    End Sub
    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click
        ' FL3LDat1 opens without the unsaved-change prompt that the other forms use.
        Dim c2 As New FL3LDat1
        c2.Show()
    End Sub

    Private Sub MenuFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile2.Click
        Dim FLname As String = ""
        InOut = 1
        ' A name is derived only when Fm is empty and Fstruct is set; for example, if FileName
        ' leaves FLname as "beam", Fm becomes "beamL.dat".
        If Fm = "" And Fstruct <> "" Then
            FileName(Fstruct, FLname)
            Fm = FLname & "L.dat"
        End If
        Dim c2 As AnalDat6 = New AnalDat6
        c2.Show()
    End Sub

    Private Sub MenuDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDraw.Click
        If KdataChange > 0 Then
            Dim R As MsgBoxResult = MsgBox(Fm +
                "ファイルが変更されていますが、保存なしでよいですか？",
                MsgBoxStyle.YesNo, "データ変更の警告")
            If R = MsgBoxResult.Yes Then
                KdataChange = 0
            Else
                Exit Sub
            End If
        End If
        ' FL3LPos5 serves both menus; KindPost 0 here and 1 in MenuAnim select which it does.
        KindPost = 0
        Dim c2 As FL3LPos5 = New FL3LPos5
        c2.Show()
    End Sub

    Private Sub UseFileA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA1.Click
        UFileAOpen(1)
    End Sub
    Private Sub UseFileA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA2.Click
        UFileAOpen(2)
    End Sub
    Private Sub UseFileA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA3.Click
        UFileAOpen(3)
    End Sub
    Private Sub UseFileA4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA4.Click
        UFileAOpen(4)
    End Sub
    Private Sub UseFileA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA5.Click
        UFileAOpen(5)
    End Sub
    Private Sub UseFileA6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA6.Click
        UFileAOpen(6)
    End Sub

    Private Sub UseFileA_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA.Popup
        ' A rebuild happens only while KnewUFileA is positive, so an unchanged list is not
        ' rewritten on every popup.
        If KnewUFileA > 0 Then
            UFileAtreat()
        End If
    End Sub
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ' The check mark and KdataBackup are flipped together, and OptFileOut then writes the
        ' options so the choice is kept for the next load.
        If MenuItem4.Checked = True Then
            MenuItem4.Checked = False
            KdataBackup = 0
        Else
            MenuItem4.Checked = True
            KdataBackup = 1
        End If
        OptFileOut()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' Both counts must be at least 1; a structure with elements but no points, or with points
        ' but no elements, is also rejected.
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", ,
                "データエラー")
            Exit Sub
        End If
        ' Elem3DPrep runs before FL3LDraw is created, so the element data is prepared before the
        ' drawing form opens.
        Elem3DPrep()
        Dim c2 As FL3LDraw = New FL3LDraw
        c2.Show()
    End Sub

    Private Sub MenuAnim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAnim.Click
        If KdataChange > 0 Then
            Dim R As MsgBoxResult = MsgBox(Fm +
                "ファイルが変更されていますが、保存なしでよいですか？",
                MsgBoxStyle.YesNo, "データ変更の警告")
            If R = MsgBoxResult.Yes Then
                KdataChange = 0
            Else
                Exit Sub
            End If
        End If
        KindPost = 1
        Dim c2 As FL3LPos5 = New FL3LPos5
        c2.Show()
    End Sub

End Class
