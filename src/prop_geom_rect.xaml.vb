' Edits the options of one rect layer object from a WPF panel. On the first Loaded event, the
' object's na_rm, inherit_aes and show_legend values are copied into the check boxes and combo
' box. Later, each control's change handler writes straight back to the same object, so nothing
' needs to be saved afterwards. CurrentObject is shared with the stat/position control and the
' aesthetics control, and it must be set before the panel loads.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports SearchOption = System.IO.SearchOption
Public Class prop_geom_rect
    Public Property CurrentObject() As DataClass.geom_rect
    ''' <summary>
    ''' WPF can raise Loaded again when the panel re-enters the visual tree, so this flag makes sure
    ''' the controls are filled from the object only once.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_StatPos.StatChanged
        ' A new stat or position choice can change which aesthetics apply, so the aesthetics list
        ' is redrawn.
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_rect_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            ' The object is handed over before RefreshGUI so the refresh reads this layer's
            ' values.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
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
            ' The strings map to combo indices as "NA" to 0, "FALSE" to 1 and "TRUE" to 2; any
            ' other value leaves the selection as it is.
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

    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter runs the plot through the main window's run button handler, with
            ' Nothing for sender and arguments.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        ' This is the reverse of the mapping used on load, so index 1 stores "FALSE"; an index of
        ' -1 changes nothing.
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
