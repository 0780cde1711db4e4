''' <summary>
''' The time a run has taken, for the caption.
''' </summary>
Public Class clsTime
    Private dStart As Date
    Private dStop As Date
    Private bRunning As Boolean

    Public Sub StartTime()
        dStart = Now
        bRunning = True
    End Sub

    Public Sub StopTime()
        dStop = Now
        bRunning = False
    End Sub

    ''' <summary>
    ''' The time since StartTime, or up to StopTime, as "mm:ss".
    ''' </summary>
    Public Function GetTime() As String
        Dim n As Long

        If bRunning Then dStop = Now
        n = DateDiff(DateInterval.Second, dStart, dStop)

        Return Format(n \ 60, "00") + ":" + Format(n Mod 60, "00")
    End Function
End Class
