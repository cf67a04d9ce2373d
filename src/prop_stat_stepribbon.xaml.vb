' Edits the properties of a stat_stepribbon object through a WPF panel. When the panel first
' loads, it copies the object's fields into text boxes, combo boxes and checkboxes, and fills the
' column pickers from the matching entry in My.Application.lst_DataSets. After that, the change
' handlers write each edit back to CurrentObject. The firstLoad flag is the shared state: handlers
' that check it ignore the events raised while Loaded fills the controls. CurrentObject must
' therefore be assigned before the panel loads. The column combo boxes act as pickers: they push a
' name into a text box and then clear their own selection.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls

Public Class prop_stat_stepribbon

#Region "Get Preoperty by Object"
    ''' <summary>
    ''' Every handler dereferences this object, so it must be set before Loaded or any control event
    ''' fires.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_stepribbon
    ''' <summary>
    ''' Stays True until the end of the first Loaded pass, so later Loaded events do not repopulate
    ''' the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True
#End Region

#Region "Events"
    Private Sub prop_stat_stepribbon_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            'contents in stack position
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            'load stack geom
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            'load data set into cb_Data

            Dim lst_DataSetName As New List(Of String)
            ' Lists the data set names in collection order as the choices in cb_Data.
            For k = 0 To My.Application.lst_DataSets.Count - 1
                lst_DataSetName.Add(My.Application.lst_DataSets.Item(k).Name)
            Next
            cb_Data.ItemsSource = lst_DataSetName

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_ymin.Text = CurrentObject.ymin
            txt_ymax.Text = CurrentObject.ymax

            'check if inherited data existed
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.parent.Data Then
                        ' A matching data set with no Columns ends the search and leaves the
                        ' pickers as they were.
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        Dim lst_ColumnName As New List(Of String)

                        For k = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            lst_ColumnName.Add(My.Application.lst_DataSets.Item(i).Columns(k))
                        Next
                        ' All three pickers share one list instance built from the same columns.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_ColumnName

                        cb_ymin.ItemsSource = Nothing
                        cb_ymin.ItemsSource = lst_ColumnName

                        cb_ymax.ItemsSource = Nothing
                        cb_ymax.ItemsSource = lst_ColumnName

                        Exit For
                    End If
                Next
            End If
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        Dim lst_ColumnName As New List(Of String)

                        For k = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            lst_ColumnName.Add(My.Application.lst_DataSets.Item(i).Columns(k))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_ColumnName

                        cb_ymin.ItemsSource = Nothing
                        cb_ymin.ItemsSource = lst_ColumnName

                        cb_ymax.ItemsSource = Nothing
                        cb_ymax.ItemsSource = lst_ColumnName

                        Exit For
                    End If
                Next
            End If
            'direction "hv", "vh"
            If CurrentObject.direction = Chr(34) & "hv" & Chr(34) Then
                cb_direction.SelectedIndex = 0
            ElseIf CurrentObject.direction = Chr(34) & "vh" & Chr(34) Then
                cb_direction.SelectedIndex = 1
            End If

            'na_rm=FALSE, TRUE
            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            'inherit_aes FALSE, TRUE
            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            'show_legend ('NA', ,FALSE, TRUE)
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, so none of the assignments above was
            ' written back.
            firstLoad = False
        End If
    End Sub

    ' ymin
    Private Sub txt_ymin_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        ' Skips the TextChanged raised when Loaded sets the initial text.
        If firstLoad Then
            Exit Sub
        Else
            CurrentObject.ymin = txt_ymin.Text
        End If
    End Sub
    Private Sub cb_ymin_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If firstLoad Then
            Exit Sub
        Else
            ' Setting SelectedIndex to -1 below raises this event again, and this check ends that
            ' second call.
            If cb_ymin.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' Holding Right Shift appends the column name to the existing text, so "a" plus
            ' picking "b" gives "ab". Otherwise the name replaces the text. Either way,
            ' TextChanged then stores the result in CurrentObject.ymin.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_ymin.Text &= cb_ymin.SelectedItem
            Else
                txt_ymin.Text = cb_ymin.SelectedItem
            End If
            ' Clearing the selection lets the same column be picked again and still raise
            ' SelectionChanged.
            cb_ymin.SelectedIndex = -1
        End If
    End Sub

    ' ymax
    Private Sub txt_ymax_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If firstLoad Then
            Exit Sub
        Else
            ' Same write-back as ymin. It is skipped during the initial load.
            CurrentObject.ymax = txt_ymax.Text
        End If
    End Sub
    Private Sub cb_ymax_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If firstLoad Then
            Exit Sub
        Else
            If cb_ymax.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' Right Shift appends rather than replaces, as for ymin.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_ymax.Text &= cb_ymax.SelectedItem
            Else
                txt_ymax.Text = cb_ymax.SelectedItem
            End If
            cb_ymax.SelectedIndex = -1
        End If
    End Sub

    'data
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter in the data box runs the main window's plot action directly, passing
        ' Nothing for both arguments.
        If (e.Key = Key.Enter) Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub cb_Data_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If firstLoad Then
            Exit Sub
        Else
            If cb_Data.SelectedIndex = -1 Then
                Exit Sub
            Else
                ' Puts the chosen data set name into the data box, then reloads the column pickers
                ' from that set.
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                'load Data Column to X combo box
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                        Dim lst_ColumnName As New List(Of String)

                        For k = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            lst_ColumnName.Add(My.Application.lst_DataSets.Item(i).Columns(k))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_ColumnName
                        cb_ymin.ItemsSource = Nothing
                        cb_ymin.ItemsSource = lst_ColumnName
                        cb_ymax.ItemsSource = Nothing
                        cb_ymax.ItemsSource = lst_ColumnName
                        ' Refreshes the geometry control after the column lists change.
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
            End If

            ' Clears the selection even when no data set matched, so any name can be chosen again.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_X_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If firstLoad Then
            Exit Sub
        Else
            ' Stores the x text. Picks from cb_X reach CurrentObject through this handler.
            CurrentObject.x = txt_X.Text
        End If
    End Sub
    Private Sub cb_X_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If firstLoad Then
            Exit Sub
        Else
            If cb_X.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' Right Shift appends the column name to the x text; otherwise it replaces it.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text &= cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            cb_X.SelectedIndex = -1
        End If
    End Sub

    'remove NA
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        ' No firstLoad guard here, so this also runs when Loaded sets IsChecked.
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
    'show legend
    Private Sub cb_ShowLegend_SelectionChanged(sender As System.Object, e As SelectionChangedEventArgs)
        ' The inverse of the mapping in Loaded. It also runs during loading, which stores the
        ' value just read.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    'inherit aes
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        ' Like na_rm, these run during loading and rewrite the value just read.
        CurrentObject.inherit_aes = True
    End Sub
    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
    'hv
    Private Sub cb_direction_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If firstLoad Then
            Exit Sub
        Else
            ' Index 0 stores the quoted "hv". Any other index, including -1, stores the quoted
            ' "vh".
            If cb_direction.SelectedIndex = 0 Then
                CurrentObject.direction = Chr(34) & "hv" & Chr(34)
            Else
                CurrentObject.direction = Chr(34) & "vh" & Chr(34)
            End If
        End If
    End Sub
#End Region

End Class
