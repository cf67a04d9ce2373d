' Keeps a running text log for the application. ReloadLog runs its update through the window's
' dispatcher, so it can be called from any thread, and may play a sound, while the menu handler
' empties the box.
Imports System.Windows

Class cLog

    Private mpl As System.Windows.Media.MediaPlayer

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            txt.Text = ""
        Catch ex As Exception

        End Try
    End Sub

    Public Sub ReloadLog(Text As String)
        ' Any exception from the dispatcher call, the append or the sound is swallowed, so logging
        ' never throws to the caller.
        Try
            Me.Dispatcher.Invoke(Sub()
                                     ' Each message gets its own trailing line break, so
                                     ' successive calls stack one message per line.
                                     txt.Text = txt.Text & Text & vbNewLine
                                     'Ton Log bei Meldung
                                     If My.Application.Norvetix_settings.Sound_Log Then
                                         ' One player is kept and reused for each message while
                                         ' Sound_Log is on.
                                         If mpl Is Nothing Then
                                             mpl = New System.Windows.Media.MediaPlayer
                                             mpl.Open(New Uri(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "beep-Log.wav")))
                                         End If
                                         ' Rewinding first makes a sound that already finished, or
                                         ' is still playing, start again from the beginning for
                                         ' each message.
                                         mpl.Position = System.TimeSpan.Zero
                                         mpl.Play()
                                     End If

                                 End Sub)
        Catch ex As Exception

        End Try

    End Sub

End Class
