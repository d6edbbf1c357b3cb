' Called with ktim 0 or below, TimCal records the current time in Timst; called later with ktim
' above 0, it writes the whole seconds since then into timn as hours, minutes and seconds.
Partial Module FL3LCom

#Region "経過時間の計算"
    Public Sub TimCal(ByVal ktim As Integer, ByRef timn As String)

        Dim tnow As DateTime
        Dim th, tm, ts As Single

        tnow = Now
        If ktim > 0 Then
            ts = DateDiff(DateInterval.Second, Timst, tnow)
            th = Int(ts / 3600)
            ts = ts - th * 3600
            tm = Int(ts / 60)
            ts = Int(ts - tm * 60)
            timn = Str(th) & "h" & Str(tm) & "min" & Str(ts) & "s"
        Else
            Timst = tnow
        End If

    End Sub
#End Region

End Module
