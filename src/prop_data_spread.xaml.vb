' Property panel for a data_spread step. On first load it copies the step's separator, fill,
' convert and drop settings into the controls. It also fills the key and value combo boxes with
' the final columns of the nearest earlier enabled step that has columns. After that, each change
' handler writes its control's value back to CurrentObject, and the firstLoad flag stops those
' handlers from writing while the controls are being filled.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_data_spread

    Dim firstLoad As Boolean = True
    Public CurrentObject As DataProcClass.data_spread
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then

            ' Pressing Enter reruns the plot through the main window's plot definition.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub prop_data_spread_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then

            txt_sep.Text = CurrentObject.sep
            txt_fill.Text = CurrentObject.fill
            If CurrentObject.convert Then
                chb_convert.IsChecked = True
            Else
                chb_convert.IsChecked = False
            End If
            If CurrentObject.drop Then
                chb_drop.IsChecked = True
            Else
                chb_drop.IsChecked = False

            End If
            Dim ar As New List(Of String)
            Dim i As Integer = 0



            ' i is this step's position in its parent's list; at position 0 or below, the combo
            ' boxes get no items.
            i = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            Dim final_index As Integer
            If i > 0 Then
                ' Scans backwards for the closest enabled step with at least one final column. If
                ' none qualifies, final_index keeps its default 0, so the first step's columns are
                ' listed.
                For  j As Integer = i -1 To 0 step -1
                        If CurrentObject.parent.Objects(j).IsEnabled And CurrentObject.parent.Objects(j).Info.Final_Columns.Count > 0 Then
                               final_index = j
                               Exit For
                        End If
                Next


                For j As Integer = 0 To CurrentObject.parent.Objects(final_index).Info.Final_Columns.count - 1
                    ar.Add(CurrentObject.parent.Objects(final_index).Info.Final_Columns(j))
                Next

                ' Both combo boxes share the same list instance.
                cb_key.ItemsSource = ar
                cb_value.ItemsSource = ar
                ' A saved key is reselected only if it still names an available column; otherwise
                ' the box stays unselected.
                If CurrentObject.key <> "" AndAlso ar.Contains(CurrentObject.key) Then
                    cb_key.SelectedItem = CurrentObject.key
                End If

                If CurrentObject.value <> "" AndAlso ar.Contains(CurrentObject.value) Then
                    cb_value.SelectedItem = CurrentObject.value
                End If


            End If
            ' Cleared last, so the change events raised while filling the controls above are not
            ' written back.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_key_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.key = cb_key.SelectedItem
        End If

    End Sub

    Private Sub txt_value_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.value = cb_value.SelectedItem
        End If

    End Sub

    Private Sub txt_fill_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fill = txt_fill.Text
        End If
    End Sub

    Private Sub chb_drop_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = True
        End If
    End Sub

    Private Sub chb_drop_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = False
        End If
    End Sub

    Private Sub chb_convert_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.convert = True
        End If
    End Sub

    Private Sub chb_convert_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.convert = False
        End If
    End Sub

    Private Sub txt_sep_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.sep = txt_sep.Text
        End If
    End Sub
End Class
