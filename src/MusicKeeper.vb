Public Class MusicKeeper
    Public Shared mooseke As Microsoft.Xna.Framework.Audio.SoundEffectInstance
    ''' <summary>
    ''' Each call replaces the shared instance, so Edeet only affects the most recently started
    ''' music.
    ''' </summary>
    Public Shared Sub Plai(ByVal musik As Microsoft.Xna.Framework.Audio.SoundEffect, Optional ByVal looped As Boolean = True, Optional ByVal pitch As Single = 0.0F, Optional ByVal vol As Single = 1.0F)
        mooseke = musik.CreateInstance
        mooseke.IsLooped = looped
        mooseke.Pitch = pitch
        mooseke.Volume = vol
        mooseke.Play()
    End Sub
    ''' <summary>
    ''' State 0 resumes, 1 pauses, 2 stops; other values only set pitch and volume. Plai must run
    ''' first.
    ''' </summary>
    Public Shared Sub Edeet(Optional ByVal state As Integer = 1, Optional ByVal vol As Single = 1.0F, Optional ByVal pitch As Single = 0.0F)
        mooseke.Pitch = pitch
        mooseke.Volume = vol
        Select Case state
            Case Is = 0
                mooseke.Resume()
            Case Is = 1
                mooseke.Pause()
            Case Is = 2
                mooseke.Stop()
        End Select

    End Sub

End Class
