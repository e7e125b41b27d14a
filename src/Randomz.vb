''' <summary>
''' Returns integers from one lazily created Random; Max is exclusive.
''' </summary>
Public Class Randomz

    Public Shared Function GetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        Static Instance As New Random()
        Return Instance.Next(Min, Max)
    End Function

End Class
