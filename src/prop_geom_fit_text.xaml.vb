' A WPF property panel that edits one geom_fit_text object held in CurrentObject. On the first
' Loaded event it copies the object's fields into checkboxes, combo boxes and text boxes, and
' passes the object and its aes to the txt_StatPos and dataAES child controls. After that, each
' control's change handler writes straight back to the object. CurrentObject must be set before
' the panel loads, because the load handler and the change handlers dereference it. Legend and
' placement are converted to and from combo indices by fixed string tables that must match the
' item order of those combo boxes.
Imports System.Windows.Controls

Public Class prop_geom_fit_text

    Private _CurrentObject As DataClass.geom_fit_text

    Public Property CurrentObject() As DataClass.geom_fit_text
        Get
            Return Me._CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_fit_text)
            Me._CurrentObject = value
        End Set
    End Property


    ''' <summary>
    ''' Guards the one-time copy from object to controls, so a later Loaded event does not overwrite
    ''' edits. It also keeps cb_place_SelectionChanged from writing back while that copy runs.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Private Sub prop_geom_fit_text_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then

            'run object integration 

            txt_StatPos.objs = Me.CurrentObject
            ' The child control is given the whole object and then rebuilds its display from it.
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = Me.CurrentObject.aes
            dataAES.RefreshGUI()


            If Me.CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If Me.CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' show_legend is stored as the literal text NA, FALSE or TRUE. Any other value leaves
            ' the combo's current selection untouched.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If


            ' Padding is free text, kept verbatim as an expression such as grid::unit(1, "mm").
            cb_padding_x.Text = CurrentObject.padding_x

            cb_padding_y.Text = CurrentObject.padding_y

            ' place is stored with its double quotes included, so each comparison must include
            ' them. For example, the text "topleft" with its quotes maps to index 5. An unmatched
            ' value leaves the selection unchanged.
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
            ElseIf CurrentObject.place = """topcentre""" Then
                cb_place.SelectedIndex = 7
            ElseIf CurrentObject.place = """left""" Then
                cb_place.SelectedIndex = 8
            ElseIf CurrentObject.place = """right""" Then
                cb_place.SelectedIndex = 9
            End If

            txt_min_size.Text = CurrentObject.min_size


            If CurrentObject.grow Then
                chb_grow.IsChecked = True
            Else
                chb_grow.IsChecked = False
            End If

            If CurrentObject.reflow Then
                chb_reflow.IsChecked = True
            Else
                chb_reflow.IsChecked = False
            End If
            ' Cleared only after every field has been copied, so the whole copy runs with
            ' FirstLoad still True.
            FirstLoad = False
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        ' This is the reverse of the mapping done on load. An index of -1 (no selection) leaves
        ' show_legend as it was.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub


    Private Sub chb_inheritAes_Checked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub txt_Data_KeyUp(sender As System.Object, e As System.Windows.Input.KeyEventArgs)
        ' Pressing Enter runs the plot by calling the main window's run button handler directly
        ' with Nothing arguments. This requires the application's MainWindow to be of type
        ' MainWindow.
        If e.Key = Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_StatPos_StatChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_StatPos.StatChanged
        ' Keeps the aesthetics panel in step after txt_StatPos reports a stat change.
        dataAES.RefreshGUI()
    End Sub

    Private Sub MenuItem_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' Only fills the padding box with a default unit. padding_x itself is updated by
        ' cb_padding_x_TextChanged, not here.
        cb_padding_x.Text = "grid::unit(1, ""mm"")"
    End Sub

    Private Sub cb_padding_x_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.padding_x = cb_padding_x.Text
    End Sub

    Private Sub cb_padding_y_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.padding_y = cb_padding_y.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As System.Object, e As System.Windows.RoutedEventArgs)
        cb_padding_y.Text = "grid::unit(1, ""mm"")"
    End Sub

    Private Sub cb_place_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not FirstLoad Then '- required for loading the correct placement parameter on GUI loading
            ' Index n gives the nth quoted placement string, in the same order as the table used
            ' on load.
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
                CurrentObject.place = """topcentre"""
            ElseIf cb_place.SelectedIndex = 8 Then
                CurrentObject.place = """left"""
            ElseIf cb_place.SelectedIndex = 9 Then
                CurrentObject.place = """right"""
            End If
        End If
    End Sub

    Private Sub txt_min_size_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        ' min_size is stored as raw text, without any numeric check.
        CurrentObject.min_size = txt_min_size.Text
    End Sub

    ''' <summary>
    ''' Checked and Unchecked come in pairs, so the boolean follows the checkbox in both directions.
    ''' </summary>
    Private Sub chb_grow_Checked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.grow = True
    End Sub

    Private Sub chb_grow_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.grow = False
    End Sub

    Private Sub chb_reflow_Checked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.reflow = True
    End Sub

    Private Sub chb_reflow_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.reflow = False
    End Sub
End Class
