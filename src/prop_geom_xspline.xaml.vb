' Edits the settings of a DataClass.geom_xspline object through a WPF panel. CurrentObject must be
' assigned before the panel loads. On the first Loaded event the controls are filled from it, and
' the stat/position and aesthetics sub-editors are pointed at the same object and its aes. After
' that, each control's change handler writes its value straight back to that object, so the panel
' keeps no copy of its own. Pressing Enter asks the main window to run the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_xspline
    Private _CurrentObject As DataClass.geom_xspline
    Property CurrentObject As DataClass.geom_xspline
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.geom_xspline)
            _CurrentObject = value
        End Set
    End Property

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_xspline_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Runs only once, so a later Loaded event, such as when the panel is shown again, does not
        ' reset the controls to the object's values. FirstLoad is cleared at the end of this
        ' block.
        If Me.FirstLoad Then
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()
            Me.dataAES.m_geom = CurrentObject.aes

            Me.dataAES.RefreshGUI()

            Me.txt_spline_shape.Text = CurrentObject.spline_shape
            If CurrentObject.open Then
                chb_open.IsChecked = True
            Else
                chb_open.IsChecked = False
            End If

            If CurrentObject.rep_ends Then
                chb_rep_ends.IsChecked = True
            Else
                chb_rep_ends.IsChecked = False
            End If

            If CurrentObject.na_rm Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If

            ' Maps the legend string to a combo index: "NA" gives 0, "FALSE" gives 1, "TRUE" gives
            ' 2. Any other string leaves the selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If
            Me.FirstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter re-runs the whole plot through the main window's run-button handler, passing
            ' no sender or arguments.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverses the mapping used in the Loaded handler. An index of -1 (no selection) leaves
    ''' show_legend as it was.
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

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. The open and rep_ends handlers read it to
    ''' ignore changes made while the controls are being filled.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub txt_spline_shape_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.spline_shape = txt_spline_shape.Text
    End Sub

    Private Sub chb_open_Checked(sender As Object, e As RoutedEventArgs)
        ' Setting IsChecked during loading raises this event. The guard keeps that load-time
        ' change from being written back to the object.
        If Not FirstLoad Then
            CurrentObject.open = True
        End If
    End Sub

    Private Sub chb_open_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            CurrentObject.open = False
        End If
    End Sub

    Private Sub chb_rep_ends_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            CurrentObject.rep_ends = True
        End If

    End Sub

    Private Sub chb_rep_ends_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            CurrentObject.rep_ends = False
        End If
    End Sub
End Class
