Public Class E3DPlaneCut

    ''' <summary>
    ''' Hides the elements on the removed side through PlaneCutElem. KE3DCut(1) stays set, so the
    ''' calling form's Activated handler redraws with recentring and clears it.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If RadioButton1.Checked Then
            KE3DCut(1) = 1
        ElseIf RadioButton2.Checked Then
            KE3DCut(1) = 2
        Else
            KE3DCut(1) = 3
        End If
        If RadioButton4.Checked Then KE3DCut(2) = 1 Else KE3DCut(2) = 0
        VE3DCut(1) = Val(TextBox1.Text)
        VE3DCut(2) = Val(TextBox2.Text)
        PlaneCutElem()
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        KE3DCut(1) = 0
        Close()
    End Sub

    Private Sub E3DPlaneCut_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        Dim rlen As Single = 0
        ' The margin defaults to 0.1 % of the longest side of the drawn part.
        For i = 1 To 3
            If AxisMax(i) - AxisMin(i) > rlen Then rlen = AxisMax(i) - AxisMin(i)
        Next i
        TextBox2.Text = LTrim(Str(0.001 * rlen))
        Label4.Text = "X座標 " & Str(AxisMin(1)) & "～" & Str(AxisMax(1)) & "    Y座標 " & Str(AxisMin(2)) &
            "～" & Str(AxisMax(2)) & "    Z座標 " & Str(AxisMin(3)) & "～" & Str(AxisMax(3))
    End Sub
End Class
