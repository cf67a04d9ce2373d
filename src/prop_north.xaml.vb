' Shows the editable settings of one `north` object and writes edits back to it. On the first
' Loaded event it fills the combos and text boxes from CurrentObject. After that, change handlers
' copy each edit straight into CurrentObject. The firstLoad flag keeps the data and symbol
' handlers from acting while the form is being filled. Pressing Enter in the data box runs the
' plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Threading
Imports DataClass


Partial Public Class prop_north

    Property CurrentObject As north
    ''' <summary>
    ''' Cleared at the end of the first load, so reloading the control never refills it and the
    ''' guarded handlers start acting only after that.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_north_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            Dim lst_strDataTable As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst_strDataTable.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst_strDataTable
            cb_Data.SelectedItem = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_Data.txt_T.Text = CurrentObject.Data
            ' Location is stored with literal quote characters, so """topright""" is the
            ' ten-character text "topright" with the quotes. Any other value leaves cb_location
            ' unselected.
            If CurrentObject.location = """topright""" Then
                cb_location.SelectedIndex = 0
            ElseIf CurrentObject.location = """topleft""" Then
                cb_location.SelectedIndex = 1
            ElseIf CurrentObject.location = """bottomright""" Then
                cb_location.SelectedIndex = 2
            ElseIf CurrentObject.location = """bottomleft""" Then
                cb_location.SelectedIndex = 3
            End If
            txt_scale.Text = CurrentObject.scale
            ' Symbol is stored 1-based while the combo index is 0-based, so symbol 3 selects index
            ' 2.
            cb_symbol.SelectedIndex = CurrentObject.symbol - 1
            txt_x_min.Text = CurrentObject.x_min
            txt_x_max.Text = CurrentObject.x_max
            txt_y_min.Text = CurrentObject.y_min
            txt_y_max.Text = CurrentObject.y_max
            txt_anchor.Text = CurrentObject.anchor
            firstLoad = False
        End If
    End Sub
    ''' <summary>
    ''' Enter starts a plot run by calling the plot definition's run handler with no sender or
    ''' arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub txt_anchor_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.anchor = txt_anchor.Text
    End Sub
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_Data.SelectedIndex < 0 Then Exit Sub
        ' Copies the chosen data set name into the data box. The reset to -1 lets the same name be
        ' picked again, and the handler call it triggers stops at the guard above.
        txt_Data.txt_T.Text = cb_Data.SelectedItem
        cb_Data.SelectedIndex = -1
    End Sub
    Private Sub cb_location_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_location.SelectedIndex = 0 Then
            CurrentObject.location = """topright"""
        ElseIf cb_location.SelectedIndex = 1 Then
            CurrentObject.location = """topleft"""
        ElseIf cb_location.SelectedIndex = 2 Then
            CurrentObject.location = """bottomright"""
        ElseIf cb_location.SelectedIndex = 3 Then
            CurrentObject.location = """bottomleft"""
        End If
    End Sub
    Private Sub txt_scale_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.scale = txt_scale.Text
    End Sub
    Private Sub cb_symbol_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_symbol.SelectedIndex < 0 Then Exit Sub
        ' Maps the index back to 1-based, so index 0 stores symbol 1.
        CurrentObject.symbol = cb_symbol.SelectedIndex + 1
    End Sub
    Private Sub txt_x_min_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.x_min = txt_x_min.Text
    End Sub
    Private Sub txt_x_max_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.x_max = txt_x_max.Text
    End Sub
    Private Sub txt_y_min_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.y_min = txt_y_min.Text
    End Sub
    Private Sub txt_y_max_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.y_max = txt_y_max.Text
    End Sub
    ''' <summary>
    ''' Fills the anchor box with a fixed expression, and txt_anchor_TextChanged then copies it into
    ''' CurrentObject.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_anchor.Text = "c(x = -46.4, y = -23.9)"
    End Sub
End Class
