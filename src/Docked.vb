''' <summary>
''' Empty class with no members, fields or behaviour.
''' </summary>
Public Class Docked

End Class
