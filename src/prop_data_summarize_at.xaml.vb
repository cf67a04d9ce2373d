' A WPF property panel that edits a data_summarize_at object. On first load it copies the object's
' function and argument text into two text boxes. It also builds a checkable column list from the
' nearest earlier enabled step that has final columns. After that, text edits write straight back
' to the object, and every check change rebuilds the object's column list from the checked
' entries.
Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_data_summarize_at

   Public CurrentObject As DataProcClass.data_summarize_at
   ''' <summary>
   ''' Stays True until the end of the first Loaded pass, so the TextChanged handlers ignore the
   ''' text set during loading and a later Loaded does not rebuild Cols a second time.
   ''' </summary>
   Dim firstLoad As Boolean = True
   ''' <summary>
   ''' Item source for cb_gather2; its Checked flags are the editable selection that
   ''' NacitajGatherCols copies into CurrentObject.cols.
   ''' </summary>
   Dim Cols As New List(Of DataProcClass.CheckedColumn)

   Public Sub New()

      InitializeComponent()
   End Sub

   Private Sub txt_Data_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs)

      If e.Key = Windows.Input.Key.Enter Then
         ' Enter runs the plot through the main window's plot definition, passing Nothing for
         ' sender and arguments.
         CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
      End If

   End Sub

   Private Sub prop_data_summarize_at_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

      If firstLoad Then

         txt_args.Text = CurrentObject.args
         txt_funs.Text = CurrentObject.funs

         Dim index_current = 0
         ' Defaults to 0, so if no earlier step qualifies, the columns of step 0 are used.
         Dim index_select As Integer

         index_current = CurrentObject.parent.Objects.IndexOf(CurrentObject)

         ' Skipped when the object is first (index 0) or not in the list (-1), leaving the column
         ' list empty. Example: with [A enabled with 3 columns, B disabled, current], i=1 skips B
         ' and i=0 picks A.
         If index_current > 0 Then
            For i = index_current - 1 To 0 Step -1
               If CurrentObject.parent.Objects(i).IsEnabled And CurrentObject.parent.Objects(i).Info.Final_Columns.Count > 0 Then
                  index_select = i
                  Exit For
               End If

            Next

            For i = 0 To CurrentObject.parent.Objects(index_select).Info.Final_Columns.count - 1
               Cols.Add(New DataProcClass.CheckedColumn(CurrentObject.parent.Objects(index_select).Info.Final_Columns(i), CurrentObject.parent.Objects(index_select).Info.Final_ColumnsDef(i)))

               ' Restores a saved selection by checking any column whose name matches a name
               ' already in CurrentObject.cols.
               For j = 0 To CurrentObject.cols.Count - 1
                  If CurrentObject.cols(j).Name = CurrentObject.parent.Objects(index_select).Info.Final_Columns(i) Then

                     Cols(Cols.Count - 1).Checked = True

                  End If

               Next

            Next

            cb_gather2.ItemsSource = Cols
         End If


         firstLoad = False
      End If

   End Sub

   Private Sub txt_funs_TextChanged(sender As Object, e As TextChangedEventArgs)
      If Not firstLoad Then
         CurrentObject.funs = txt_funs.Text
      End If
   End Sub

   Private Sub txt_args_TextChanged(sender As Object, e As TextChangedEventArgs)
      If Not firstLoad Then
         CurrentObject.args = txt_args.Text
      End If
   End Sub

   Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
      ' Adds a separator only after existing text, so picking mean and then sd gives "mean, sd".
      If txt_funs.Text <> "" Then
         txt_funs.Text = txt_funs.Text & ", "
      End If

      ' The argument text is replaced, not appended, so it keeps only the defaults of the last
      ' function picked; "n" clears it.
      Select Case sender.Tag
         Case "first"
            txt_funs.Text = txt_funs.Text & "dplyr::first"
            txt_args.Text = "order_by = NULL"
         Case "IQR"
            txt_funs.Text = txt_funs.Text & "IQR"
            txt_args.Text = "na.rm = FALSE"
         Case "last"
            txt_funs.Text = txt_funs.Text & "dplyr::last"
            txt_args.Text = "order_by = NULL"
         Case "max"
            txt_funs.Text = txt_funs.Text & "max"
            txt_args.Text = "na.rm = FALSE"
         Case "mean"
            txt_funs.Text = txt_funs.Text & "mean"
            txt_args.Text = "na.rm = FALSE"
         Case "median"
            txt_funs.Text = txt_funs.Text & "median"
            txt_args.Text = "na.rm = FALSE"
         Case "min"
            txt_funs.Text = txt_funs.Text & "min"
            txt_args.Text = "na.rm = FALSE"
         Case "n"
            txt_funs.Text = txt_funs.Text & "n"
            txt_args.Text = ""
         Case "n distinct"
            txt_funs.Text = txt_funs.Text & "dplyr::n_distinct"
            txt_args.Text = "na.rm = FALSE"
         Case "sd"
            txt_funs.Text = txt_funs.Text & "sd"
            txt_args.Text = "na.rm = FALSE"
         Case "var"
            txt_funs.Text = txt_funs.Text & "var"
            txt_args.Text = "na.rm = FALSE"
      End Select

   End Sub

   Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
      txt_args.Text = "na.rm=TRUE"
   End Sub

   Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)

      ' Applies the check to every selected row, not only the clicked box.
      For Each cc As DataProcClass.CheckedColumn In cb_gather2.SelectedItems
         cc.Checked = True
      Next

      ' Clearing and resetting ItemsSource makes the list rebind and show check states changed in
      ' code.
      cb_gather2.ItemsSource = Nothing
      cb_gather2.ItemsSource = Cols
      NacitajGatherCols()
   End Sub

   Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
      For Each cc As DataProcClass.CheckedColumn In cb_gather2.SelectedItems
         cc.Checked = False
      Next

      cb_gather2.ItemsSource = Nothing
      cb_gather2.ItemsSource = Cols
      NacitajGatherCols()
   End Sub

   Private Sub NacitajGatherCols()
      ' Rebuilt from scratch in Cols order, so the object always mirrors exactly the checked
      ' entries.
      CurrentObject.cols.Clear()

      For i = 0 To Cols.Count - 1
         If Cols(i).Checked Then
            CurrentObject.cols.Add(Cols(i))
         End If
      Next

   End Sub

   Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

      ' Inverts the check state of every listed column.
      For Each cc As DataProcClass.CheckedColumn In cb_gather2.Items
         If cc.Checked Then
            cc.Checked = False
         Else
            cc.Checked = True
         End If

      Next

      cb_gather2.ItemsSource = Nothing
      cb_gather2.ItemsSource = Cols
      NacitajGatherCols()

   End Sub

End Class
