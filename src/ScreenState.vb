''' <summary>
''' Lifecycle state of a screen; ShutDown marks a screen as finished.
''' </summary>
Public Enum ScreenState As Integer
    Active
    ShutDown
    Hidden
    Special
End Enum
