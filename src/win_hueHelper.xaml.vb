' Window that closes itself when the Escape key is released.
Imports System.Windows.Input

Public Class win_hueHelper

  Private Sub win_hueHelper_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
    If e.Key = Key.Escape Then
      Me.Close()
    End If
  End Sub
End Class
