''' <summary>
''' Pairs a display name with an integer; list controls show only the name.
''' </summary>
Public Class ListItem
    Public name As String
    Public value As Integer

    Public Overrides Function ToString() As String
        Return name
    End Function
End Class
