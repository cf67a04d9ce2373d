' A WPF property panel that edits one stat_quantile layer object. On its first Loaded event it
' copies the object's fields into the controls and fills the dataset picker from the application's
' dataset list. It also fills the x and y pickers with column names, from the parent's dataset or,
' if set, the layer's own. After that, each change handler writes the edited value straight back
' to the object, and the firstLoad flag keeps the text handlers from writing while the controls
' are being filled. The data, x and y combo boxes act as pickers: a choice is copied into the
' matching text box, then the selection is cleared.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports DataClass

Public Class prop_stat_quantile
    Public Property CurrentObject As DataClass.stat_quantile
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so a later Loaded event does not reload the
    ''' controls, and text-changed events raised during loading are not written back.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_quantile_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            ' The position and geometry sub-controls get the same object reference, so their edits
            ' go directly into it.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' Dataset names only; the combo box holds strings, not dataset objects.
            Dim tmp As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                tmp.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = tmp


            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The parent's dataset supplies the default column list. If the matching dataset has
            ' Columns set to Nothing, the loop stops and the x and y lists are left as they were.
            If CurrentObject.parent.Data <> "" Then
                For j = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(j).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(j).Columns) Then Exit For
                        Dim tmp1 As New List(Of String)
                        For i = 0 To My.Application.lst_DataSets(j).Columns.Count - 1
                            tmp1.Add(My.Application.lst_DataSets(j).Columns(i))
                        Next
                        ' Both combo boxes are given the same list instance.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = tmp1

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = tmp1
                        Exit For
                    End If
                Next
            End If

            ' If the layer names its own dataset, the x and y lists are replaced with its columns.
            If CurrentObject.Data <> "" Then
                For j = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(j).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(j).Columns) Then Exit For
                        Dim tmp1 As New List(Of String)
                        For i = 0 To My.Application.lst_DataSets(j).Columns.Count - 1
                            tmp1.Add(My.Application.lst_DataSets(j).Columns(i))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = tmp1

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = tmp1
                        Exit For
                    End If
                Next
            End If

            txt_quantiles.Text = CurrentObject.quantiles

            txt_formula.Text = CurrentObject.formula
            txt_method.Text = CurrentObject.method
            txt_method_args.Text = CurrentObject.method_args

            If CurrentObject.na_rm Then chb_na_rm.IsChecked = True Else chb_na_rm.IsChecked = False


            If CurrentObject.inherit_aes Then chb_inheritAes.IsChecked = True Else chb_inheritAes.IsChecked = False

            ' Indexes 0, 1 and 2 match "NA", "FALSE" and "TRUE"; any other value leaves the
            ' selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Only from here on do the guarded text handlers copy edits into the object.
            firstLoad = False
        End If



    End Sub


    Private Sub txt_formula_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.formula = txt_formula.Text
    End Sub
    Private Sub txt_method_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.method = txt_method.Text
    End Sub
    Private Sub txt_method_args_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.method_args = txt_method_args.Text
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter in the data box runs the plot through the main window's plot definition.
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                ' The chosen name goes into the data text box; the column lists are rebuilt for
                ' that dataset and the geometry control is refreshed.
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim tmpDSx As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            tmpDSx.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next

                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = tmpDSx

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = tmpDSx

                        txt_stat_geom.RefreshGUI()

                        Exit For
                    End If
                Next
                ' Resetting to -1 raises SelectionChanged again; the SelectedIndex > -1 check
                ' makes that second call do nothing, and the same name can be picked again later.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.x = txt_X.Text
    End Sub
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then

            If cb_X.SelectedIndex > -1 Then
                ' Holding Right Shift appends the column name instead of replacing the text: with
                ' "a" in the box, picking "b" gives "ab". The text-changed handler then stores the
                ' result in the object.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If

        End If
    End Sub
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.y = txt_y.Text
    End Sub
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then

            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If

        End If
    End Sub
    ''' <summary>
    ''' Unlike the text handlers, this has no firstLoad check, so a change made while loading also
    ''' reaches the object; the load code only sets the value it read from it.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The reverse of the mapping in the load code; an index of -1 writes nothing.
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

    ''' <summary>
    ''' The quantiles text is stored as entered, with no parsing or checking.
    ''' </summary>
    Private Sub txt_quantiles_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.quantiles = txt_quantiles.Text
    End Sub
End Class
