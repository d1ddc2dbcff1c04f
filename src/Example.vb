Public Class Example
End Class
