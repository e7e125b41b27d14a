Public Class GameVersion
    Public Shared GameName As String = "IxdaRio"
    Public Shared Function Vers() As String
        Return "Version " & GetType(GameVersion).Assembly.GetName().Version.ToString(3)
    End Function
End Class
''' <summary>
''' Gates the debug keys; shadows System.Diagnostics.Debug inside the project.
''' </summary>
Public Class Debug
    Public Shared Enabled As Boolean = False
End Class
''' <summary>
''' Asks Game1 to toggle vsync on its next Update.
''' </summary>
Public Class Vsync
    Public Shared Sub Switch()
        Game1.Change = True
    End Sub
End Class
''' <summary>
''' One terrain column: Y is the ground's screen height (downward), mined once the rover dug it.
''' </summary>
Public Class Biome
    Public Y As Integer
    Public mined As Boolean
End Class
