' Code-behind for a WPF panel that edits the settings of one DataClass.stat_poly_eq object.
' CurrentObject must be assigned before the panel loads, because the Loaded handler reads every
' field from it to fill the controls and passes it to the position, geometry and data
' sub-controls. After that, each control's change handler writes its value straight back into the
' same object. The firstLoad flag marks the end of that first fill, and several handlers check it
' so that the loading code's own assignments are not treated as user edits.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_poly_eq
    Private _CurrentObject As DataClass.stat_poly_eq
    ''' <summary>
    ''' The object being edited. Nothing here checks it for Nothing, so it must be set before Loaded
    ''' fires or before any handler runs.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_poly_eq
        Get
            Return _CurrentObject
        End Get
        Set(ByVal e As DataClass.stat_poly_eq)
            _CurrentObject = e
        End Set
    End Property
    ''' <summary>
    ''' Stays True until the end of the first Loaded pass. Loaded can fire again when the panel is
    ''' re-shown, and the flag stops the controls being refilled over the user's edits.
    ''' </summary>
    Private firstLoad As Boolean = True
    Private Sub prop_stat_poly_eq_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            'Stat-Position
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            'Stat-Geometry
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' Dataset names are listed in the order they appear in the application's dataset list.
            Dim filledDatas As New List(Of String)
            For u = 0 To My.Application.lst_DataSets.Count - 1
                filledDatas.Add(My.Application.lst_DataSets(u).Name)
            Next
            cb_Data.ItemsSource = filledDatas

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The column lists come from the parent's dataset first. If this object names its own
            ' dataset, the second loop below replaces them. A dataset whose Columns is Nothing
            ' leaves the lists as they were.
            If CurrentObject.parent.Data <> "" Then
                For c7 = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(c7).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(c7).Columns) Then Exit For
                        Dim listcol As New List(Of String)
                        For o = 0 To My.Application.lst_DataSets(c7).Columns.Count - 1
                            listcol.Add(My.Application.lst_DataSets(c7).Columns(o))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = listcol
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = listcol
                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For c7 = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(c7).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(c7).Columns) Then Exit For
                        Dim listcol As New List(Of String)
                        For o = 0 To My.Application.lst_DataSets(c7).Columns.Count - 1
                            listcol.Add(My.Application.lst_DataSets(c7).Columns(o))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = listcol
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = listcol
                        Exit For
                    End If
                Next
            End If

            txt_formula.Text = CurrentObject.formula
            txt_eq_with_lhs.Text = CurrentObject.eq_with_lhs
            txt_eq_x_rhs.Text = CurrentObject.eq_x_rhs
            txt_coef_digits.Text = CurrentObject.coef_digits
            txt_rr_digits.Text = CurrentObject.rr_digits
            txt_label_x_npc.Text = CurrentObject.label_x_npc
            txt_label_y_npc.Text = CurrentObject.label_y_npc
            txt_label_x.Text = CurrentObject.label_x
            txt_label_y.Text = CurrentObject.label_y

            ' The stored values include literal quote characters. For example, a stored value of
            ' "LaTeX" with its quotes selects index 1. A value that matches none of the three
            ' leaves the combo box as it was.
            If CurrentObject.output_type = """expression""" Then
                cb_output_type.SelectedIndex = 0
            ElseIf CurrentObject.output_type = """LaTeX""" Then
                cb_output_type.SelectedIndex = 1
            ElseIf CurrentObject.output_type = """text""" Then
                cb_output_type.SelectedIndex = 2
            End If


            ' Setting IsChecked here raises Checked or Unchecked. Those handlers have no firstLoad
            ' check, so they write the same value back to the object.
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

            ' This handler's SelectionChanged counterpart has no firstLoad check either, so
            ' setting the index here writes the matching string straight back.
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
    ''' The loading code and the preset menu items both set this text, and both routes store the
    ''' formula through this handler.
    ''' </summary>
    Private Sub txt_formula_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.formula = txt_formula.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_formula.Text = "y ~ x"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_formula.Text = "y ~ poly(x, 2)"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_formula.Text = "y ~ log(x)"
    End Sub

    Private Sub txt_eq_with_lhs_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.eq_with_lhs = txt_eq_with_lhs.Text
    End Sub

    Private Sub txt_eq_x_rhs_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.eq_x_rhs = txt_eq_x_rhs.Text
    End Sub

    Private Sub txt_coef_digits_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.coef_digits = txt_coef_digits.Text
    End Sub

    Private Sub txt_rr_digits_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.rr_digits = txt_rr_digits.Text
    End Sub

    Private Sub txt_label_x_npc_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_x_npc = txt_label_x_npc.Text
    End Sub

    Private Sub txt_label_y_npc_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_y_npc = txt_label_y_npc.Text
    End Sub

    Private Sub txt_label_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_x = txt_label_x.Text
    End Sub

    Private Sub txt_label_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.label_y = txt_label_y.Text
    End Sub

    ''' <summary>
    ''' Guarded by firstLoad so that setting the index during loading does not rewrite output_type.
    ''' Indices 0 to 2 map back to the same quoted strings that the loading code matches.
    ''' </summary>
    Private Sub cb_output_type_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_output_type.SelectedIndex = 0 Then
                CurrentObject.output_type = """expression"""
            ElseIf cb_output_type.SelectedIndex = 1 Then
                CurrentObject.output_type = """LaTeX"""
            ElseIf cb_output_type.SelectedIndex = 2 Then
                CurrentObject.output_type = """text"""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box runs the main window's plot command directly, passing Nothing
    ''' for both of its event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Works as a one-shot picker. Choosing a dataset copies its name into the data box and reloads
    ''' the X and y column lists. The selection is then cleared to -1; that clearing raises this
    ''' event again, and the index check ignores it.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                ' Writing the name into the data box's inner text box is the only route by which
                ' this choice reaches the object. This handler never assigns CurrentObject.Data
                ' itself.
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                Dim filledCols As New List(Of String)

                For c4 = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(c4).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(c4).Columns) Then Exit For
                        For u = 0 To My.Application.lst_DataSets(c4).Columns.Count - 1
                            filledCols.Add(My.Application.lst_DataSets(c4).Columns(u))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = filledCols
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = filledCols
                        ' The geometry sub-control is refreshed only when a matching dataset with
                        ' non-Nothing columns is found.
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next

                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Skipped during the first load, because setting txt_X.Text there raises this event with
        ' the value already held by the object.
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Holding Right Shift appends the chosen column name instead of replacing the text. For
    ''' example, with "a" in the box, picking column b gives "ab". The index is then reset to -1 so
    ''' the same column can be picked again.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text &= cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Same picker behaviour as cb_X, writing to txt_y. The text change then reaches
    ''' CurrentObject.y through txt_y_TextChanged.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text &= cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If

                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Indices 0, 1 and 2 store the strings "NA", "FALSE" and "TRUE". Any other index, including
    ''' -1, leaves show_legend unchanged.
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
