' Edits a geom_spoke object through this property panel. The first Loaded run copies the object's
' settings into the controls. After that, each control event writes its value straight back to the
' same object. The stat/position editor and the aesthetics panel both work on that object, and a
' stat change refreshes the aesthetics panel. CurrentObject must be set before the panel loads,
' because the load handler reads it directly.
Imports System.Windows.Controls
Imports System.Windows

Public Class prop_geom_spoke
    Public Property CurrentObject() As DataClass.geom_spoke

    ''' <summary>
    ''' WPF can raise Loaded again when the panel re-enters the visual tree, so this flag stops the
    ''' controls being reset then. It also keeps the arrow text from being written back while it is
    ''' being filled in.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_spoke_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            ' The aesthetics panel must point at the object's aes before its refresh, or it would
            ' redraw whatever it held before.
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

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

            ' A show_legend value other than these three strings leaves the combo box on its
            ' previous selection.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            txt_arrow.Text = CurrentObject.arrow
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_arrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            CurrentObject.arrow = txt_arrow.Text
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

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_arrow.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Dim mywin As New win_Arrow
        mywin.ShowDialog()
        ' Cancelling the dialog leaves the arrow text as it was. Applying replaces it, and the
        ' text-changed handler then stores it on the object.
        If mywin.IsApply Then
            txt_arrow.Text = mywin.GetCode
        End If
    End Sub

End Class
