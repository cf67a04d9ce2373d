' Edits one stat_fit_deviations object through the controls of this WPF panel. On the first Loaded
' event the object's values are copied into the controls, and the data set and column pickers are
' filled from My.Application.lst_DataSets. After that, change handlers write each edit back to the
' object. The firstLoad flag keeps most text and picker handlers from writing while the controls
' are being filled. The combo boxes cb_Data, cb_X and cb_y act as one-shot pickers: each pushes
' its choice into a text box and then clears its own selection.
Imports System.Windows.Input

Public Class prop_stat_fit_deviations
    ''' <summary>
    ''' Current stat to be set properties
    ''' </summary>
    ''' <remarks></remarks>
    Dim _CurrentObject As DataClass.stat_fit_deviations

    ''' <summary>
    ''' Must be assigned before the panel raises Loaded, because the load handler reads it at once;
    ''' setting it later does not refresh the controls.
    ''' </summary>
    Public Property CurrentObject() As DataClass.stat_fit_deviations
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.stat_fit_deviations)
            _CurrentObject = value
        End Set
    End Property


    Private Sub prop_stat_fit_deviations_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        ' Runs only on the first Loaded, so loading the panel again does not overwrite edits with
        ' the object's values.
        If firstLoad Then
            'SET stat class
            Me.txt_StatPos.objs = CurrentObject

            'Refresh GUI
            Me.txt_StatPos.RefreshGUI()

            'SET Position class
            Me.txt_stat_geom.m_geom = CurrentObject.m_geom
            Me.txt_stat_geom.obj = CurrentObject

            'Refresh GUI
            Me.txt_stat_geom.RefreshGUI()

            'SET aesthetics
            'Get data
            Dim l_data As New List(Of String)
            ' Names are listed in the order of lst_DataSets, so a cb_Data index matches a data set
            ' index.
            For i = 0 To My.Application.lst_DataSets.Count - 1
                l_data.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = l_data
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject




            ' Set while firstLoad is still True, so txt_X_TextChanged and txt_y_TextChanged do not
            ' write these values back.
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            
            'get the parent aes values
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching data set without Columns ends the search and leaves the
                        ' column lists as they were.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim l_x As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            l_x.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = l_x
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = l_x
                        Exit For
                    End If
                Next
            End If

            ' Runs after the parent block so that the object's own data set takes priority when
            ' both are set.
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim l_x As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            l_x.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = l_x
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = l_x
                        Exit For
                    End If
                Next
            End If


            'set stat specific values
            txt_formula.Text = CurrentObject.formula
            ' The Checked handler is not gated by firstLoad, so setting True here writes the same
            ' value back to the object.
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            'inherit_aes
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Index 0 maps to "NA", 1 to "FALSE" and 2 to "TRUE". Any other string leaves the
            ' selection untouched.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' Cleared only after every control is filled; from here on the gated handlers write
            ' edits to the object.
            firstLoad = False

        End If


    End Sub

    Private Sub txt_formula_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        ' Not gated by firstLoad, so it also runs when the load handler fills the text; it then
        ' writes back the unchanged formula.
        CurrentObject.formula = txt_formula.Text
    End Sub

    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Replaces the text; the TextChanged handler then stores the preset in the object.
        txt_formula.Text = "y ~ x"
    End Sub

    Private Sub MenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_formula.Text = "y ~ poly(x, 2)"
    End Sub

    Private Sub MenuItem_Click_2(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_formula.Text = "y ~ log(x)"
    End Sub

    Private Sub txt_Data_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        ' Enter starts a plot run through the main window's run button handler, passing no sender
        ' or event data.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' Ignored during loading so that filling ItemsSource does not trigger picking.
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = CType(cb_Data.SelectedItem, String)

                'FILL cb_X and cb_y
                Dim l_x As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    ' SelectedItem is an Object, so this is a late-bound comparison with the name
                    ' string.
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            l_x.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = l_x
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = l_x
                        ' The geometry panel is refreshed only when a matching data set with
                        ' columns is found.
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Resetting lets the same name be picked again. The SelectionChanged event this
                ' raises stops at the index check, because -1 is not above -1.
                cb_Data.SelectedIndex = -1
            End If
        End If

    End Sub

    Private Sub txt_X_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            ' Writes on every keystroke once loading is over; picks from cb_X also arrive here
            ' through the text box.
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding Right Shift appends the column name, e.g. "a" then picking "b" gives
                ' "ab". Otherwise the name replaces the text.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Cleared for the same reason as cb_Data, so the same column can be picked twice
                ' in a row.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    Private Sub cb_y_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                ' Same append-or-replace rule as cb_X, applied to the y text box.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub chb_na_rm_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Not gated by firstLoad, like the formula handler.
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
    ''' <summary>
    ''' True until the load handler has filled every control once.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' The reverse of the mapping in the load handler; an index of -1 leaves show_legend
        ' unchanged.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Writes directly to the object, with no firstLoad check.
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
