Public Class AnalDat6

    ''' <summary>
    ''' InOut 0 reads the settings file named in TextBox1 (and the structure file it names), InOut 1
    ''' saves to it. Only when that went through does Fm take the name and head the recent-file list.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Fbak As String = ""
        Dim Fnew As String = TextBox1.Text
        Try
            If InOut = 0 Then
                DfileInputU(Fnew)
            Else
                ' With the backup option on, the file about to be overwritten is kept as .bak.
                If KdataBackup > 0 And IO.File.Exists(Fnew) Then
                    FileName(Fnew, Fbak)
                    IO.File.Copy(Fnew, Fbak & ".bak", True)
                End If
                DfileOutU(Fnew)
            End If
        Catch ex As Exception
            MsgBox(Fnew & " を開けません！", MsgBoxStyle.OkOnly, "ファイルエラー")
            Exit Sub
        End Try
        Fm = Fnew
        UFileA(0) = Fm
        UFileAddA()
        KnewUFileA = 1
        KdataChange = 0
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Dlg As FileDialog
        If InOut = 0 Then Dlg = OpenFileDialog1 Else Dlg = SaveFileDialog1
        Dlg.FileName = TextBox1.Text
        If Dlg.ShowDialog() = DialogResult.OK Then TextBox1.Text = Dlg.FileName
    End Sub

    Private Sub AnalDat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If InOut = 0 Then
            Label1.Text = "データファイルの読み込み"
        Else
            Label1.Text = "データファイルへの保存"
        End If
        TextBox1.Text = Fm
    End Sub
End Class
