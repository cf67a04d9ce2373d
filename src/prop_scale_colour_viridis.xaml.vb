' Shows a viridis colour scale object's settings in WPF controls and writes each edit back to that
' object. The Loaded handler fills the controls once, guarded by firstLoad, and hands the shared
' scale settings to the nested scale_prop panel. The change handlers then copy control values into
' CurrentObject. Guide and discrete are kept in step with each other, and pressing Enter re-runs
' the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Class prop_scale_colour_viridis
    Public CurrentObject As Object
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Loaded can fire more than once, but the controls are filled only on the first call, so later
    ''' loads don't overwrite edits.
    ''' </summary>
    Private Sub prop_scale_colour_viridis_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' The nested panel must receive the object before LoadGUI builds its controls from it.
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            'specific
            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_na_value.Mode = "na.value"
            txt_na_value.Obj = CurrentObject
            txt_alpha.Text = CurrentObject.alpha
            txt_begin.Text = CurrentObject.begin
            txt_end.Text = CurrentObject._end
            If CurrentObject.direction Then
                chb_reversed.IsChecked = True
            Else
                chb_reversed.IsChecked = False
            End If
            If CurrentObject.discrete Then
                chb_discrete.IsChecked = True
            Else
                chb_discrete.IsChecked = False
            End If
            ' Option letters A to D map to indexes 0 to 3; any other value leaves the current
            ' selection unchanged.
            If CurrentObject._option = "A" Then
                cb_option.SelectedIndex = 0
            ElseIf CurrentObject._option = "B" Then
                cb_option.SelectedIndex = 1
            ElseIf CurrentObject._option = "C" Then
                cb_option.SelectedIndex = 2
            ElseIf CurrentObject._option = "D" Then
                cb_option.SelectedIndex = 3
            End If
            ' Any guide other than "colourbar", such as "legend", selects index 1.
            If CurrentObject.guide = "colourbar" Then
                cb_guide.SelectedIndex = 0
            Else
                cb_guide.SelectedIndex = 1
            End If
            ' firstLoad is cleared only after every control is filled, so both SelectionChanged
            ' handlers ignore the selections made above.
            firstLoad = False
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub cb_guide_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If firstLoad = False Then
            ' Index 0 (colourbar) unchecks discrete and index 1 (legend) checks it. The checkbox
            ' handlers set the same index back, which raises no further change, so the exchange
            ' stops.
            If cb_guide.SelectedIndex = 0 Then
                CurrentObject.guide = "colourbar"
                chb_discrete.IsChecked = False
            Else
                CurrentObject.guide = "legend"
                chb_discrete.IsChecked = True
            End If
        End If
    End Sub
    Private Sub txt_alpha_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.alpha = txt_alpha.Text
    End Sub
    Private Sub txt_txt_begin_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.begin = txt_begin.Text
    End Sub
    Private Sub txt_end_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject._end = txt_end.Text
    End Sub
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.direction = True
    End Sub
    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.direction = False
    End Sub
    Private Sub chb_discrete_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.discrete = True
        cb_guide.SelectedIndex = 1
    End Sub
    Private Sub chb_discrete_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.discrete = False
        cb_guide.SelectedIndex = 0
    End Sub
    Private Sub cb_option_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If firstLoad = False Then
            ' This reverses the mapping in the Loaded handler: index 2, for example, stores "C".
            If cb_option.SelectedIndex = 0 Then
                CurrentObject._option = "A"
            ElseIf cb_option.SelectedIndex = 1 Then
                CurrentObject._option = "B"
            ElseIf cb_option.SelectedIndex = 2 Then
                CurrentObject._option = "C"
            ElseIf cb_option.SelectedIndex = 3 Then
                CurrentObject._option = "D"
            End If
        End If
    End Sub
End Class
