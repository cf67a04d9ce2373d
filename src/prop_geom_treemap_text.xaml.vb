' A WPF options panel for a treemap text geom that edits the late-bound CurrentObject. On its
' first Loaded event it copies the object's flags, legend mode, padding, place, minimum size and
' the grow and reflow flags into the controls. It also hands the object to the stat/position and
' aesthetics sub-editors. After that, each control's handler writes its value straight back to the
' object. FirstLoad is the shared state between the two directions: it limits filling to once and
' keeps the place handler from writing while the controls are being filled.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Class prop_geom_treemap_text

    ''' <summary>
    ''' Declared without a type, so every member access on it is resolved at run time; it must be
    ''' assigned before Loaded fires, because the load handler reads it unconditionally.
    ''' </summary>
    Public Property CurrentObject

    Dim FirstLoad As Boolean = True

    ''' <summary>
    ''' Loaded can be raised again when the panel is re-attached, so the FirstLoad check keeps later
    ''' loads from overwriting edits already in the controls.
    ''' </summary>
    Private Sub prop_geom_treemap_text_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            ' The stat/position editor receives the whole object, while the aesthetics editor
            ' below receives only its aes member.
            Me.txt_StatPos.objs = CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.dataAES.m_geom = CurrentObject.aes
            Me.dataAES.RefreshGUI()

            If CurrentObject.fixed = True Then
                chb_fixed.IsChecked = True
            Else
                chb_fixed.IsChecked = False
            End If
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If
            ' Only the three literal strings are recognised; any other stored value leaves the
            ' combo box on whatever item it already shows.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            cb_padding_x.Text = CurrentObject.padding_x
            cb_padding_y.Text = CurrentObject.padding_y
            ' Stored place values include their quote characters: the text "topleft", quotes and
            ' all, selects index 5. These indexes must match both the item order in the combo box
            ' and the reverse mapping in cb_place_SelectionChanged.
            If CurrentObject.place = """bottom""" Then
                cb_place.SelectedIndex = 0
            ElseIf CurrentObject.place = """bottomleft""" Then
                cb_place.SelectedIndex = 1
            ElseIf CurrentObject.place = """bottomright""" Then
                cb_place.SelectedIndex = 2
            ElseIf CurrentObject.place = """centre""" Then
                cb_place.SelectedIndex = 3
            ElseIf CurrentObject.place = """top""" Then
                cb_place.SelectedIndex = 4
            ElseIf CurrentObject.place = """topleft""" Then
                cb_place.SelectedIndex = 5
            ElseIf CurrentObject.place = """topright""" Then
                cb_place.SelectedIndex = 6
            ElseIf CurrentObject.place = """left""" Then
                cb_place.SelectedIndex = 7
            ElseIf CurrentObject.place = """right""" Then
                cb_place.SelectedIndex = 8
            End If
            txt_min_size.Text = CurrentObject.min_size
            If CurrentObject.grow = True Then
                chb_grow.IsChecked = True
            Else
                chb_grow.IsChecked = False
            End If

            If CurrentObject.reflow = True Then
                chb_reflow.IsChecked = True
            Else
                chb_reflow.IsChecked = False
            End If
            ' Cleared only after every control has been filled, so place selection changes raised
            ' during the fill are not written back.
            FirstLoad = False
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' This is the inverse of the load mapping; an index of -1 (no selection) matches no branch and
    ''' leaves show_legend unchanged.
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

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub
    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Pressing Enter runs the plot by calling the main window's run-button handler directly, with
    ''' no sender or event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The aesthetics editor is refreshed after a stat change so its displayed options follow the
    ''' new stat.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub

    Private Sub chb_fixed_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.fixed = True
    End Sub

    Private Sub chb_fixed_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.fixed = False
    End Sub

    ''' <summary>
    ''' Inserts a default unit expression; the resulting TextChanged event stores it in padding_x,
    ''' as the y menu does for padding_y.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        cb_padding_x.Text = "grid::unit(1, ""mm"")"
    End Sub

    ''' <summary>
    ''' Every keystroke stores the raw text unvalidated, so partial or empty input goes into the
    ''' object as typed.
    ''' </summary>
    Private Sub cb_padding_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.padding_x = cb_padding_x.Text
    End Sub

    Private Sub cb_padding_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.padding_y = cb_padding_y.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        cb_padding_y.Text = "grid::unit(1, ""mm"")"
    End Sub

    ''' <summary>
    ''' Skipped until loading finishes, so selection events raised while the load handler fills
    ''' cb_place cannot change place; indexes 0 to 8 map back to the same quoted strings the loader
    ''' matched.
    ''' </summary>
    Private Sub cb_place_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_place.SelectedIndex = 0 Then
                CurrentObject.place = """bottom"""
            ElseIf cb_place.SelectedIndex = 1 Then
                CurrentObject.place = """bottomleft"""
            ElseIf cb_place.SelectedIndex = 2 Then
                CurrentObject.place = """bottomright"""
            ElseIf cb_place.SelectedIndex = 3 Then
                CurrentObject.place = """centre"""
            ElseIf cb_place.SelectedIndex = 4 Then
                CurrentObject.place = """top"""
            ElseIf cb_place.SelectedIndex = 5 Then
                CurrentObject.place = """topleft"""
            ElseIf cb_place.SelectedIndex = 6 Then
                CurrentObject.place = """topright"""
            ElseIf cb_place.SelectedIndex = 7 Then
                CurrentObject.place = """left"""
            ElseIf cb_place.SelectedIndex = 8 Then
                CurrentObject.place = """right"""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The text is stored as typed with no numeric check, so an empty or non-numeric entry is kept
    ''' unchanged.
    ''' </summary>
    Private Sub txt_min_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.min_size = txt_min_size.Text
    End Sub

    Private Sub chb_grow_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.grow = True
    End Sub

    Private Sub chb_grow_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.grow = False
    End Sub

    Private Sub chb_reflow_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.reflow = True
    End Sub

    Private Sub chb_reflow_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.reflow = False
    End Sub
End Class
