' Property panel shared by several ridgeline-style geoms. On first load it copies a late-bound
' geom object's settings into the controls and shows only the options that apply to that geom's
' Text, then writes each control change back to the object. The stat/position editor gets the
' object and the aesthetics editor its aes, and a stat change redraws the aesthetics editor.
' Checkbox handlers ignore events while FirstLoad is still True, so setting the boxes during load
' writes nothing back.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Automation
Imports System.Windows.Media.Animation
Imports System.Windows.Input


Public Class prop_geom_joy
    ''' <summary>
    ''' Typed As Object, so every member used here (aes, na_rm, show_legend, Text, gradient_lwd,
    ''' panel_scaling) is resolved at run time. An object lacking one of them fails only when that
    ''' line runs.
    ''' </summary>
    Public Property CurrentObject As Object

    ''' <summary>
    ''' Besides limiting the load copy to the first Loaded event, this flag keeps the checkbox
    ''' handlers from writing to CurrentObject while the load code sets IsChecked.
    ''' </summary>
    Private FirstLoad As Boolean = True


    Private Sub prop_geom_joy_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            Me.txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            ' An unrecognised legend string leaves the combo selection untouched.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' The gradient line-width and panel-scaling controls all start hidden. The checks
            ' below show them only for geoms whose Text matches.
            lbl_gradient_lwd.Visibility = System.Windows.Visibility.Collapsed
            txt_gradient_lwd.Visibility = System.Windows.Visibility.Collapsed
            img_gradient_lwd.Visibility = System.Windows.Visibility.Collapsed

            chb_panel_scaling.Visibility = System.Windows.Visibility.Collapsed
            img_panel_scaling.Visibility = System.Windows.Visibility.Collapsed

            ' For example, Text "geom_density_ridges_gradient" passes both this test and the next,
            ' so it shows line width and panel scaling, while "geom_ridgeline" passes neither and
            ' shows both hidden.
            If CurrentObject.Text = "geom_ridgeline_gradient" Or CurrentObject.Text = "geom_density_ridges_gradient" Then
                lbl_gradient_lwd.Visibility = System.Windows.Visibility.Visible
                txt_gradient_lwd.Visibility = System.Windows.Visibility.Visible
                img_gradient_lwd.Visibility = System.Windows.Visibility.Visible
                ' Only these gradient geoms have gradient_lwd read, so other geom types never need
                ' that member.
                txt_gradient_lwd.Text = CurrentObject.gradient_lwd
            End If

            If CurrentObject.Text = "geom_density_ridges" Or CurrentObject.Text = "geom_density_ridges_gradient" Or CurrentObject.Text = "geom_density_ridges2" Then
                chb_panel_scaling.Visibility = System.Windows.Visibility.Visible
                img_panel_scaling.Visibility = System.Windows.Visibility.Visible

                ' Read only for the density-ridges geoms, which are the only ones shown the
                ' panel-scaling box.
                If CurrentObject.panel_scaling Then
                    chb_panel_scaling.IsChecked = True
                Else
                    chb_panel_scaling.IsChecked = False
                End If
            End If

            FirstLoad = False
        End If
    End Sub

    Private Sub chb_panel_scaling_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            CurrentObject.panel_scaling = True
        End If
    End Sub

    Private Sub txt_StatPos_StatChanged(sender As Object, e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub chb_panel_scaling_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            CurrentObject.panel_scaling = False
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            CurrentObject.na_rm = True
        End If
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            CurrentObject.na_rm = False
        End If
    End Sub

    ''' <summary>
    ''' Index 0 gives "NA", 1 gives "FALSE" and 2 gives "TRUE". Unlike the checkbox handlers this
    ''' has no FirstLoad guard.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter runs the plot through the main window's run-plot handler, passing Nothing for
        ' sender and arguments.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies the text into gradient_lwd with no numeric check and no FirstLoad guard.
    ''' </summary>
    Private Sub cb_gradient_lwd_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.gradient_lwd = txt_gradient_lwd.Text
    End Sub

End Class
