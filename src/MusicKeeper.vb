Public Class MusicKeeper
    Public Shared Instance As Microsoft.Xna.Framework.Audio.SoundEffectInstance
    ''' <summary>
    ''' Each call replaces the shared instance, so Edit only affects the most recently started
    ''' music.
    ''' </summary>
    Public Shared Sub Play(ByVal music As Microsoft.Xna.Framework.Audio.SoundEffect, Optional ByVal looped As Boolean = True, Optional ByVal pitch As Single = 0.0F, Optional ByVal vol As Single = 1.0F)
        Instance = music.CreateInstance
        Instance.IsLooped = looped
        Instance.Pitch = pitch
        Instance.Volume = vol
        Instance.Play()
    End Sub
    ''' <summary>
    ''' State 0 resumes, 1 pauses, 2 stops; other values only set pitch and volume. Play must run
    ''' first.
    ''' </summary>
    Public Shared Sub Edit(Optional ByVal state As Integer = 1, Optional ByVal vol As Single = 1.0F, Optional ByVal pitch As Single = 0.0F)
        Instance.Pitch = pitch
        Instance.Volume = vol
        Select Case state
            Case Is = 0
                Instance.Resume()
            Case Is = 1
                Instance.Pause()
            Case Is = 2
                Instance.Stop()
        End Select

    End Sub

End Class
