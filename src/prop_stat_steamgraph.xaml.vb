' Edits a steamgraph statistic object held in CurrentObject through a WPF panel. On its first
' Loaded event it copies the object's values into the controls, and after that each control
' handler writes changes back to the object. The firstLoad flag stops the text and combo handlers
' from acting while the controls are first being filled. Column lists for the x and y combos come
' from the application-wide lst_DataSets, found by dataset name. CurrentObject must be assigned
' before Loaded fires, because it is read without a null check.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_steamgraph
    Public Property CurrentObject As DataClass.stat_steamgraph
    ''' <summary>
    ''' Stays True until the first Loaded finishes filling the controls, so a later Loaded event
    ''' does not reload them.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_steamgraph_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            'geom
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            'data
            Dim lst As New List(Of String)
            ' Every dataset name is offered, whether or not it has columns.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            'x
            txt_X.Text = CurrentObject.x
            'y
            txt_y.Text = CurrentObject.y

            ' The parent's dataset fills the column combos first. The object's own dataset then
            ' overwrites them if it names a dataset that has columns, so its own Data takes
            ' precedence. For example, parent "d1" and own "" lists d1's columns.
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching dataset with no Columns ends the search and leaves the combos
                        ' as they were.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then
                            Exit For
                        End If

                        Dim a As New List(Of String)
                        For ii As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            a.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next

                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = a
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = a
                        Exit For
                    End If
                Next
            End If
            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then
                            Exit For
                        End If

                        Dim a As New List(Of String)
                        For ii As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            a.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next

                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = a
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = a
                        Exit For
                    End If
                Next
            End If
            'na_rm
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            'inherit.aes
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If
            'show.legend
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

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Picking a column replaces txt_X, which raises txt_X_TextChanged and updates CurrentObject.x.
    ''' Holding Right Shift appends instead, so picking "a" and then shift-picking "b" gives "ab".
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_X.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text = txt_X.Text & cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            ' Clearing the selection lets the same column be picked again. The SelectionChanged
            ' event this raises is ignored by the > -1 test.
            cb_X.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as cb_X_SelectionChanged, but for the y field.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_y.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_y.Text = txt_y.Text & cb_y.SelectedItem
            Else
                txt_y.Text = cb_y.SelectedItem
            End If
            cb_y.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Pressing Return runs the plot through the main window's run-button handler, passing no
    ''' sender or args. The cast requires the application's main window to be a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            Dim MainWindow As MainWindow = CType(My.Application.MainWindow, MainWindow)
            MainWindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Writes the chosen dataset name into the data box and reloads the x and y column lists. The
    ''' geom control is refreshed only when the dataset has columns.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then
            txt_Data.txt_T.Text = cb_Data.SelectedItem
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then
                        Exit For
                    End If

                    Dim a As New List(Of String)
                    For ii As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        a.Add(My.Application.lst_DataSets(i).Columns(ii))
                    Next

                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = a
                    cb_y.ItemsSource = Nothing
                    cb_y.ItemsSource = a
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next
            ' Resetting the selection allows the same dataset to be picked again.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Maps indices 0, 1 and 2 to "NA", "FALSE" and "TRUE", the inverse of the mapping in Loaded.
    ''' Any other index leaves show_legend unchanged.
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

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
