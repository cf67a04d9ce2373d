' Code-behind for a property panel that lets the user pick columns for a data_complete step from
' two checkbox lists, cb_gather and cb_gather2. On first load it copies the column names and
' definitions of the nearest earlier enabled step that has final columns into Cols and Cols2, and
' restores saved Checked and Fun values by matching column names. After each checkbox, invert-menu
' or text edit, the handlers update the Checked or Fun values in the list and rebuild
' CurrentObject.cols or CurrentObject.nest_cols from the checked entries, so the step always holds
' only the checked columns.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

''' <summary>
''' Interaction logic for prop_data_complete.xaml
''' </summary>
Public Class prop_data_complete

    ''' <summary>
    ''' The step being edited; it must be set before the Loaded event fires, because loading reads
    ''' its parent list and its saved cols and nest_cols.
    ''' </summary>
    Public CurrentObject As DataProcClass.data_complete

    ''' <summary>
    ''' Loaded can fire again when the panel is shown again, so the lists are built only once and
    ''' the user's edits are not overwritten.
    ''' </summary>
    Private firstLoad As Boolean = True

    ''' <summary>
    ''' Source for cb_gather; its checked entries are copied into CurrentObject.cols.
    ''' </summary>
    Private Cols As New List(Of DataProcClass.CheckedColumn)

    ''' <summary>
    ''' Separate instances built from the same columns as Cols, so ticks in cb_gather2 never change
    ''' cb_gather; its checked entries feed CurrentObject.nest_cols.
    ''' </summary>
    Private Cols2 As New List(Of DataProcClass.CheckedColumn)

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter reruns the plot through the main window's plot definition.
        If e.Key = Key.Enter Then
            Dim win As MainWindow = My.Application.MainWindow
            win.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub prop_data_complete_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        If firstLoad Then
            Dim currentIndex As Integer = 0
            currentIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            ' A currentIndex of 0 (first step) or -1 (not in the list) means there is no earlier
            ' step, so both lists stay empty.
            If currentIndex > 0 Then
                Dim neviem As Integer
                ' Walks backwards from the step just before this one and stops at the nearest step
                ' that is enabled and has final columns.
                For i As Integer = currentIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                        neviem = i
                        Exit For
                    End If
                Next
                ' If no earlier step qualifies, neviem keeps its default of 0 and the columns of
                ' step 0 are used.
                For i = 0 To CInt(CurrentObject.parent.Objects(neviem).Info.Final_Columns.count - 1)
                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(neviem).Info.Final_Columns(i), CurrentObject.parent.Objects(neviem).Info.Final_ColumnsDef(i)))
                    Cols2.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(neviem).Info.Final_Columns(i), CurrentObject.parent.Objects(neviem).Info.Final_ColumnsDef(i)))
                Next
                ' Restores earlier choices by name, e.g. a saved column "Col_A" with Checked True
                ' marks the new "Col_A" entry; names with no saved match keep their defaults.
                For Each ch1 As DataProcClass.CheckedColumn In Cols
                    For i2 As Integer = 0 To CurrentObject.cols.Count - 1
                        If ch1.Name = CurrentObject.cols(i2).Name Then
                            ch1.Checked = CurrentObject.cols(i2).Checked
                            ch1.Fun = CurrentObject.cols(i2).Fun
                            Exit For
                        End If
                    Next
                Next
                For Each ch1 As DataProcClass.CheckedColumn In Cols2
                    For i2 As Integer = 0 To CurrentObject.nest_cols.Count - 1
                        If ch1.Name = CurrentObject.nest_cols(i2).Name Then
                            ch1.Checked = CurrentObject.nest_cols(i2).Checked
                            ch1.Fun = CurrentObject.nest_cols(i2).Fun
                            Exit For
                        End If
                    Next
                Next
                cb_gather.ItemsSource = Cols
                cb_gather2.ItemsSource = Cols2
            End If
            firstLoad = False
        End If

    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        For Each a As DataProcClass.CheckedColumn In cb_gather.SelectedItems
            a.Checked = True
        Next
        ' Clearing and reassigning ItemsSource makes the list redraw with the changed Checked
        ' values.
        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        ' Keeps CurrentObject.cols in step with the ticks just changed.
        NacitajGatherCols()
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each a As DataProcClass.CheckedColumn In cb_gather.SelectedItems
            a.Checked = False
        Next
        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    Private Sub NacitajGatherCols()
        ' Rebuilds from scratch in Cols order, so unticked columns drop out and no column is added
        ' twice.
        CurrentObject.cols.Clear()
        For i As Integer = 0 To Cols.Count - 1
            If Cols(i).Checked Then CurrentObject.cols.Add(Cols(i))
        Next
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inverts every entry in cb_gather: with A ticked and B not, the result is A unticked and
        ' B ticked.
        For Each a As DataProcClass.CheckedColumn In cb_gather.Items
            If a.Checked Then
                a.Checked = False
            Else
                a.Checked = True
            End If
        Next
        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        NacitajGatherCols()
    End Sub

    Private Sub CheckBox2_Checked(sender As Object, e As RoutedEventArgs)
        For Each a As DataProcClass.CheckedColumn In cb_gather2.SelectedItems
            a.Checked = True
        Next
        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols2
        NacitajGatherCols2()
    End Sub

    Private Sub CheckBox2_Unchecked(sender As Object, e As RoutedEventArgs)
        For Each a As DataProcClass.CheckedColumn In cb_gather2.SelectedItems
            a.Checked = False
        Next
        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols2
        NacitajGatherCols2()
    End Sub

    Private Sub NacitajGatherCols2()
        CurrentObject.nest_cols.Clear()
        For i As Integer = 0 To Cols2.Count - 1
            If Cols2(i).Checked Then CurrentObject.nest_cols.Add(Cols2(i))
        Next
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        For Each a As DataProcClass.CheckedColumn In cb_gather2.Items
            If a.Checked Then
                a.Checked = False
            Else
                a.Checked = True
            End If
        Next
        cb_gather2.ItemsSource = Nothing
        cb_gather2.ItemsSource = Cols2
        NacitajGatherCols2()
    End Sub

    ''' <summary>
    ''' The edited text box's Tag holds the column name; the first Cols entry with that name gets
    ''' the text as its Fun. Only Cols is searched, so this handler never changes Cols2 or
    ''' nest_cols.
    ''' </summary>
    Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        For Each c As DataProcClass.CheckedColumn In Cols
            If c.Name = sender.Tag Then
                c.Fun = sender.Text
                ' Rebuilds cols so the new Fun appears in the saved list when the column is
                ' ticked.
                NacitajGatherCols()
                Exit For
            End If
        Next
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)


        Dim mnu As MenuItem = CType(sender, MenuItem)
        If mnu IsNot Nothing Then

            ' The menu's CommandParameter is expected to be its ContextMenu, whose PlacementTarget
            ' is the text box that opened it.
            Dim ctxMenu = CType(mnu.CommandParameter, ContextMenu)
            If ctxMenu IsNot Nothing Then

                Dim txtBox = CType(ctxMenu.PlacementTarget, TextBox)
                If txtBox IsNot Nothing Then

                    ' The menu item's Tag picks a template R expression for the text box; Tag 1
                    ' clears it.
                    Select Case sender.Tag
                        Case 1
                            txtBox.Text = ""

                        Case 2
                            txtBox.Text = "seq(from=0, to=10, by =2)"

                        Case 3
                            txtBox.Text = "tidyr::full_seq(Col_A, period=1)"

                        Case 4
                            txtBox.Text = "c(1,2,5,10)"

                        Case 5
                            txtBox.Text = "c(""a"", ""b"", ""c"")"

                    End Select
                End If
            End If
        End If
    End Sub

End Class
