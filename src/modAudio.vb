''' <summary>
''' App sounds outside the game screen. They play through the same host player as the in-game
''' clips, whose file names are relative to app\sound, so the "app\sound\" prefix the callers
''' pass is dropped.
''' </summary>
Module modAudio

    ''' <summary>
    ''' Plays a file once, only while app sounds are on (g_iSound = 1).
    ''' </summary>
    Public Sub PlayNonLoopSound(ByVal sFile As String)
        If g_iSound = 1 Then
            g_webUI.Audio.play(Replace(sFile, "app\sound\", ""), False)
        End If
    End Sub

    ''' <summary>
    ''' Stops every sound, looping or not.
    ''' </summary>
    Public Sub StopAllSounds()
        g_webUI.Audio.stopAll()
    End Sub

    ''' <summary>
    ''' Stops only the sounds started with looping on (the in-game ambience).
    ''' </summary>
    Public Sub StopAllLoopSounds()
        g_webUI.Audio.stopLooping()
    End Sub

End Module
