' Provides a WPF property panel that edits a stat_bin object held in CurrentObject. On the first
' Loaded event it copies every setting of the object into the controls. It also fills the data-set
' and column pick lists from My.Application.lst_DataSets. It then clears firstLoad, and from that
' point the change handlers write control edits back to the object. The pick lists act as helpers:
' choosing a data set fills the column list, and choosing a column writes its name into the x text
' box, whose TextChanged handler stores it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_bin
   Public Property CurrentObject As DataClass.stat_bin
   ''' <summary>
   ''' Stays True until the end of the first Loaded pass. The guarded handlers check it, so values
   ''' that Loaded puts into controls are not written back to the object. It also stops a later
   ''' Loaded event from filling the controls again.
   ''' </summary>
   Dim firstLoad As Boolean = True
   Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
      ' Enter in the data field runs the main window's plot, passing Nothing for both sender and
      ' event args.
      If e.Key = Key.Enter Then
         CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)

      End If
   End Sub
   Private Sub prop_stat_bin_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
      If firstLoad Then
         txt_StatPos.objs = CurrentObject
         txt_StatPos.RefreshGUI()

         txt_stat_geom.m_geom = CurrentObject.m_geom
         txt_stat_geom.obj = CurrentObject
         txt_stat_geom.RefreshGUI()

         ' Lists every loaded data set by name, in list order, for the data-set picker.
         Dim data As List(Of String) = New List(Of String)
         For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
            data.Add(My.Application.lst_DataSets(i).Name)
         Next
         Me.cb_Data.ItemsSource = data
         txt_Data.txt_T.Text = CurrentObject.Data
         txt_Data.Obj = CurrentObject

         txt_X.Text = CurrentObject.x
         ' Fills the column list from the parent's data set first. The block below then replaces
         ' it when the object names its own data set. For example, with parent "df1" and own
         ' "df2", cb_X shows the columns of df2. If the own name matches nothing, or that set has
         ' no columns, the parent's list stays.
         If Not CurrentObject.parent.Data = "" Then
            For X As Integer = 0 To My.Application.lst_DataSets.Count - 1
               If My.Application.lst_DataSets(X).Name = CurrentObject.parent.Data Then
                  If IsNothing(My.Application.lst_DataSets(X).Columns) Then
                     Exit For
                  End If

                  Dim data2 As List(Of String) = New List(Of String)
                  For iz As Integer = 0 To My.Application.lst_DataSets(X).Columns.Count - 1
                     data2.Add(My.Application.lst_DataSets(X).Columns(iz))
                  Next
                  ' The source is cleared before the new list is assigned, so the combo box
                  ' rebuilds its items.
                  Me.cb_X.ItemsSource = Nothing
                  Me.cb_X.ItemsSource = data2
                  Exit For
               End If
            Next
         End If

         If Not CurrentObject.Data = "" Then
            For X As Integer = 0 To My.Application.lst_DataSets.Count - 1
               If My.Application.lst_DataSets(X).Name = CurrentObject.Data Then
                  If IsNothing(My.Application.lst_DataSets(X).Columns) Then
                     Exit For
                  End If

                  Dim data2 As List(Of String) = New List(Of String)
                  For iz As Integer = 0 To My.Application.lst_DataSets(X).Columns.Count - 1
                     data2.Add(My.Application.lst_DataSets(X).Columns(iz))
                  Next
                  Me.cb_X.ItemsSource = Nothing
                  Me.cb_X.ItemsSource = data2
                  Exit For
               End If
            Next
         End If

         txt_breaks.Text = CurrentObject.breaks
         txt_binwidth.Text = CurrentObject.binwidth
         txt_bins.Text = CurrentObject.bins
         txt_center.Text = CurrentObject.center
         txt_boundary.Text = CurrentObject.boundary

         ' Any value other than "right" or "left" leaves the combo box with no selection.
         If CurrentObject.closed = "right" Then
            cb_closed.SelectedIndex = 0
         ElseIf CurrentObject.closed = "left" Then
            cb_closed.SelectedIndex = 1
         End If

         If CurrentObject.pad Then
            cb_Pad.IsChecked = True
         Else
            cb_Pad.IsChecked = False
         End If

         If CurrentObject.na_rm Then
            chb_na_rm.IsChecked = True
         Else
            chb_na_rm.IsChecked = False
         End If

         If CurrentObject.inherit_aes Then
            chb_inheritAes.IsChecked = True
         Else
            chb_inheritAes.IsChecked = False
         End If

         ' Maps the stored text to positions in the combo box: "NA" goes to 0, "FALSE" to 1 and
         ' "TRUE" to 2. Any other text leaves it unselected.
         If CurrentObject.show_legend = "NA" Then
            cb_ShowLegend.SelectedIndex = 0
         ElseIf CurrentObject.show_legend = "FALSE" Then
            cb_ShowLegend.SelectedIndex = 1
         ElseIf CurrentObject.show_legend = "TRUE" Then
            cb_ShowLegend.SelectedIndex = 2
         End If


         ' Set last, so every assignment above ran while the write-back handlers were still gated.
         firstLoad = False
      End If
   End Sub
   Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
      ' Only a real user pick after loading passes this check. The reset to -1 below raises this
      ' event again, but SelectedIndex is then -1, so the check stops it.
      If firstLoad = False And cb_Data.SelectedIndex > -1 Then
         ' Copies the chosen data-set name into the data text box. The column list for that set
         ' then replaces the one in cb_X.
         txt_Data.txt_T.Text = cb_Data.SelectedItem

         Dim data As List(Of String) = New List(Of String)
         For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
            If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
               If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                  Exit For
               End If

               For X As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1

                  data.Add(My.Application.lst_DataSets(i).Columns(X))
               Next
               Me.cb_X.ItemsSource = Nothing
               Me.cb_X.ItemsSource = data

               Me.txt_stat_geom.RefreshGUI()
               Exit For
            End If
         Next
         ' Clears the selection so that picking the same data set again still raises
         ' SelectionChanged.
         cb_Data.SelectedIndex = -1
      End If

   End Sub
   Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
      If firstLoad = False Then
         CurrentObject.x = txt_X.Text
      End If
   End Sub
   Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
      If firstLoad = False And cb_X.SelectedIndex > -1 Then
         ' Holding Right Shift appends the column name to the existing text; otherwise the name
         ' replaces it. For example, with text "a" and column "b", Right Shift gives "ab", and a
         ' plain pick gives "b".
         If Keyboard.IsKeyDown(Key.RightShift) Then
            txt_X.Text = txt_X.Text & cb_X.SelectedItem
         Else
            txt_X.Text = cb_X.SelectedItem
         End If
         ' Clearing the selection lets the same column be picked again. Setting txt_X.Text above
         ' has already stored the value through txt_X_TextChanged.
         cb_X.SelectedIndex = -1
      End If
   End Sub
   Private Sub txt_binwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
      If firstLoad = False Then
         ' The text is stored as typed, with no numeric parsing or checks. The same holds for
         ' bins, center, boundary and breaks.
         CurrentObject.binwidth = txt_binwidth.Text
      End If
   End Sub


   Private Sub txt_bins_TextChanged(sender As Object, e As TextChangedEventArgs)
      If firstLoad = False Then
         CurrentObject.bins = txt_bins.Text
      End If
   End Sub


   Private Sub txt_center_TextChanged(sender As Object, e As TextChangedEventArgs)
      If firstLoad = False Then
         CurrentObject.center = txt_center.Text
      End If
   End Sub


   Private Sub txt_boundary_TextChanged(sender As Object, e As TextChangedEventArgs)
      If firstLoad = False Then
         CurrentObject.boundary = txt_boundary.Text
      End If
   End Sub


   Private Sub cb_closed_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
      If firstLoad = False Then

         ' Uses the same index mapping as Loaded: 0 is "right" and 1 is "left".
         If cb_closed.SelectedIndex = 0 Then
            CurrentObject.closed = "right"
         ElseIf cb_closed.SelectedIndex = 1 Then
            CurrentObject.closed = "left"
         End If
      End If
   End Sub

   Private Sub cb_Pad_Checked(sender As Object, e As RoutedEventArgs)
      If firstLoad = False Then
         CurrentObject.pad = True
      End If
   End Sub

   Private Sub cb_Pad_Unchecked(sender As Object, e As RoutedEventArgs)
      If firstLoad = False Then
         CurrentObject.pad = False
      End If
   End Sub

   Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
      ' Copies the checkbox state straight into na_rm when it is checked.
      CurrentObject.na_rm = True
   End Sub

   Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
      CurrentObject.na_rm = False
   End Sub


   Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

      ' Writes back using the same index-to-text mapping that Loaded reads.
      If cb_ShowLegend.SelectedIndex = 0 Then
         CurrentObject.show_legend = "NA"
      ElseIf cb_ShowLegend.SelectedIndex = 1 Then
         CurrentObject.show_legend = "FALSE"
      ElseIf cb_ShowLegend.SelectedIndex = 2 Then
         CurrentObject.show_legend = "TRUE"
      End If

   End Sub

   Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
      CurrentObject.inherit_aes = True
   End Sub

   Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
      CurrentObject.inherit_aes = False
   End Sub

   Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
      If firstLoad = False Then
         CurrentObject.breaks = txt_breaks.Text
      End If
   End Sub

   Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
      ' Fills in a sample breaks vector. After loading, the TextChanged handler then stores it in
      ' breaks.
      txt_breaks.Text = "c(10,20,50,80,90)"
   End Sub
End Class
