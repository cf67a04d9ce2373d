' Turns the save form into an R ggsave call and sends it on. The save button opens a file dialog,
' builds the call from the chosen path, PlotName and the form fields, passes it to
' Functions.StreamInput and closes the window. On load, width and height are filled in from the
' active plot's pixel size, converted to centimetres.
Imports System.Windows

Public Class win_SavePlot
    Public PlotName As String

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_Click_2(sender As Object, e As RoutedEventArgs)
        Try
            Dim SaveFileDialog As New System.Windows.Forms.SaveFileDialog
            SaveFileDialog.Title = "Save Your Plot"
            SaveFileDialog.Filter = "Encapsulated PostScript (*.eps)|*.eps|LaTeX source file (*.tex)|*.tex|Portable Document Format (*.pdf)|*.pdf|JPEG image file (*.jpeg)|*.jpeg|TIFF image file (*.tiff)|*.tiff|PNG image file (*.png)|*.png|BMP image file (*.bmp)|*.bmp|SVG image file (*.svg)|*.svg|WMF image file (*.wmf)|*.wmf"
            ' FilterIndex counts from 1, so 6 preselects the PNG entry.
            SaveFileDialog.FilterIndex = 6
            SaveFileDialog.RestoreDirectory = True

            If SaveFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim Code As String = "ggsave("
                ' Backslashes become forward slashes so R does not read them as escapes inside the
                ' quoted path.
                Code += """" & SaveFileDialog.FileName.ToString.Replace("\", "/") & """, "
                ' PlotName is inserted without quotes, so R reads it as an expression such as an
                ' object name.
                Code += "plot = " & PlotName & ", "

                ' Scale, width, height and dpi are copied into the call verbatim from their text
                ' boxes.
                Code += "scale = " & txt_scale.Text & ", "

                Code += "width = " & txt_width.Text & ", "
                Code += "height = " & txt_height.Text & ", "

                ' With no unit selected (index -1), no units argument is written.
                If cb_Unit.SelectedIndex = 0 Then
                    Code += "units = c(""in""), "

                ElseIf cb_Unit.SelectedIndex = 1 Then
                    Code += "units = c(""cm""), "

                ElseIf cb_Unit.SelectedIndex = 2 Then
                    Code += "units = c(""mm""), "
                End If

                Code += "dpi = " & txt_dpi.Text & ", "

                If cb_LimitSize.IsChecked Then
                    Code += "limitsize = TRUE)"
                Else
                    Code += "limitsize = FALSE)"
                End If

                ' The CR LF pair ends the line so the call is sent as a complete command.
                Functions.StreamInput(Code & Chr(13) & Chr(10))
                Me.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub win_SavePlot_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Not IsNothing(Functions.ActivePlot) Then
            ' Both sizes must be positive; otherwise the width and height boxes keep their
            ' existing values.
            If Functions.ActivePlot.px_h > 0 And Functions.ActivePlot.px_w > 0 Then
                ' 37.795 pixels per centimetre is 96 px per inch divided by 2.54. This matches the
                ' cm unit preselected in cb_Unit. For example, 756 px becomes 20 cm. The invariant
                ' culture keeps the decimal point R needs.
                txt_width.Text = Math.Round(Functions.ActivePlot.px_w / 37.79527559055118, 2).ToString(Globalization.CultureInfo.InvariantCulture)
                txt_height.Text = Math.Round(Functions.ActivePlot.px_h / 37.79527559055118, 2).ToString(Globalization.CultureInfo.InvariantCulture)

            End If
        End If
    End Sub
End Class
