''' <summary>
''' Holds a single shared mode number.
''' </summary>
Public Class Info
    Public Shared Mode As Integer = 0
End Class
