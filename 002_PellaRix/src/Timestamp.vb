''' <summary>
''' Converts between DateTime values and whole seconds from the Unix epoch held in unixdate.
''' </summary>
Public Class Timestamp

    Public Shared Function GetTimestamp(ByVal FromDateTime As DateTime) As Integer
        Dim unixdate As New DateTime(621355968000000000)
        Dim span As TimeSpan = FromDateTime.Subtract(unixdate)
        ' Math.Abs turns dates before the epoch into positive values, so 90 seconds before and 90
        ' seconds after both give 90.
        Return CInt(Math.Abs(span.TotalSeconds))
    End Function

    Public Shared Function GetDateFromTimestamp(ByVal unixTimestamp As Integer) As DateTime
        Dim unixdate As New DateTime(621355968000000000)
        If (unixTimestamp = 0) Then
            Return unixdate
        End If
        Dim now As TimeSpan = New TimeSpan(0, 0, unixTimestamp)

        Return unixdate.Add(now)
    End Function

End Class
