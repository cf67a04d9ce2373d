' Edits either the legend title alignment or the legend text alignment of a theme, chosen by the
' type string. Load fills the one text box, TextChanged writes it back, and Enter reruns the plot
' through the main window.
Imports System.Windows.Controls.Primitives

Public Class prop_legend_title_align

    Public CurrentObject As DataClass.CustomTheme

    Public type As String = ""


    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mymain As Norvetix.MainWindow = My.Application.MainWindow
            mymain.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Public Sub Load()
        If type = "legend.title.align" Then
            txt_angle.Text = CurrentObject.legend_title_align
        ElseIf type = "legend.text.align" Then
            txt_angle.Text = CurrentObject.legend_text_align
        End If
    End Sub

    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Any other type is ignored, so nothing is stored unless type is set to one of these two
        ' before the first edit.
        If type = "legend.title.align" Then
            CurrentObject.legend_title_align = txt_angle.Text
        ElseIf type = "legend.text.align" Then
            CurrentObject.legend_text_align = txt_angle.Text
        End If
    End Sub
End Class
