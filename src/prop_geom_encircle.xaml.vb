' Binds a property panel to a geom_encircle object so that it can be edited in WPF. The first
' Loaded event copies the object's values into the controls. It also passes the object to the
' stat/position control and the object's aes to the aesthetics control. After that, each change
' handler writes one control's value straight back into CurrentObject. Pressing Enter in the data
' box makes the main window's plot definition run the plot.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Data.SqlClient
Imports DataClass
Public Class prop_geom_encircle


	''' <summary>
	''' Must be assigned before the panel raises Loaded, because the load handler and every change
	''' handler dereference it without a null check.
	''' </summary>
	Property CurrentObject As geom_encircle



	''' <summary>
	''' WPF can raise Loaded again each time the panel is re-attached to the visual tree, so this
	''' flag limits the copy into the controls to the first load.
	''' </summary>
	Dim FirstLoad As Boolean = True

	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Redraws the aesthetics control whenever the stat/position control reports a change.
	''' </summary>
	Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
		dataAES.RefreshGUI()
	End Sub

	Private Sub prop_geom_encircle_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		If FirstLoad Then
			' objs is set before RefreshGUI so that the refresh reads this panel's object.
			txt_StatPos.objs = Me.CurrentObject
			txt_StatPos.RefreshGUI()
			dataAES.m_geom = Me.CurrentObject.aes
			dataAES.RefreshGUI()



			txt_s_shape.Text = CurrentObject.s_shape
			txt_expand.Text = CurrentObject.expand
			txt_spread.Text = CurrentObject.spread

			If CurrentObject.s_open Then
				chb_s_open.IsChecked = True
			Else
				chb_s_open.IsChecked = False
			End If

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

			' The object holds legend visibility as text, and the combo's item order is NA, FALSE,
			' TRUE. Any other string leaves the selection where it is.
			If CurrentObject.show_legend = "NA" Then
				cb_ShowLegend.SelectedIndex = 0
			ElseIf CurrentObject.show_legend = "FALSE" Then
				cb_ShowLegend.SelectedIndex = 1
			ElseIf CurrentObject.show_legend = "TRUE" Then
				cb_ShowLegend.SelectedIndex = 2
			End If

			FirstLoad = False
		End If

	End Sub

	Private Sub txt_s_shape_TextChanged(sender As Object, e As TextChangedEventArgs)
		CurrentObject.s_shape = txt_s_shape.Text
	End Sub

	Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
		CurrentObject.expand = txt_expand.Text
	End Sub

	''' <summary>
	''' Reuses the plot-run button handler, passing Nothing for both sender and arguments.
	''' </summary>
	Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
		If e.Key = Key.Enter Then
			CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
		End If
	End Sub

	Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
		CurrentObject.na_rm = True
	End Sub

	Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
		CurrentObject.na_rm = False
	End Sub

	''' <summary>
	''' This is the reverse of the load mapping: index 1 stores "FALSE". With no selection the index
	''' is -1, and nothing is written.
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

	Private Sub txt_spread_TextChanged(sender As Object, e As TextChangedEventArgs)
		CurrentObject.spread = txt_spread.Text
	End Sub

	Private Sub chb_s_open_Checked(sender As Object, e As RoutedEventArgs)
		CurrentObject.s_open = True
	End Sub

	Private Sub chb_s_open_Unchecked(sender As Object, e As RoutedEventArgs)
		CurrentObject.s_open = False
	End Sub

End Class
