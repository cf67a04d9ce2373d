' Edits a geom_step object through this property panel. The first Loaded run copies its direction,
' NA removal, aesthetic inheritance and legend settings into the controls. Afterwards each control
' event writes its choice back to the same object. The stat/position editor and the aesthetics
' panel share that object, and a stat change makes the aesthetics panel refresh.
Imports System.Windows.Controls
Imports System.Windows

Public Class prop_geom_step
    Public Property CurrentObject() As DataClass.geom_step

    ''' <summary>
    ''' Loaded may fire again when the panel is shown again, so after the first run this flag stops
    ''' the controls being reset from the object.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_step_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' hv maps to index 0 and vh to index 1, the same mapping the selection handler uses
            ' when writing back. Any other value leaves the combo box as it was.
            If CurrentObject.direction = "hv" Then
                cb_direction.SelectedIndex = 0
            ElseIf CurrentObject.direction = "vh" Then
                cb_direction.SelectedIndex = 1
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

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Indexes 0, 1 and 2 map to NA, FALSE and TRUE, mirroring the load handler. An index of -1
        ' (no selection) leaves show_legend unchanged.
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
            ' Pressing Enter reruns the plot through the main window's run button handler. The
            ' cast requires the application's main window to be a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_direction_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_direction.SelectedIndex = 0 Then
            CurrentObject.direction = "hv"
        ElseIf cb_direction.SelectedIndex = 1 Then
            CurrentObject.direction = "vh"
        End If
    End Sub
End Class
