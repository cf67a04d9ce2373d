' A WPF property panel for one horizontal error bar layer object, which must be assigned to
' CurrentObject before the panel first loads. On that first Loaded event the panel copies the
' object's stats, aesthetics, na_rm, inherit_aes and show_legend settings into its controls. After
' that, the check box and combo box handlers write each change straight back to the same object.
' Pressing Return in the data text box starts a plot run in the main window.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_geom_errorbarh

    '================================================================================
    ' Properites
    '================================================================================

    Private _CurrentObject As DataClass.geom_errorbarh
    Public Property CurrentObject() As DataClass.geom_errorbarh
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_errorbarh)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded can fire again when the panel re-enters the visual tree, so this flag keeps later
    ''' loads from resetting the controls.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' A stats change redraws the aes control, which was handed this same layer's aes during load.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        '   Update gui
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_errorbarh_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            '   Read content of geom-layer into controls ONCE.
            '   Apply settings to "Stats"-control
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            '   Apply settings to "data/aes"-control
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            '   Set "na_rm" to defined value
            If CurrentObject.na_rm = True Then
                ' Setting IsChecked here may raise the Checked or Unchecked handlers, which only
                ' write back the value just read.
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            '   Set "inherit_aes" to defined value
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If
            '   Set Legend to defined in object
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
        ' Inverse of the load mapping, so index 1 stores "FALSE". With no selection (index -1),
        ' nothing is written.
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

    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = System.Windows.Input.Key.Return Then
            ' The main window is cast to MainWindow, and its run-plot handler is called with
            ' Nothing for both sender and args.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
