' Edits one margin or spacing setting of a custom theme through a single text box, and the public
' type string picks which of ten properties is read and written. The caller sets CurrentObject and
' type, then calls Load to fill the box. Every later text change writes straight back to that
' property, and pressing Enter reruns the plot on the main window.
Imports System.Windows.Controls.Primitives

Public Class prop_legend_margin

    Public CurrentObject As DataClass.CustomTheme

    Public type As String = ""


    ''' <summary>
    ''' Enter calls the main window's run-plot handler with no sender or arguments, so the plot is
    ''' redrawn using the theme values the text box has already written.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mymain As Norvetix.MainWindow = My.Application.MainWindow
            mymain.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Public Sub Load()
        ' A type string not in this list leaves the box untouched. Setting Text here also raises
        ' TextChanged, which writes the same value back to the property.
        If type = "legend.margin" Then
            txt_angle.Text = CurrentObject.legend_margin
        ElseIf type = "plot.margin" Then
            txt_angle.Text = CurrentObject.plot_margin
        ElseIf type = "panel.spacing.x" Then
            txt_angle.Text = CurrentObject.panel_spacing_x
        ElseIf type = "panel.spacing" Then
            txt_angle.Text = CurrentObject.panel_spacing
        ElseIf type = "panel.spacing.y" Then
            txt_angle.Text = CurrentObject.panel_spacing_y
        ElseIf type = "legend.box.margin" Then
            txt_angle.Text = CurrentObject.legend_box_margin
        ElseIf type = "legend.spacing.x" Then
            txt_angle.Text = CurrentObject.legend_spacing_x
        ElseIf type = "legend.spacing" Then
            txt_angle.Text = CurrentObject.legend_spacing
        ElseIf type = "legend.spacing.y" Then
            txt_angle.Text = CurrentObject.legend_spacing_y
        ElseIf type = "legend.box.spacing" Then
            txt_angle.Text = CurrentObject.legend_box_spacing
        End If
    End Sub

    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Each keystroke stores the raw text without parsing or checking it, so the property holds
        ' whatever expression string was typed, including an empty one.
        If type = "legend.margin" Then
            CurrentObject.legend_margin = txt_angle.Text
        ElseIf type = "plot.margin" Then
            CurrentObject.plot_margin = txt_angle.Text
        ElseIf type = "panel.spacing.x" Then
            CurrentObject.panel_spacing_x = txt_angle.Text
        ElseIf type = "panel.spacing" Then
            CurrentObject.panel_spacing = txt_angle.Text
        ElseIf type = "panel.spacing.y" Then
            CurrentObject.panel_spacing_y = txt_angle.Text
        ElseIf type = "legend.box.margin" Then
            CurrentObject.legend_box_margin = txt_angle.Text
        ElseIf type = "legend.spacing.x" Then
            CurrentObject.legend_spacing_x = txt_angle.Text
        ElseIf type = "legend.spacing" Then
            CurrentObject.legend_spacing = txt_angle.Text
        ElseIf type = "legend.spacing.y" Then
            CurrentObject.legend_spacing_y = txt_angle.Text
        ElseIf type = "legend.box.spacing" Then
            CurrentObject.legend_box_spacing = txt_angle.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        ' The menu presets match by substring: legend.box.margin gets four 2 cm sides, and
        ' legend.spacing.x gets a single 0.2 cm value. The new text is stored through TextChanged.
        If type.Contains("margin") Then
            txt_angle.Text = "unit(x=c(2, 2, 2, 2), units=""cm"")"
        ElseIf type.Contains("spacing") Then
            txt_angle.Text = "unit(x=c(0.2), units=""cm"")"
        End If

    End Sub
End Class
