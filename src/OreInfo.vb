''' <summary>
''' Holds an ore's name and two numeric values.
''' </summary>
Public Class OreInfo
    Public Name As String = ""
    Public Value As Single = 0
    Public SValue As Single = 0
End Class
