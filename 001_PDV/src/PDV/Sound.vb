' Passes the given file path to PlaySoundFile on a new SoundClass each call.
Namespace Pdv
Module Sound
    Sub playSound(ByVal wavfile As String)
        Dim p As New SoundClass
        p.PlaySoundFile(wavfile)
    End Sub
End Module
End Namespace
