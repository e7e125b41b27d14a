' Caches sound effects by name, loading each through the game's content manager from the Sounds
' folder on its first request. Initialize must run before LoadSound or UnloadSound, since both use
' the shared dictionary and game it sets.
Namespace Soundz
Public Class Sound
    Private Shared Sounds As Dictionary(Of String, Microsoft.Xna.Framework.Audio.SoundEffect)
    Private Shared game As Microsoft.Xna.Framework.Game

    Public Shared Sub Initialize(ByVal game As Microsoft.Xna.Framework.Game)
        ' Keeps the first game passed; later calls change neither the game nor the cache.
        If Sound.game Is Nothing Then
            Sound.game = game
        End If
        If Sounds Is Nothing Then
            Sounds = New Dictionary(Of String, Microsoft.Xna.Framework.Audio.SoundEffect)
        End If
    End Sub
    Public Shared Function LoadSound(ByVal Name As String) As Microsoft.Xna.Framework.Audio.SoundEffect
        If Sounds.ContainsKey(Name) = False Then
            Sounds.Add(Name, game.Content.Load(Of Microsoft.Xna.Framework.Audio.SoundEffect)(String.Format("Sounds/{0}", Name)))
        End If
        Return Sounds.Item(Name)
    End Function
    Public Shared Sub UnloadSound(ByVal Name As String)
        If Sounds.ContainsKey(Name) Then
            Sounds.Remove(Name)
        End If
    End Sub
End Class
End Namespace
