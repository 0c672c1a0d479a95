Namespace Pdv
''' <summary>
''' Plays a .wav file without waiting for it to end.
''' </summary>
Public Class SoundClass
    Public Sub PlaySoundFile(ByVal wavfile As String)
        If Not IO.File.Exists(wavfile) Then Exit Sub
        Dim Player As New System.Media.SoundPlayer(wavfile)
        Player.Play()
    End Sub
End Class
End Namespace
