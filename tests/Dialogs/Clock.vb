''' <summary>
''' Moves the process's local time zone so that the local clock shows the given hour of today's
''' date in UTC; Reset goes back to the machine's zone.
''' </summary>
Public Class Clock
    Private Shared ReadOnly Machine As String = Environment.GetEnvironmentVariable("TZ")

    Public Shared Sub SetHour(hour As Integer)
        Dim offset As Integer = hour - Date.UtcNow.Hour
        Zone("Etc/GMT" & If(offset > 0, "-", "+") & Math.Abs(offset))
    End Sub

    Public Shared Sub Reset()
        Zone(Machine)
    End Sub

    Private Shared Sub Zone(name As String)
        Environment.SetEnvironmentVariable("TZ", name)
        TimeZoneInfo.ClearCachedData()
    End Sub
End Class
