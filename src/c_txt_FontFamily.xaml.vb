' A text box whose text is written on each change into a font-family member of the late-bound
' object in Obj. Menu items fill in an empty value, the presets serif, sans and mono, or a family
' chosen in a dialog. The public fields Obj and mode are read on each change, and while Obj is
' Nothing edits stay in the text box only. Pressing Enter reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class c_txt_FontFamily
    Public Obj As Object
    Public mode As String = ""
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Clearing the text also raises TextChanged, so the empty string is written to Obj like
        ' any other value.
        txt_T.Text = ""
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "serif"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "sans"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "mono"
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        Dim w As New win_FontFamily
        ' ShowDialog blocks until the window closes, so isApply and getFont are read only after
        ' the user has finished choosing.
        w.ShowDialog()
        ' A cancelled dialog leaves the current family unchanged.
        If w.isApply = True Then
            txt_T.Text = w.getFont
        End If
    End Sub

    Private Sub txt_T_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        ' Obj is late-bound, so assigning a member its runtime type lacks throws. With no mode, the
        ' family and base_family properties are probed; a mode names the one member to write.
        If IsNothing(Obj) = False Then
            Dim oType As Type = Obj.GetType()
            ' GetProperty finds only properties, so a public field named family would be skipped
            ' here.
            If mode = "" AndAlso IsNothing(oType.GetProperty("family")) = False Then
                Obj.family = txt_T.Text
            End If
            If mode = "" AndAlso IsNothing(oType.GetProperty("base_family")) = False Then
                Obj.base_family = txt_T.Text
            End If

            ' An empty or unmatched mode adds nothing.
            If mode = "m_theme_core_fg_params_fontfamily" Then
                Obj.m_theme_core_fg_params_fontfamily = txt_T.Text
            ElseIf mode = "m_theme_colhead_fg_params_fontfamily" Then
                Obj.m_theme_colhead_fg_params_fontfamily = txt_T.Text
            ElseIf mode = "m_theme_rowhead_fg_params_fontfamily" Then
                Obj.m_theme_rowhead_fg_params_fontfamily = txt_T.Text
            ElseIf mode = "m_theme__base_family" Then
                Obj.m_theme__base_family = txt_T.Text
            ElseIf mode = "fontfamily" Then
                Obj.fontfamily = txt_T.Text
            ElseIf mode = "family" Then
                Obj.family = txt_T.Text
            ElseIf mode = "title_family" Then
                Obj.title_family = txt_T.Text
            End If
        End If
    End Sub

    Private Sub txt_T_KeyUp_1(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' The run button's handler is called directly with Nothing for sender and args, and
            ' DirectCast throws if the main window is not a MainWindow.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
