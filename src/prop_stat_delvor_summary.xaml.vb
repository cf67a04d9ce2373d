' A WPF code-behind panel that edits a `stat_delvor_summary` object. On the first Loaded event it
' copies the object's fields into the controls and fills the column pickers from the application's
' data set list. After that, each control handler writes edits back to the object. The `firstLoad`
' flag keeps most handlers from writing while the controls are being filled. Pressing Enter in the
' data box starts a plot run through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_delvor_summary

    Public Property CurrentObject As DataClass.stat_delvor_summary
    ''' <summary>
    ''' Stays True until the Loaded handler has filled the controls once. Handlers that check it
    ''' ignore the change events raised during that fill, and later Loaded events skip the fill
    ''' entirely.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_stat_delvor_summary_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' Names of all loaded data sets become the choices for `cb_Data`, in list order.
            Dim lt As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lt.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lt

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' Column choices come from the parent's data set first. The block below runs
            ' afterwards, so when the object names its own data set and that set has columns, its
            ' columns replace the parent's. If no name matches or `Columns` is Nothing, `cb_X` and
            ' `cb_y` keep their current items.
            If Not CurrentObject.parent.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst As New List(Of String)
                        For i2 = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst.Add(My.Application.lst_DataSets(i).Columns(i2))
                        Next
                        ' `ItemsSource` is cleared before the new list is assigned, and both
                        ' pickers share the same list instance.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst
                        Exit For
                    End If
                Next
            End If

            If Not CurrentObject.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst As New List(Of String)
                        For i2 = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst.Add(My.Application.lst_DataSets(i).Columns(i2))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst
                        Exit For
                    End If
                Next
            End If

            txt_bound.Text = CurrentObject.bound
            txt_eps.Text = CurrentObject.eps
            ' Setting `IsChecked` here raises the Checked/Unchecked events. The normalize handlers
            ' ignore them because `firstLoad` is still True, but the `na_rm` and `inherit_aes`
            ' handlers run and write back the same value.
            If CurrentObject.normalize = True Then chb_Normalize.IsChecked = True Else chb_Normalize.IsChecked = False
            If CurrentObject.na_rm = True Then chb_na_rm.IsChecked = True Else chb_na_rm.IsChecked = False
            If CurrentObject.inherit_aes = True Then chb_inheritAes.IsChecked = True Else chb_inheritAes.IsChecked = False
            ' The stored string maps to a combo index: "NA" to 0, "FALSE" to 1, "TRUE" to 2. Any
            ' other string leaves the selection unchanged, and the selection handler writes the
            ' matching string straight back.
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
    ''' Not gated by `firstLoad`, so it writes on every text change, including the assignment made
    ''' during load.
    ''' </summary>
    Private Sub txt_bound_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bound = txt_bound.Text
    End Sub

    Private Sub txt_eps_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.eps = txt_eps.Text
    End Sub

    Private Sub chb_Normalize_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.normalize = True
    End Sub

    Private Sub chb_Normalize_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.normalize = False
    End Sub

    ''' <summary>
    ''' Fills the bound box with a fixed example vector; the `TextChanged` handler then stores it on
    ''' the object.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_bound.Text = "c(1, 4, 2, 6)"
    End Sub


    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.y = txt_y.Text
    End Sub

    ''' <summary>
    ''' The picker works like an insert button. The chosen column replaces `txt_y`, or is appended
    ''' when right Shift is held, so "a" plus pick "b" gives "ab". Resetting the index to -1
    ''' re-raises this event, which the &gt; -1 check skips, and lets the same column be picked
    ''' again.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Enter runs the plot by calling the main window's run-button handler directly, passing
    ''' Nothing as sender and event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim t = CType(My.Application.MainWindow, MainWindow)
            t.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a data set puts its name into the data text box, rebuilds both column lists from
    ''' that set, and refreshes the geom control. When the set has no `Columns`, the lists and geom
    ''' control are left as they were. The index is then reset to -1 so the box acts as a one-shot
    ''' picker.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                Dim lst As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        For i2 = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst.Add(My.Application.lst_DataSets(i).Columns(i2))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst

                        Me.txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.x = txt_X.Text
    End Sub

    ''' <summary>
    ''' Same replace-or-append behaviour as the y picker, writing into `txt_X`.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Not gated by `firstLoad`, so the load-time `IsChecked` assignment also writes here.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


    ''' <summary>
    ''' Reverse of the mapping used on load. The -1 index (nothing selected) leaves `show_legend`
    ''' unchanged.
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
    ''' Not gated by `firstLoad`, unlike the normalize handlers.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
