' Edits the settings of one sampling step held in CurrentObject (size, replace flag and weight
' column), showing them on load and writing each control change back to the object. The weight
' choices come from the output columns of the nearest earlier enabled step in the parent's Objects
' list. The firstLoad flag makes this population happen once and stops the change handlers from
' writing back while the controls are being filled.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_data_sample
    Public CurrentObject As Object
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter reruns the plot through the main window's plot definition, passing
        ' Nothing for both sender and arguments.
        If e.Key = Key.Enter Then
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_data_sample_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_size.Text = CurrentObject.size
            If CurrentObject.replace Then
                chb_replace.IsChecked = True
            Else
                chb_replace.IsChecked = False
            End If


            Dim weightI As New List(Of String)

            ' The leading empty entry lets the user pick no weight column, so with earlier columns
            ' A and B the list becomes "", A, B.
            weightI.Add("")
            Dim index As Integer = 0
            index = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If index > 0 Then
                Dim lastenabled As Integer
                ' Walks backwards to the closest earlier step that is enabled and has output
                ' columns. If none qualifies, lastenabled keeps its default of 0 and the first
                ' step's columns are used.
                For i As Integer = index - 1 To 0 Step -1
                    If (CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0) Then
                        lastenabled = i
                        Exit For
                    End If
                Next


                Dim indexlast As Integer = CurrentObject.parent.Objects(lastenabled).Info.Final_Columns.count - 1
                For i As Integer = 0 To indexlast Step +1
                    weightI.Add(CurrentObject.parent.Objects(lastenabled).Info.Final_Columns(i))
                Next
                cb_weight.ItemsSource = weightI

                ' A stored weight that is not among the offered columns is cleared rather than
                ' kept.
                If CurrentObject.weight <> "" Then
                    If weightI.Contains(CurrentObject.weight) Then
                        cb_weight.SelectedItem = CurrentObject.weight
                    Else
                        CurrentObject.weight = ""
                    End If
                End If
            End If


            firstLoad = False
        End If
    End Sub

    Private Sub txt_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.size = txt_size.Text
        End If
    End Sub

    Private Sub chb_replace_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.replace = False
        End If
    End Sub

    Private Sub cb_weight_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.weight = cb_weight.SelectedItem
        End If
    End Sub

    Private Sub chb_replace_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.replace = True
        End If
    End Sub
End Class
