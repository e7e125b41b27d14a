''' <summary>
''' Empty class with no members; it declares only the type name.
''' </summary>
Public Class RC_Repair

End Class
