' Lets the user choose a time step and a mesh size, loads one triple of values per node from the
' results file Fy into the shared array Tfp, then opens FL3LPos6 or FL3LPos7 depending on
' KindPost. On load, the step controls are shown only when Mstat is above zero; Mstat is forced to
' 0 unless IncVisc is 1, in which case CfileIn1U(Fy) runs first. Button1 must size Tfp before
' either reader runs, because both readers fill Tfp in place.
Option Strict Off
Option Explicit On 
Public Class FL3LPos5

    ''' <summary>
    ''' Reads Npoint node rows for step kset into Tfp. The file has one of two layouts, chosen by
    ''' the shared Mstat rather than by the file itself.
    ''' </summary>
    Private Sub CfileInput1U(ByVal kset As Integer, ByVal fxx As String)
        ProgressBar1.Visible = True
        Dim instr As String
        Dim idr, nkmp As Integer
        Dim Filex As New IO.StreamReader(fxx)
        Dim strs() As String

        ' With Mstat 0 the file must contain this marker, and one header line follows it before
        ' the node rows; a file without it ends with an error instead of reading on past its end.
        If Mstat = 0 Then
            Do
                instr = Filex.ReadLine
                If instr Is Nothing Then Filex.Close() : Throw New IO.EndOfStreamException(fxx)
            Loop Until instr = "＊＊ 速度・圧力等の出力 ＊＊"
            instr = Filex.ReadLine
            For nkmp = 1 To Npoint
                ' Node rows fill Tfp in triples starting at index 1, so node 1 goes to indices 1
                ' to 3 and node 2 to 4 to 6; index 0 stays unused.
                idr = 3 * nkmp - 2
                instr = Filex.ReadLine
                strs = instr.Split(","c)
                ' Columns 1 to 3 are taken and column 0 is skipped; a short row or a non-numeric
                ' field throws, and the caller reports it.
                Tfp(idr) = CType(strs(1), Single)
                Tfp(idr + 1) = CType(strs(2), Single)
                Tfp(idr + 2) = CType(strs(3), Single)
            Next nkmp
        Else
            Do
                instr = Filex.ReadLine
                If instr Is Nothing Then Filex.Close() : Throw New IO.EndOfStreamException(fxx)
                strs = instr.Split(","c)
                ' Only the header whose step number equals kset ends the search; headers for other
                ' steps are passed over, and a file without it ends with an error.
                If (strs(0) = "＜時間メッシュ番号、時間＞") AndAlso (CType(strs(1), Integer) = kset) Then Exit Do
            Loop
            ' Two lines separate the matched step header from its node rows, where the single-step
            ' layout has only one.
            instr = Filex.ReadLine
            instr = Filex.ReadLine
            For nkmp = 1 To Npoint
                idr = 3 * nkmp - 2
                instr = Filex.ReadLine
                strs = instr.Split(","c)
                Tfp(idr) = CType(strs(1), Single)
                Tfp(idr + 1) = CType(strs(2), Single)
                Tfp(idr + 2) = CType(strs(3), Single)
            Next nkmp
        End If
        ProgressBar1.Value = 100
        ' Lets the progress bar repaint before the caller closes this form.
        Application.DoEvents()
        Filex.Close()
    End Sub

    ''' <summary>
    ''' Reads the layout used when IncVisc is 0, where no steps exist and the values sit in columns
    ''' 2 to 4 of each node row.
    ''' </summary>
    Private Sub CfileInputIVU(ByVal fxx As String)

        Dim instr As String
        Dim nkmp, idr As Integer
        Dim strs() As String

        Dim Filex As New IO.StreamReader(fxx)
        Do
            instr = Filex.ReadLine
            If instr Is Nothing Then Filex.Close() : Throw New IO.EndOfStreamException(fxx)
            If (instr = "＊＊ 節点の結果出力 ＊＊") Then Exit Do
        Loop
        instr = Filex.ReadLine
        For nkmp = 1 To Npoint
            idr = 3 * nkmp - 2
            instr = Filex.ReadLine
            strs = instr.Split(","c)
            Tfp(idr) = CType(strs(2), Single)
            Tfp(idr + 1) = CType(strs(3), Single)
            Tfp(idr + 2) = CType(strs(4), Single)
        Next nkmp

        Filex.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If (Mstat > 0) Then
            ' The step must lie between 1 and Ntime.
            Ktime = CType(Val(TextBox2.Text), Integer)
            If (Ktime < 1 Or Ktime > Ntime) Then
                MsgBox("指定の計算メッシュ番号がオーバーです！", MsgBoxStyle.OkOnly, "入力エラー")
                Exit Sub
            End If
        End If

        MeshStd = CType(Val(TextBox1.Text), Integer)
        ' A blank or non-numeric entry gives 0 through Val, and that is raised to 10 like any
        ' value below 10.
        If (MeshStd < 10) Then MeshStd = 10

        Elem3DPrep()
        ' Tfp needs an upper bound of 3*Npoint because the last node writes indices 3*Npoint-2 to
        ' 3*Npoint.
        ReDim Tfp(3 * Npoint)

        ' A results file that cannot be read is reported and this form stays open.
        Try
            If (IncVisc = 0) Then
                CfileInputIVU(Fy)
            Else
                CfileInput1U(Ktime, Fy)
            End If
        Catch ex As Exception
            MsgBox("Flow3DLiq結果ファイルが間違っています！", MsgBoxStyle.OkOnly, "入力エラー")
            Exit Sub
        End Try
        If (KindPost = 0) Then
            Dim fm6 As New FL3LPos6()
            fm6.Show()
        Else
            Dim fm7 As New FL3LPos7()
            fm7.Show()
        End If
        ' This form closes only after a successful read, so on an error the user can correct the
        ' inputs and retry.
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub FL3LPos5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ftm As Single
        Dim sout1, sout2 As String
        ProgressBar1.Visible = False
        If (IncVisc = 1) Then
            CfileIn1U(Fy)

        Else
            Mstat = 0
        End If

        If (Mstat > 0) Then
            Label5.Visible = True
            Label6.Visible = True
            Label7.Visible = True
            TextBox2.Visible = True
            TextBox2.Enabled = True

            sout1 = "出力時間メッシュ数は" + Str(Ntime)
            sout2 = "計算打切り時間は" + Str(TimeMax)
            Label5.Text = sout1 + "      " + sout2

            ' A step of 0 or one beyond Ntime falls back to the last step, Ntime.
            If (Ktime = 0 Or Ktime > Ntime) Then Ktime = Ntime
            TextBox2.Text = LTrim(Str(Ktime))

            ' The step maps linearly to time; for example, TimeMax 10, Ntime 50 and Ktime 25 give
            ' 5.
            ftm = TimeMax * Ktime / Ntime
            Label7.Text = "上記指定時の時間は" + Str(ftm)
        Else
            Label5.Visible = False
            Label6.Visible = False
            Label7.Visible = False
            TextBox2.Visible = False
            TextBox2.Enabled = False
        End If

        MeshStd = 100
        TextBox1.Text = LTrim(Str(MeshStd))
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim ftm As Single

        If (e.KeyChar = vbCr) Then
            Ktime = CType(Val(TextBox2.Text), Integer)
            ' Pressing Enter checks only the upper bound; Button1 checks the full range 1 to Ntime
            ' again before any reading.
            If (Ktime > Ntime) Then
                MsgBox("指定の計算メッシュ番号がオーバーです！", MsgBoxStyle.OkOnly, "入力エラー")
            Else
                ftm = TimeMax * Ktime / Ntime
                Label7.Text = "上記指定時の時間は" + Str(ftm)
            End If
        End If
    End Sub
End Class
