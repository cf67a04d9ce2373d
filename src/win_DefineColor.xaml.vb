' Dialog that builds an R color vector: each add click appends the picker's color as a quoted hex
' string, and Apply sets IsApply and wraps the list in c(...) in ReturnCode.
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Windows.Controls
Public Class win_DefineColor
  Public IsApply As Boolean = False
  Public ReturnCode As String = ""
  Private FirstLoad As Boolean = True

  Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
    Me.Close()
  End Sub

  Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
    IsApply = True
    ReturnCode = "c(" & txt.Text & ")"
    Me.Close()
  End Sub

  Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
    If txt.Text <> "" Then
      ' Color.ToString gives "#AARRGGBB"; Substring(3) drops "#" and alpha, so "#FF336699" adds
      ' "#336699".
      txt.Text &= ", ""#" & colorPicker.SelectedColor.ToString.Substring(3) & """"
    Else
      txt.Text = """#" & colorPicker.SelectedColor.ToString.Substring(3) & """"
    End If
  End Sub

  Private Sub colorPicker_SelectedColorChanged(sender As Object, e As Windows.RoutedPropertyChangedEventArgs(Of Windows.Media.Color)) Handles colorPicker.SelectedColorChanged
    ' Keeps the alpha fully opaque, because the alpha digits are dropped from the text.
    If colorPicker.A < &HFF Then colorPicker.A = &HFF
  End Sub
End Class
