' Provides an editing panel for a stat_ash object. On first load it copies the object's values
' into the controls and fills the data set and column drop-downs from My.Application.lst_DataSets.
' After that, the control event handlers write each edit back to CurrentObject. The firstLoad flag
' stops the kopt, data, X and column handlers from acting while the Loaded handler fills the
' controls.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_stat_ash
    Public Property CurrentObject As DataClass.stat_ash
    ''' <summary>
    ''' Stays True until the Loaded handler finishes, so a later Loaded event (such as the panel
    ''' being re-added to the visual tree) does not repopulate the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_ash_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' The child controls get their object references before RefreshGUI, so the refresh
            ' reads the current object.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim lstDatas As New List(Of String)

            For i = 0 To My.Application.lst_DataSets.Count - 1
                lstDatas.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lstDatas

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            ' Columns of the parent's data set are listed first. If the object has its own Data,
            ' the next block replaces cb_X's items, so its own columns take precedence. A matching
            ' set whose Columns is Nothing leaves cb_X as it was.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        Dim lstX As New List(Of String)
                        For j = 0 To CInt(My.Application.lst_DataSets(i).Columns.Count - 1)
                            lstX.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        ' Clearing ItemsSource before assigning the new list makes the combo
                        ' rebind even when it already held a list.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstX

                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        Dim lstX As New List(Of String)
                        For j = 0 To CInt(My.Application.lst_DataSets(i).Columns.Count - 1)
                            lstX.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstX

                        Exit For
                    End If
                Next
            End If

            ' The index order here must match cb_kopt_SelectionChanged and the combo's item order.
            ' An unrecognised kopt string leaves the selection unchanged.
            If CurrentObject.kopt = "c(2,2)" Then
                cb_kopt.SelectedIndex = 0
            ElseIf CurrentObject.kopt = "c(0,0)" Then
                cb_kopt.SelectedIndex = 1
            ElseIf CurrentObject.kopt = "c(1,0)" Then
                cb_kopt.SelectedIndex = 2
            ElseIf CurrentObject.kopt = "c(2,1)" Then
                cb_kopt.SelectedIndex = 3
            ElseIf CurrentObject.kopt = "c(2,3)" Then
                cb_kopt.SelectedIndex = 4
            End If

            ' Setting these texts raises the unguarded TextChanged handlers, which write the same
            ' values straight back to the object.
            txt_ab.Text = CurrentObject.ab
            txt_nbin.Text = CurrentObject.nbin
            txt_m.Text = CurrentObject.m
            ' Setting IsChecked raises the Checked or Unchecked handler, which stores the same
            ' value again.
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If
            ' Maps "NA"/"FALSE"/"TRUE" to indexes 0/1/2, mirroring cb_ShowLegend_SelectionChanged.
            ' Any other value leaves no selection.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Menu defaults only set the text box. The resulting TextChanged event stores the value in the
    ''' object.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As Windows.RoutedEventArgs)
        txt_ab.Text = "c(2,4)"
    End Sub

    ''' <summary>
    ''' The raw text is stored without validation, so an empty or malformed entry reaches the object
    ''' as typed.
    ''' </summary>
    Private Sub txt_ab_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ab = txt_ab.Text
    End Sub

    Private Sub txt_nbin_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.nbin = txt_nbin.Text
    End Sub

    Private Sub txt_m_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.m = txt_m.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As Windows.RoutedEventArgs)
        txt_nbin.Text = "50"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As Windows.RoutedEventArgs)
        txt_m.Text = "5"
    End Sub

    ''' <summary>
    ''' The firstLoad guard keeps the index assignment made during loading from being written back.
    ''' </summary>
    Private Sub cb_kopt_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_kopt.SelectedIndex = 0 Then
                CurrentObject.kopt = "c(2,2)"
            ElseIf cb_kopt.SelectedIndex = 1 Then
                CurrentObject.kopt = "c(0,0)"
            ElseIf cb_kopt.SelectedIndex = 2 Then
                CurrentObject.kopt = "c(1,0)"
            ElseIf cb_kopt.SelectedIndex = 3 Then
                CurrentObject.kopt = "c(2,1)"
            ElseIf cb_kopt.SelectedIndex = 4 Then
                CurrentObject.kopt = "c(2,3)"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box runs the plot through the main window's plot definition,
    ''' passing Nothing for sender and event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then

            ' Writes the chosen data set name into the data box; cb_X is then refilled with that
            ' set's columns.
            txt_Data.txt_T.Text = cb_Data.SelectedItem

            Dim lstX As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                        Exit For
                    End If

                    For j = 0 To CInt(My.Application.lst_DataSets(i).Columns.Count - 1)
                        lstX.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = lstX


                    ' The geometry control is refreshed only when the set is found and has
                    ' columns.
                    txt_stat_geom.RefreshGUI()

                    Exit For
                End If
            Next

            ' Resetting to -1 lets the same entry be picked again. The re-entrant SelectionChanged
            ' call stops at the SelectedIndex > -1 check.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The guard keeps the assignment of txt_X.Text during loading from writing back to the
        ' object.
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_X.SelectedIndex > -1 Then

            ' Holding Right Shift appends the column name instead of replacing the text. For
            ' example, "a" followed by picking "b" gives "ab".
            If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                txt_X.Text &= cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If

            ' Clears the selection so the combo acts as a picker and the same column can be chosen
            ' repeatedly.
            cb_X.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' The checked state maps directly onto na_rm. The Unchecked handler below sets it False.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' There is no firstLoad guard here, so the selection made during loading writes the same
    ''' string back. An index of -1 leaves show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If

    End Sub

    ''' <summary>
    ''' These handlers mirror the checkbox state into inherit_aes; loading raises them once with the
    ''' stored value.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
