' Binds a property panel to a geom_errorbar object so that it can be edited in WPF. The first
' Loaded event copies the object's na_rm, inherit_aes and show_legend values into the checkboxes
' and combo. It also gives the object to the stat/position control and its aes to the aesthetics
' control. The change handlers write each control's value back into CurrentObject. Enter in the
' data box runs the plot through the main window.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Data.SqlClient
Imports DataClass
Public Class prop_geom_errorbar


    ''' <summary>
    ''' Must be assigned before Loaded, because the load handler and every change handler use it
    ''' directly.
    ''' </summary>
    Property CurrentObject As DataClass.geom_errorbar



    ''' <summary>
    ''' Keeps the control initialisation to the first Loaded event, since WPF may raise Loaded again
    ''' when the panel is re-attached.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Redraws the aesthetics control after the stat/position control reports a change.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_errorbar_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = Me.CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = Me.CurrentObject.aes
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

            ' The strings map to the combo's item order: NA is 0, FALSE is 1, TRUE is 2. An
            ' unknown string leaves the selection unchanged.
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

    ''' <summary>
    ''' Index -1 (no selection) matches no branch, so show_legend keeps its value.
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
    ''' Enter triggers the main window's plot run by calling its button handler with Nothing
    ''' arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


End Class
