' Lets the user choose which output columns of an earlier data step take part in an arrange step,
' in what order, and which ones sort descending. On first load it copies the column list of the
' nearest earlier enabled object that has final columns into Cols. It then overlays the state
' saved in CurrentObject.cols and binds Cols to cb_gather. Each check, uncheck, descend toggle or
' reset edits Cols and then calls NacitajGatherCols, which rebuilds CurrentObject.cols from the
' checked entries.
Imports Xceed.Wpf.AvalonDock.Layout
Imports System.Windows.Interop
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_data_arrange
    Public CurrentObject As DataProcClass.data_arrange
    ''' <summary>
    ''' Guards the one-time setup, because WPF raises Loaded again each time the panel re-enters the
    ''' visual tree.
    ''' </summary>
    Private firstLoad As Boolean = True

    ''' <summary>
    ''' Working copy of every available column with its check, descend and order state; it is the
    ''' ItemsSource of cb_gather and the source from which CurrentObject.cols is rebuilt.
    ''' </summary>
    Private Cols As New List(Of DataProcClass.CheckedColumn)

    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's plot definition, as if its Run button
    ''' were clicked.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    
    Private Sub prop_data_arrange_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            Dim indx As Integer = 0
            indx = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' An index of 0 (the first object) or -1 (not in the parent list) leaves Cols empty
            ' and cb_gather unbound.
            If indx > 0 Then
                Dim umoznene_indx As Integer
                ' Searches backwards for the nearest earlier object that is enabled and has final
                ' columns; if none qualifies, umoznene_indx keeps its default 0 and object 0's
                ' columns are used.
                For i = indx - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        umoznene_indx = i
                        Exit For
                    End If
                Next
                For counter = 0 To CurrentObject.parent.Objects(umoznene_indx).Info.Final_Columns.count - 1
                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(umoznene_indx).Info.Final_Columns(counter), CurrentObject.parent.Objects(umoznene_indx).Info.Final_ColumnsDef(counter)))
                Next
                
                ' Saved state is matched by name, so upstream columns with no saved entry start
                ' with default state and saved names missing upstream are not shown.
                For Each x In Cols
                    For s As Integer = 0 To CurrentObject.cols.Count - 1
                        If x.Name = CurrentObject.cols(s).Name Then
                            x.Checked = CurrentObject.cols(s).Checked
                            x.Desc = CurrentObject.cols(s).Desc
                            x.ArrangeID = CurrentObject.cols(s).ArrangeID
                            Exit For
                        End If
                    Next
                Next
                
                Me.cb_gather.ItemsSource = Cols
                
            End If
            
            
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Renumbers the columns already marked checked to 0, 1, 2… in ArrangeID order, then gives the
    ''' sender's column the next number; e.g. checked IDs 4, 7, 9 become 0, 1, 2 and the new column
    ''' gets 3.
    ''' </summary>
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        Dim sorted = From x In Cols Order By x.ArrangeID
        Dim LastArrID As Integer = 0
        For X = 0 To sorted.Count - 1
            If sorted(X).Checked Then
                sorted(X).ArrangeID = LastArrID
                LastArrID += 1
            End If
        Next

        For Each dd In sorted


            If dd.Checked Then
                For s As Integer = 0 To Cols.Count - 1
                    If Cols(s).Name = dd.Name Then
                        Cols(s).ArrangeID = dd.ArrangeID
                    End If
                Next
            End If
        Next


        ' The sender's Tag holds the column name, which identifies the entry in Cols.
        For Each x In Cols
            If x.Name = sender.Tag Then
                x.Checked = True
                x.ArrangeID = LastArrID
                Exit For
            End If
        Next
        ' Clearing and resetting ItemsSource makes the list control re-read Cols, because a List
        ' raises no change notifications.
        Me.cb_gather.ItemsSource = Nothing
        Me.cb_gather.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    ''' <summary>
    ''' Numbers the checked columns from 1 rather than 0, then marks the sender's column unchecked
    ''' with ArrangeID 0; e.g. checked IDs 0, 1, 2 become 1, 2, 3 before the sender is cleared.
    ''' </summary>
    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        Dim sorted = (From x In Cols Order By x.ArrangeID).ToList()
        Dim LastArrID As Integer = 0
        For X = 0 To sorted.Count - 1
            If sorted(X).Checked Then
                LastArrID += 1
                sorted(X).ArrangeID = LastArrID
            End If
        Next

        For Each dd In sorted
            If dd.Checked Then
                For s As Integer = 0 To Cols.Count - 1
                    If Cols(s).Name = dd.Name Then
                        Cols(s).ArrangeID = dd.ArrangeID
                    End If
                Next
            End If
        Next


        For Each x In Cols
            If x.Name = sender.Tag Then
                x.Checked = False
                x.ArrangeID = 0
                Exit For
            End If
        Next
        Me.cb_gather.ItemsSource = Nothing
        Me.cb_gather.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    ''' <summary>
    ''' Adds the checked entries in the order they sit in Cols, not in ArrangeID order, so the
    ''' arrange order travels only in each entry's ArrangeID.
    ''' </summary>
    Private Sub NacitajGatherCols()
        CurrentObject.cols.Clear()

        For s As Integer = 0 To Cols.Count - 1
            If Cols(s).Checked = True Then
                CurrentObject.cols.Add(Cols(s))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets every listed column to unchecked, ascending and order 0, which leaves
    ''' CurrentObject.cols empty after the rebuild.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        For Each xx In Me.cb_gather.Items
            Dim ds As DataProcClass.CheckedColumn = xx
            ds.ArrangeID = 0
            ds.Checked = False
            ds.Desc = False
        Next
        Me.cb_gather.ItemsSource = Nothing
        Me.cb_gather.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    ''' <summary>
    ''' Only the flag changes; the order is not rebuilt.
    ''' </summary>
    Private Sub funText_Checked(sender As Object, e As RoutedEventArgs)

        ' Finds the column by the sender's Tag and pushes the new descend flag to
        ' CurrentObject.cols at once; a Tag that matches no column changes nothing.
        For Each x In Cols
            If x.Name = sender.Tag Then
                x.Desc = True
                NacitajGatherCols()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as funText_Checked but clears the descend flag.
    ''' </summary>
    Private Sub funText_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each x In Cols
            If x.Name = sender.Tag Then
                x.Desc = False
                NacitajGatherCols()
                Exit For
            End If
        Next
    End Sub
End Class
