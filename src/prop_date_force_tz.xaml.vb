' A WPF property panel for a date_set_timezone step. On first load it copies the step's column
' name and time zone into text boxes and fills the column combo box from the closest earlier
' enabled step that has final columns. Later edits in those controls are written straight back to
' CurrentObject. The firstLoad flag keeps the change handlers from writing to the object while the
' controls are first filled.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_date_force_tz

    Public CurrentObject As DataProcClass.date_set_timezone
    Dim firstLoad As Boolean = True


    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's plot definition, as if its run button
    ''' had been clicked.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    

    Private Sub prop_date_force_tz_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            Me.txt_col_name.Text = CurrentObject.colNAme
            Me.txt_tzone.Text = CurrentObject.tzone

            'selWAy
            Dim eCols As New List(Of String)

            Dim myIndex As Integer = 0
            ' If the backward search finds no enabled step with columns, this stays 0, so the
            ' first step's columns are offered.
            Dim firstEnabled As Integer = 0
            myIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' Index 0 (first step) or -1 (not in the list) leaves the combo box without items.
            If myIndex > 0 Then
                For k As Integer = myIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(k).IsEnabled And CurrentObject.parent.Objects(k).Info.Final_Columns.Count > 0 Then
                        firstEnabled = k
                        Exit For
                    End If
                Next

                For k As Integer = 0 To CurrentObject.parent.Objects(firstEnabled).Info.Final_Columns.count - 1
                    eCols.Add(CurrentObject.parent.Objects(firstEnabled).Info.Final_Columns(k))
                Next
                Me.cb_col.ItemsSource = eCols

                If eCols.Contains(CurrentObject.col) Then
                    Me.cb_col.SelectedItem = CurrentObject.col
                Else
                    ' A saved column that the earlier step no longer offers is cleared.
                    CurrentObject.col = ""
                End If

            End If
            'end:selWAy

            firstLoad = False
        End If
    End Sub

    Private Sub txt_tzone_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.tzone = Me.txt_tzone.Text
        End If
    End Sub

    Private Sub cb_col_name_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.col = cb_col.SelectedItem
        End If
    End Sub

    Private Sub txt_col_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.colNAme = Me.txt_col_name.Text
        End If

    End Sub


    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim WinTZ As New win_TimeZone
        WinTZ.ShowDialog()
        ' Setting the text raises TextChanged, which stores the picked code in tzone.
        If WinTZ.isApply = True Then
            Me.txt_tzone.Text = WinTZ.getCode
        End If
    End Sub
End Class
