' A WPF property panel that edits one stat_smooth layer held in CurrentObject, which must be set
' before the panel's Loaded event fires. On the first Loaded pass, the panel copies the object's
' fields into its controls and fills the dataset and column pickers from
' My.Application.lst_DataSets. After that pass, control events write edits back to CurrentObject.
' Most handlers check firstLoad so that filling the controls does not write back. The se, na_rm,
' inherit_aes and show_legend handlers do not check it, so during loading they write back the
' values they were just given.
Imports System.Windows.Input

Public Class prop_stat_smooth
	Public Property CurrentObject As DataClass.stat_smooth

	''' <summary>
	''' Stays True until the end of the first Loaded pass. Later Loaded events, such as the panel
	''' being shown again, skip repopulating, and gated handlers ignore the changes made while
	''' controls are filled.
	''' </summary>
	Private firstLoad As Boolean = True

	Private Sub prop_stat_smooth_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
		If firstLoad Then
			' The object is handed to each child editor before its RefreshGUI, so the refresh
			' reads this layer's values.
			txt_StatPos.objs = CurrentObject
			txt_StatPos.RefreshGUI()

			txt_stat_geom.m_geom = CurrentObject.m_geom
			txt_stat_geom.obj = CurrentObject
			txt_stat_geom.RefreshGUI()

			' Builds the dataset-name list for cb_Data from every dataset loaded in the
			' application.
			Dim lst As New List(Of String)
			For i = 0 To My.Application.lst_DataSets.Count - 1
				lst.Add(My.Application.lst_DataSets(i).Name)
			Next
			cb_Data.ItemsSource = lst

			txt_Data.txt_T.Text = CurrentObject.Data
			txt_Data.Obj = CurrentObject

			txt_X.Text = CurrentObject.x
			txt_y.Text = CurrentObject.y

			' Both x and y lists start from the parent plot's columns. If the layer has its own
			' data, the next block replaces both lists with that dataset's columns.
			If CurrentObject.parent.Data <> "" Then
				For i = 0 To My.Application.lst_DataSets.Count - 1
					If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
						If IsNothing(My.Application.lst_DataSets(i).Columns) Then
							Exit For
						End If
						Dim lst_temp As New List(Of String)
						For n As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
							lst_temp.Add(My.Application.lst_DataSets(i).Columns(n))
						Next
						cb_X.ItemsSource = Nothing
						cb_X.ItemsSource = lst_temp

						cb_y.ItemsSource = Nothing
						cb_y.ItemsSource = lst_temp
						Exit For
					End If
				Next
			End If

			' If the layer's dataset name matches no dataset, or the match has Nothing for
			' Columns, the parent's column lists from the block above stay in place.
			If CurrentObject.Data <> "" Then
				For i = 0 To My.Application.lst_DataSets.Count - 1
					If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
						If IsNothing(My.Application.lst_DataSets(i).Columns) Then
							Exit For
						End If
						Dim lst_temp As New List(Of String)
						For n As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
							lst_temp.Add(My.Application.lst_DataSets(i).Columns(n))
						Next
						' cb_X and cb_y are bound to the same list instance.
						cb_X.ItemsSource = Nothing
						cb_X.ItemsSource = lst_temp

						cb_y.ItemsSource = Nothing
						cb_y.ItemsSource = lst_temp
						Exit For
					End If
				Next
			End If

			txt_formula.Text = CurrentObject.formula

			' chb_se_Checked and chb_se_Unchecked are not gated by firstLoad, so this assignment
			' writes the same value straight back to CurrentObject.se.
			If CurrentObject.se Then
				chb_se.IsChecked = True
			Else
				chb_se.IsChecked = False
			End If

			' The method string maps to index order lm, glm, gam, loess, rlm, the same order
			' cb_method_SelectionChanged uses, so the two must change together. An unrecognised
			' string clears the selection.
			If CurrentObject.method = "lm" Then
				cb_method.SelectedIndex = 0
			ElseIf CurrentObject.method = "glm" Then
				cb_method.SelectedIndex = 1
			ElseIf CurrentObject.method = "gam" Then
				cb_method.SelectedIndex = 2
			ElseIf CurrentObject.method = "loess" Then
				cb_method.SelectedIndex = 3
			ElseIf CurrentObject.method = "rlm" Then
				cb_method.SelectedIndex = 4
			Else
				cb_method.SelectedIndex = -1
			End If

			txt_n.Text = CurrentObject.n
			txt_span.Text = CurrentObject.span
			If CurrentObject.fullrange Then
				cb_fullrange.IsChecked = True
			Else
				cb_fullrange.IsChecked = False
			End If

			txt_level.Text = CurrentObject.level

			txt_method_args.Text = CurrentObject.method_args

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

			' There is no Else branch, so any other string keeps the previous selection. Because
			' cb_ShowLegend_SelectionChanged is ungated, setting the index here stores the
			' matching string again.
			If CurrentObject.show_legend = "NA" Then
				cb_ShowLegend.SelectedIndex = 0
			ElseIf CurrentObject.show_legend = "FALSE" Then
				cb_ShowLegend.SelectedIndex = 1
			ElseIf CurrentObject.show_legend = "TRUE" Then
				cb_ShowLegend.SelectedIndex = 2
			End If

			' From here on, gated handlers push edits into CurrentObject.
			firstLoad = False
		End If

	End Sub

	''' <summary>
	''' Preset formula. Setting the text raises txt_formula_TextChanged, which stores it in
	''' CurrentObject.formula.
	''' </summary>
	Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		txt_formula.Text = "y ~ x"
	End Sub

	Private Sub MenuItem_Click_1(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		txt_formula.Text = "y ~ poly(x, 2)"
	End Sub

	Private Sub MenuItem_Click_2(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		txt_formula.Text = "y ~ log(x)"
	End Sub


	Private Sub chb_se_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		CurrentObject.se = True
	End Sub

	Private Sub chb_se_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		CurrentObject.se = False
	End Sub


	''' <summary>
	''' An index outside 0 to 4, such as -1, leaves CurrentObject.method unchanged.
	''' </summary>
	Private Sub cb_method_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
		If Not firstLoad Then
			If cb_method.SelectedIndex = 0 Then
				CurrentObject.method = "lm"
			ElseIf cb_method.SelectedIndex = 1 Then
				CurrentObject.method = "glm"
			ElseIf cb_method.SelectedIndex = 2 Then
				CurrentObject.method = "gam"
			ElseIf cb_method.SelectedIndex = 3 Then
				CurrentObject.method = "loess"
			ElseIf cb_method.SelectedIndex = 4 Then
				CurrentObject.method = "rlm"
			End If
		End If
	End Sub

	Private Sub txt_formula_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
		If Not firstLoad Then
			CurrentObject.formula = txt_formula.Text
		End If
	End Sub

	''' <summary>
	''' The text is passed on as typed, with no numeric check here. span and level below work the
	''' same way.
	''' </summary>
	Private Sub txt_n_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
		If Not firstLoad Then
			CurrentObject.n = txt_n.Text
		End If
	End Sub

	Private Sub txt_span_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
		If Not firstLoad Then
			CurrentObject.span = txt_span.Text
		End If
	End Sub

	Private Sub cb_fullrange_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		If Not firstLoad Then
			CurrentObject.fullrange = True
		End If
	End Sub

	Private Sub cb_fullrange_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		If Not firstLoad Then
			CurrentObject.fullrange = False
		End If
	End Sub

	Private Sub txt_level_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
		If Not firstLoad Then
			CurrentObject.level = txt_level.Text
		End If
	End Sub

	Private Sub txt_method_args_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
		If Not firstLoad Then
			CurrentObject.method_args = txt_method_args.Text
		End If
	End Sub

	''' <summary>
	''' Pressing Enter in the data box runs the plot through the main window's plot definition, as
	''' if its run button had been clicked with no sender or arguments.
	''' </summary>
	Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
		If e.Key = Key.Enter Then
			CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
		End If
	End Sub

	''' <summary>
	''' cb_Data is used as a one-shot picker. Choosing a dataset copies its name into txt_Data,
	''' rebinds the x and y column lists and refreshes the geom editor, then the selection is reset
	''' to -1 so the same dataset can be picked again. The reset raises this handler again, but the
	''' index check drops it.
	''' </summary>
	Private Sub cb_Data_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
		If Not firstLoad Then
			If cb_Data.SelectedIndex > -1 Then
				txt_Data.txt_T.Text = cb_Data.SelectedItem
				Dim lst As New List(Of String)
				For i = 0 To My.Application.lst_DataSets.Count - 1
					If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
						If IsNothing(My.Application.lst_DataSets(i).Columns) Then
							Exit For
						End If
						For n As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
							lst.Add(My.Application.lst_DataSets(i).Columns(n))
						Next
						cb_X.ItemsSource = Nothing
						cb_X.ItemsSource = lst

						cb_y.ItemsSource = Nothing
						cb_y.ItemsSource = lst

						txt_stat_geom.RefreshGUI()
						Exit For
					End If
				Next
				cb_Data.SelectedIndex = -1
			End If
		End If
	End Sub

	Private Sub txt_X_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
		If Not firstLoad Then
			CurrentObject.x = txt_X.Text
		End If
	End Sub

	''' <summary>
	''' Holding Right Shift appends the column name instead of replacing the text. For example, text
	''' "a+" and picking "b" gives "a+b". The change then reaches CurrentObject.x through
	''' txt_X_TextChanged, and resetting to -1 lets the same column be picked again.
	''' </summary>
	Private Sub cb_X_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
		If Not firstLoad Then
			If cb_X.SelectedIndex > -1 Then
				If Keyboard.IsKeyDown(Key.RightShift) Then
					txt_X.Text = txt_X.Text & cb_X.SelectedItem
				Else
					txt_X.Text = cb_X.SelectedItem
				End If
				cb_X.SelectedIndex = -1
			End If
		End If
	End Sub

	Private Sub txt_y_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
		If Not firstLoad Then
			CurrentObject.y = txt_y.Text
		End If
	End Sub

	''' <summary>
	''' Same pick-and-reset behaviour as cb_X, including the Right Shift append, feeding
	''' txt_y_TextChanged.
	''' </summary>
	Private Sub cb_y_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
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
	''' Not gated by firstLoad, so the Loaded pass also writes this value.
	''' </summary>
	Private Sub chb_na_rm_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		CurrentObject.na_rm = True
	End Sub

	Private Sub chb_na_rm_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		CurrentObject.na_rm = False
	End Sub

	''' <summary>
	''' Index -1 or any other index leaves show_legend unchanged. The strings match those the Loaded
	''' pass reads back.
	''' </summary>
	Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
		If cb_ShowLegend.SelectedIndex = 0 Then
			CurrentObject.show_legend = "NA"
		ElseIf cb_ShowLegend.SelectedIndex = 1 Then
			CurrentObject.show_legend = "FALSE"
		ElseIf cb_ShowLegend.SelectedIndex = 2 Then
			CurrentObject.show_legend = "TRUE"
		End If
	End Sub

	''' <summary>
	''' Ungated like the se and na_rm handlers, so loading writes the existing value back.
	''' </summary>
	Private Sub chb_inheritAes_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		CurrentObject.inherit_aes = True
	End Sub

	Private Sub chb_inheritAes_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
		CurrentObject.inherit_aes = False
	End Sub

End Class
