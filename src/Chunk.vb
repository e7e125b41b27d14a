''' <summary>
''' Holds an array of 641 integers and an offset.
''' </summary>
Public Class Chunk
    Public Values(640) As Integer
    Public offset As Integer = 0
End Class
