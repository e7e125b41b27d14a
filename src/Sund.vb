''' <summary>
''' Plays one fixed MP3 file through the media player at full volume, replacing any song already
''' playing.
''' </summary>
Public Class Sund
    Public Shared Sub Play()
        Dim song As Microsoft.Xna.Framework.Media.Song = Microsoft.Xna.Framework.Media.Song.FromUri("inception", New Uri("C:\Windows\Temp\Music.mp3"))

        Microsoft.Xna.Framework.Media.MediaPlayer.Volume = 1.0F
        Microsoft.Xna.Framework.Media.MediaPlayer.Play(song)
    End Sub
End Class
