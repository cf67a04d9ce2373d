' Edits a data_gather step held in CurrentObject. On first load it copies the step's key, value
' and three flags into the text boxes and check boxes. It also builds a checklist of columns from
' the nearest earlier enabled step that has output columns. After that, each text or check change
' is written straight back to CurrentObject, and each change to the checklist rebuilds the step's
' expression list from the checked columns. The firstLoad flag keeps this order, because the
' handlers ignore events until loading has finished.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_data_gather
    ''' <summary>
    ''' Must be set before the control loads, because the Loaded handler reads its parent, key,
    ''' value and flags directly.
    ''' </summary>
    Public CurrentObject As DataProcClass.data_gather
    ''' <summary>
    ''' Stays True while the Loaded handler fills the controls, so the change events raised by those
    ''' assignments are not written back to CurrentObject. It also makes the load run only once if
    ''' the control is loaded again.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Holds one entry per source column, in source order, and is shared by the list binding, the
    ''' check handlers and NacitajGatherCols.
    ''' </summary>
    Private Cols As New List(Of DataProcClass.CheckedColumn)


    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's plot definition, so the application's
    ''' main window must be a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Input.Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_data_gather_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim pIndex, aIndex As Integer
        If firstLoad = True Then

            txt_value.Text = CurrentObject.value
            txt_key.Text = CurrentObject.key
            If CurrentObject.convert = True Then
                chb_convert.IsChecked = True
            Else
                chb_convert.IsChecked = False
            End If
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            If CurrentObject.factor_key = True Then
                chb_factor_key.IsChecked = True
            Else
                chb_factor_key.IsChecked = False
            End If


            ''''''''''''''''''''''''''''''
            'vsetky parent data alebo analyzy
            '''''''''''''''''''''''''''''
            pIndex = 0
            ' Gives this step's position among its siblings. At 0 (first) or -1 (not in the list),
            ' no column list is built and cb_gather stays empty.
            pIndex = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If pIndex > 0 Then
                ' Walks backwards to the nearest earlier step that is enabled and has output
                ' columns. For example, at index 3 with step 2 disabled and step 1 enabled with
                ' four columns, aIndex becomes 1 and four entries are built. If none matches,
                ' aIndex keeps its default of 0 and step 0's columns are used.
                For a = pIndex - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(a).IsEnabled = True And CurrentObject.parent.Objects(a).Info.Final_Columns.Count > 0 Then
                        aIndex = a
                        Exit For
                    End If
                Next
                For a = 0 To CurrentObject.parent.Objects(aIndex).Info.Final_Columns.count - 1
                    Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(aIndex).Info.Final_Columns(a), CurrentObject.parent.Objects(aIndex).Info.Final_ColumnsDef(a)))

                    'naplnit zoznam zaskrtnutych prediktorov
                    For b = 0 To CurrentObject.expression.Count - 1
                        ' A column starts checked when its name is already in expression, so a
                        ' saved selection reappears. Saved names the source no longer has are not
                        ' shown and are dropped the next time NacitajGatherCols runs.
                        If CurrentObject.expression(b) = CurrentObject.parent.Objects(aIndex).Info.Final_Columns(a) Then
                            Cols(Cols.Count - 1).Checked = True
                        End If
                    Next
                Next
                cb_gather.ItemsSource = Cols


            End If
            firstLoad = False

        End If
    End Sub

    ''' <summary>
    ''' Edits reach CurrentObject only after loading, and this holds for the text and flag handlers
    ''' alike.
    ''' </summary>
    Private Sub txt_key_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.key = txt_key.Text
        End If
    End Sub

    Private Sub txt_value_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then

            CurrentObject.value = txt_value.Text
        End If
    End Sub


    Private Sub chb_na_rm_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.na_rm = True
        End If
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.na_rm = False
        End If
    End Sub

    Private Sub chb_convert_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.convert = True
        End If
    End Sub

    Private Sub chb_convert_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.convert = False
        End If
    End Sub

    Private Sub chb_factor_key_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.factor_key = True
        End If
    End Sub

    Private Sub chb_factor_key_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.factor_key = False
        End If
    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = True Then Exit Sub
        ' Applies to every selected row, so ticking one box within a multi-row selection checks
        ' them all.
        For Each item As DataProcClass.CheckedColumn In cb_gather.SelectedItems
            item.Checked = True
        Next

        ' Clearing and resetting ItemsSource makes the list re-read each item's Checked value,
        ' since Cols is a plain List.
        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        NacitajGatherCols()

    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad = True Then Exit Sub
        For Each item As DataProcClass.CheckedColumn In cb_gather.SelectedItems
            item.Checked = False
        Next

        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        NacitajGatherCols()

    End Sub

    ''' <summary>
    ''' Rebuilds expression from scratch in source column order, not click order. After any change,
    ''' it holds exactly the names of the checked columns.
    ''' </summary>
    Private Sub NacitajGatherCols()
        CurrentObject.expression.Clear()
        For i = 0 To Cols.Count - 1
            If Cols(i).Checked Then
                CurrentObject.expression.Add(Cols(i).Name)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Inverts the check on every column, not just the selected ones, then rebinds and rebuilds
    ''' expression the same way the check handlers do.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        For Each item As DataProcClass.CheckedColumn In cb_gather.Items
            If item.Checked = True Then
                item.Checked = False
            Else
                item.Checked = True
            End If
        Next

        cb_gather.ItemsSource = Nothing
        cb_gather.ItemsSource = Cols
        NacitajGatherCols()


    End Sub


End Class
