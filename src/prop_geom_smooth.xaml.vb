' Code-behind for a WPF property panel that edits the geom_smooth object held in CurrentObject. On
' the first Loaded event it passes the object to txt_StatPos and its aes to dataAES. It then fills
' the formula box, the checkboxes and the two combo boxes from the object. Afterwards each control
' handler writes the user's change back to that object.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports DataClass
Public Class prop_geom_smooth

    Public Property CurrentObject As DataClass.geom_smooth

    ''' <summary>
    ''' While True, this flag also stops txt_formula_TextChanged and cb_method_SelectionChanged from
    ''' writing to the object. Filling those controls during loading therefore cannot overwrite
    ''' stored values.
    ''' </summary>
    Private FirstLoad As Boolean = True


    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_smooth_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()


            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' FirstLoad is still True here, so the TextChanged event this raises does not copy the
            ' text back.
            txt_formula.Text = CurrentObject.formula

            If CurrentObject.se Then
                chb_se.IsChecked = True
            Else
                chb_se.IsChecked = False
            End If

            ' Methods map to indices 0 to 4 in the same order cb_method_SelectionChanged uses. For
            ' example, "loess" selects index 3, and choosing index 3 later writes "loess". An
            ' unknown string clears the selection with -1, and the FirstLoad guard keeps that
            ' stored string unchanged.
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

            ' cb_ShowLegend
            If CurrentObject.show_legend = "NA" Then
                ' Unlike the method box, the legend handler is unguarded, so the event raised here
                ' writes the same string back.
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False

        End If

    End Sub

    ''' <summary>
    ''' The presets only set the box text, and txt_formula_TextChanged then stores it in formula.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_formula.Text = "y ~ x"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_formula.Text = "y ~ poly(x, 2)"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_formula.Text = "y ~ log(x)"
    End Sub


    Private Sub chb_se_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.se = True
    End Sub

    Private Sub chb_se_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.se = False
    End Sub

    ' untuk otomatis plot
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' The plot run handler is called directly, with Nothing for sender and e.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub




    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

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

    Private Sub cb_method_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' A selection of -1 matches no branch, so method keeps its previous value.
        If FirstLoad = False Then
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

    Private Sub txt_formula_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            ' The text is stored exactly as typed on every change, including an empty string.
            CurrentObject.formula = txt_formula.Text
        End If
    End Sub

End Class
