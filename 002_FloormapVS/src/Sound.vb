''' <summary>
''' Plays the click that confirms an edit, such as a point added to a defect outline, without
''' waiting for it. A missing file throws to the caller (every caller ignores that); a file that
''' cannot be played, or no sound device, is ignored on the playing thread, since Mono would end
''' the program for an error left on its own asynchronous Play.
''' </summary>
Public Class Sound

    Public Sub PlaySoundFile(ByVal FileName As String)
        Dim Player As New System.Media.SoundPlayer(FileName)
        Player.Load()
        Dim PlayThread As New System.Threading.Thread(
            Sub()
                Try
                    Player.PlaySync()
                Catch
                End Try
            End Sub)
        PlayThread.IsBackground = True
        PlayThread.Start()
    End Sub

End Class
