' Provides a WPF property panel that edits one stat_ydensity layer object held in CurrentObject,
' which must be set before the panel's Loaded event fires. On the first Loaded, the panel copies
' the object's values into its text boxes, check boxes and combo boxes and lists data set names
' and columns taken from My.Application.lst_DataSets. After that, each control's change handler
' writes its value back to the object. Handlers that check firstLoad skip writing while the
' controls are being filled. The column and data combos act as one-shot pickers: they copy the
' chosen item into a text box and then clear their selection.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input

Public Class prop_stat_ydensity
    Property CurrentObject As DataClass.stat_ydensity
    ''' <summary>
    ''' True until the first Loaded pass finishes; handlers that check it do nothing while it is
    ''' True, and setting it back to True makes the next Loaded repopulate every control.
    ''' </summary>
    Public firstLoad As Boolean = True

    Private Sub prop_stat_ydensity_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' Each helper panel is given its target object before RefreshGUI, so the refresh reads
            ' the current layer rather than a previous one.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim lst As New List(Of String)

            ' Fills cb_Data with every data set name, in the order of lst_DataSets.
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            ' These assignments raise TextChanged, but firstLoad is still True, so the handlers do
            ' not write the values back.
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            ' The parenthesised comparison is (parent.Data = "") = False, so the column lists come
            ' from the parent's data set only when it names one. A matching set with no Columns
            ' leaves both column combos empty.
            If CurrentObject.parent.Data = "" = False Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If


                        Dim lst_c As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_c.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        ' X and y are given the same column list instance, so both pickers always
                        ' offer identical columns.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_c

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_c
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_c
                        Exit For
                    End If
                Next
            End If


            ' This runs after the parent block, so the layer's own data set replaces both column lists.
            If CurrentObject.Data = "" = False Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_c As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_c.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_c
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_c
                        Exit For
                    End If
                Next
            End If


            txt_adjust.Text = CurrentObject.adjust

            If CurrentObject.trim Then
                chb_trim.IsChecked = True
            Else
                chb_trim.IsChecked = False
            End If

            ' Maps the bandwidth string to its combo position; the order must match both
            ' cb_bw_SelectionChanged and the XAML item order. A value outside these five leaves
            ' the combo at its XAML default.
            If CurrentObject.bw = "nrd0" Then cb_bw.SelectedIndex = 0
            If CurrentObject.bw = "nrd" Then cb_bw.SelectedIndex = 1
            If CurrentObject.bw = "ucv" Then cb_bw.SelectedIndex = 2
            If CurrentObject.bw = "bcv" Then cb_bw.SelectedIndex = 3
            If CurrentObject.bw = "SJ" Then cb_bw.SelectedIndex = 4

            ' Same string-to-index mapping as bw, for seven kernel names; for example "biweight"
            ' selects index 4.
            If CurrentObject.kernel = "gaussian" Then cb_kernel.SelectedIndex = 0
            If CurrentObject.kernel = "epanechnikov" Then cb_kernel.SelectedIndex = 1
            If CurrentObject.kernel = "rectangular" Then cb_kernel.SelectedIndex = 2
            If CurrentObject.kernel = "triangular" Then cb_kernel.SelectedIndex = 3
            If CurrentObject.kernel = "biweight" Then cb_kernel.SelectedIndex = 4
            If CurrentObject.kernel = "cosine" Then cb_kernel.SelectedIndex = 5
            If CurrentObject.kernel = "optcosine" Then cb_kernel.SelectedIndex = 6

            ' Three scale values map to indexes 0 to 2; cb_scale_SelectionChanged maps them back.
            If CurrentObject.scale = "area" Then cb_scale.SelectedIndex = 0
            If CurrentObject.scale = "count" Then cb_scale.SelectedIndex = 1
            If CurrentObject.scale = "width" Then cb_scale.SelectedIndex = 2



            ' The Checked and Unchecked handlers do not check firstLoad, so these assignments
            ' write the same value straight back to the object.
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


            ' The three legend strings are tested separately; any other value leaves the combo
            ' unselected.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            End If

            If CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            End If

            If CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared last so every control assignment above completes before the change handlers
            ' start writing to the object.
            firstLoad = False
        End If
    End Sub

#Region "Scale"
    ''' <summary>
    ''' An index outside 0 to 2, such as -1 when the selection is cleared, leaves scale unchanged.
    ''' </summary>
    Private Sub cb_scale_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_scale.SelectedIndex = 0 Then
                CurrentObject.scale = "area" : Exit Sub
            End If
            If cb_scale.SelectedIndex = 1 Then
                CurrentObject.scale = "count" : Exit Sub
            End If
            If cb_scale.SelectedIndex = 2 Then
                CurrentObject.scale = "width" : Exit Sub
            End If
        End If
    End Sub
#End Region

#Region "Y"
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.y = txt_y.Text
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If Me.cb_y.SelectedIndex > -1 Then
            ' Holding Right Shift appends the column instead of replacing it, so with txt_y "a",
            ' picking "b" gives "ab". The text change then reaches txt_y_TextChanged, which stores
            ' it in CurrentObject.y.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                Me.txt_y.Text &= Me.cb_y.SelectedItem
            Else
                Me.txt_y.Text = Me.cb_y.SelectedItem
            End If
            ' Clearing the selection lets the same column be picked again. The resulting
            ' SelectionChanged with -1 is ignored by the test above.
            Me.cb_y.SelectedIndex = -1
        End If
    End Sub

#End Region

#Region "Adjust"
    Private Sub txt_adjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.adjust = txt_adjust.Text
    End Sub
#End Region

#Region "Bw"
    ''' <summary>
    ''' Reverses the bw mapping from Loaded; for example index 4 stores "SJ", and -1 leaves bw
    ''' untouched.
    ''' </summary>
    Private Sub cb_bw_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_bw.SelectedIndex = 0 Then
                CurrentObject.bw = "nrd0" : Exit Sub
            End If
            If cb_bw.SelectedIndex = 1 Then
                CurrentObject.bw = "nrd" : Exit Sub
            End If
            If cb_bw.SelectedIndex = 2 Then
                CurrentObject.bw = "ucv" : Exit Sub
            End If
            If cb_bw.SelectedIndex = 3 Then
                CurrentObject.bw = "bcv" : Exit Sub
            End If
            If cb_bw.SelectedIndex = 4 Then
                CurrentObject.bw = "SJ" : Exit Sub
            End If
        End If
    End Sub
#End Region

#Region "Kernel"
    ''' <summary>
    ''' Reverses the kernel mapping from Loaded; for example index 6 stores "optcosine".
    ''' </summary>
    Private Sub cb_kernel_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_kernel.SelectedIndex = 0 Then
                CurrentObject.kernel = "gaussian" : Exit Sub
            End If
            If cb_kernel.SelectedIndex = 1 Then
                CurrentObject.kernel = "epanechnikov" : Exit Sub
            End If
            If cb_kernel.SelectedIndex = 2 Then
                CurrentObject.kernel = "rectangular" : Exit Sub
            End If
            If cb_kernel.SelectedIndex = 3 Then
                CurrentObject.kernel = "triangular" : Exit Sub
            End If
            If cb_kernel.SelectedIndex = 4 Then
                CurrentObject.kernel = "biweight" : Exit Sub
            End If
            If cb_kernel.SelectedIndex = 5 Then
                CurrentObject.kernel = "cosine" : Exit Sub
            End If
            If cb_kernel.SelectedIndex = 6 Then
                CurrentObject.kernel = "optcosine" : Exit Sub
            End If
        End If
    End Sub
#End Region

#Region "Trim"
    ''' <summary>
    ''' Not guarded by firstLoad, so it also runs when Loaded sets IsChecked.
    ''' </summary>
    Private Sub chb_trim_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.trim = True
    End Sub
    Private Sub chb_trim_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.trim = False
    End Sub

#End Region

#Region "Data"
    ''' <summary>
    ''' Enter in the data box runs the main window's plot button handler directly. This relies on
    ''' My.Application.MainWindow being a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Choosing a data set writes its name into the data text box and reloads both column pickers
    ''' from that set.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If Me.cb_Data.SelectedIndex > -1 Then
            Me.txt_Data.txt_T.Text = Me.cb_Data.SelectedItem

            Dim lst_c As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    ' A matching set without Columns stops the search, so the column pickers keep
                    ' their previous lists and the geom panel is not refreshed.
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                        Exit For
                    End If

                    For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        lst_c.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = lst_c

                    cb_y.ItemsSource = Nothing
                    cb_y.ItemsSource = lst_c

                    ' Refreshes the geom panel after the columns change so it reflects the newly
                    ' chosen data.
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next
            ' Cleared after use so the combo works as a picker; the SelectionChanged this raises
            ' is ignored by the -1 check.
            Me.cb_Data.SelectedIndex = -1
        End If
    End Sub

#End Region

#Region "X"
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.x = txt_X.Text
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If Me.cb_X.SelectedIndex > -1 Then
            ' Same append-or-replace rule as cb_y: Right Shift appends, otherwise the column name
            ' replaces the X text.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                Me.txt_X.Text &= Me.cb_X.SelectedItem
            Else
                Me.txt_X.Text = Me.cb_X.SelectedItem
            End If
            Me.cb_X.SelectedIndex = -1
        End If
    End Sub

#End Region

#Region "Na.rm"
    ''' <summary>
    ''' Like the trim handlers, these write na_rm even during the first load.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
#End Region

#Region "ShowLegend"
    ''' <summary>
    ''' Not guarded by firstLoad: during Loaded the index chosen from show_legend stores the same
    ''' string back. Index 0 stores "NA", 1 "FALSE", 2 "TRUE".
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA" : Exit Sub
        End If
        If cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE" : Exit Sub
        End If
        If cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE" : Exit Sub
        End If
    End Sub
#End Region

#Region "InheritAes"
    ''' <summary>
    ''' Stores the check state directly in inherit_aes, including when Loaded sets it.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub
    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
#End Region


End Class
