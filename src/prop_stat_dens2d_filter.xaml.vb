' A WPF property panel for one layer object held in CurrentObject, covering its data name, x and y
' expressions, keep fraction, keep number, keep sparse, na_rm, inherit_aes and show_legend. The
' Loaded handler copies the object's values into the controls once, and the change handlers write
' edits back to the object. Column choices for cb_X and cb_y come from the application-wide
' lst_DataSets, matched by dataset name. The combo boxes act as pickers: a selection is copied
' into a text box and the combo is reset to no selection. Several handlers check firstLoad, so
' filling controls during loading does not write back to the object.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input

Public Class prop_stat_dens2d_filter


    ''' <summary>
    ''' Declared without a type, so it is Object and every member access on CurrentObject below is
    ''' late-bound; a misspelled or missing member fails only at run time.
    ''' </summary>
    Private _CurrentObject

    Public Property CurrentObject As Object
        Get
            Return _CurrentObject
        End Get
        Set(value As Object)
            _CurrentObject = value
        End Set
    End Property


    ''' <summary>
    ''' Stays True until the end of the first Loaded pass. Loaded can fire again if the control is
    ''' re-added to the visual tree, and this guard stops the controls being refilled then.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_stat_dens2d_filter_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            ' The geometry child gets both the object's geometry and the object itself before it
            ' refreshes.
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            '' Populate ComboBox
            Dim DF As New List(Of String)
            ' The data picker lists every dataset name in lst_DataSets order, whichever dataset
            ' the object uses.
            For I = 0 To My.Application.lst_DataSets.Count - 1
                DF.Add(My.Application.lst_DataSets(I).Name)
            Next

            Me.cb_Data.ItemsSource = DF

            txt_Data.txt_T.Text = CurrentObject.Data()
            txt_Data.Obj = CurrentObject

            '' X
            txt_X.Text = CurrentObject.x()
            txt_y.Text = CurrentObject.y()

            ' The parent's dataset fills the column lists first. If the object names its own
            ' dataset, the block at 71 replaces them, so the object's own data wins. If no name
            ' matches, the lists stay as they were.
            If CurrentObject.parent.Data <> "" Then
                For I = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(I).Name = CurrentObject.parent.Data Then
                        ' A matched dataset without columns ends the search and leaves the x and y
                        ' pickers unchanged.
                        If IsNothing(My.Application.lst_DataSets(I).Columns) Then
                            Exit For
                        End If

                        Dim aes As List(Of String) = New List(Of String)
                        For II = 0 To My.Application.lst_DataSets(I).Columns.Count - 1
                            aes.Add(My.Application.lst_DataSets(I).Columns(II))
                        Next

                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = aes

                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = aes


                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For I = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(I).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(I).Columns) Then
                            Exit For
                        End If

                        Dim aes As List(Of String) = New List(Of String)
                        For II = 0 To My.Application.lst_DataSets(I).Columns.Count - 1
                            aes.Add(My.Application.lst_DataSets(I).Columns(II))
                        Next

                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = aes

                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = aes


                        Exit For
                    End If
                Next
            End If

            txt_keep_fraction.Text = CurrentObject.keep_fraction
            txt_keep_number.Text = CurrentObject.keep_number

            If CurrentObject.keep_sparse = True Then
                cb_keep_sparse.IsChecked = True
            Else
                cb_keep_sparse.IsChecked = False
            End If


            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If

            ' Maps the stored string to the legend combo's order (NA, FALSE, TRUE), the inverse of
            ' cb_ShowLegend_SelectionChanged. Any other value leaves the selection untouched.
            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, so the guarded handlers ignore the
            ' changes made above.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter in the data box runs the plot through the main window's plot
            ' definition, passing no sender or event arguments.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then

                ' The chosen name goes into the data text box. Column lists are rebuilt from the
                ' dataset with that name, and the geometry panel is refreshed.
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim aes As List(Of String) = New List(Of String)

                For I = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(I).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(I).Columns) Then
                            Exit For
                        End If

                        For II = 0 To My.Application.lst_DataSets(I).Columns.Count - 1
                            aes.Add(My.Application.lst_DataSets(I).Columns(II))
                        Next

                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = aes

                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = aes

                        txt_stat_geom.RefreshGUI()

                        Exit For
                    End If
                Next

                ' Resetting to -1 raises SelectionChanged again, but the check at 137 ignores it.
                ' It also lets the same dataset be picked again later.
                cb_Data.SelectedIndex = -1
            End If
        End If


    End Sub


    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' Writes the raw text on every keystroke, with no validation here.
            CurrentObject.x = txt_X.Text
        End If
    End Sub


    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then

                ' Holding Right Shift appends the column name instead of replacing the text. For
                ' example, "log(" plus column "price" gives "log(price". Left Shift does not
                ' append.
                If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If

                ' Clearing the selection lets the same column be picked again. The re-raised event
                ' is skipped by the check at 181.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub


    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_y.SelectedIndex > -1 Then

                If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                    ' Same append rule as x: Right Shift concatenates the chosen column onto the
                    ' existing y text.
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If

                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' This handler has no firstLoad check, so setting IsChecked during loading writes the same
    ''' value straight back.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


    ''' <summary>
    ''' Index -1 or any other index leaves show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub


    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Stored as the raw text on each change, without a firstLoad check and without numeric parsing
    ''' here.
    ''' </summary>
    Private Sub txt_keep_fraction_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.keep_fraction = txt_keep_fraction.Text
    End Sub

    Private Sub txt_keep_number_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.keep_number = txt_keep_number.Text
    End Sub

    Private Sub cb_keep_sparse_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.keep_sparse = True
        End If
    End Sub

    Private Sub cb_keep_sparse_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.keep_sparse = False
        End If
    End Sub
End Class
