' Binds a property panel to a date-rollback step object, CurrentObject, which must be set before
' the panel loads. On first load, it copies the new column name and both flags into the controls.
' It also fills the column box with the output columns of the nearest earlier enabled step.
' Afterwards, each control's change handler writes straight back to CurrentObject, and pressing
' Enter in a bound text box reruns the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation

Public Class prop_date_rollback
    Public CurrentObject As DataProcClass.date_rollback
    ''' <summary>
    ''' Holds handler write-back off until Loaded has filled the controls, and keeps a repeated
    ''' Loaded from refilling them.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If (e.Key = Key.Return) Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_date_rollback_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_col_name.Text = CurrentObject.colNAme

            If CurrentObject.roll_to_first = True Then
                chb_roll_to_first.IsChecked = True
            Else
                chb_roll_to_first.IsChecked = False
            End If

            If CurrentObject.preserve_hms = True Then
                chb_preserve_hms.IsChecked = True
            Else
                chb_preserve_hms.IsChecked = False
            End If

            Dim lstColumns As New List(Of String)
            Dim index As Integer = 0
            Dim preIndex As Integer = 0
            ' An index of 0 or -1 skips the column list entirely, leaving col unchanged.
            index = CurrentObject.parent.Objects.IndexOf(CurrentObject)

            If index > 0 Then
                ' Searches backwards for the nearest earlier enabled step that has columns,
                ' falling back to step 0 when none qualifies. For example, at index 2 with step 1
                ' disabled, step 0 is used.
                For i As Integer = index - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        preIndex = i
                        Exit For
                    End If
                Next
                For i As Integer = 0 To CurrentObject.parent.Objects(preIndex).Info.Final_Columns.count - 1
                    lstColumns.Add(CurrentObject.parent.Objects(preIndex).Info.Final_Columns(i))
                Next

                cb_col.ItemsSource = lstColumns

                ' An empty col also takes this path, so any value not among the offered columns,
                ' empty included, ends up as an empty string.
                If lstColumns.Contains(CurrentObject.col) Then
                    cb_col.SelectedItem = CurrentObject.col
                Else
                    CurrentObject.col = ""
                End If
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub cb_col_name_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.col = cb_col.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = txt_col_name.Text
        End If
    End Sub

    ''' <summary>
    ''' Each checkbox's Checked and Unchecked pair keeps its flag equal to the box state once
    ''' loading has finished.
    ''' </summary>
    Private Sub chb_roll_to_first_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.roll_to_first = True
        End If
    End Sub

    Private Sub chb_roll_to_first_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.roll_to_first = False
        End If
    End Sub

    Private Sub chb_preserve_hms_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.preserve_hms = True
        End If
    End Sub

    Private Sub chb_preserve_hms_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.preserve_hms = False
        End If
    End Sub
End Class
