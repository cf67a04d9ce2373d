' A WPF property panel that shows the settings of one geom_density_2d object and writes each user
' edit straight back to that object. On the first Loaded event it copies the object's values into
' the stat/position control, the aesthetics control, the mitre text box, three combo boxes and two
' check boxes; later Loaded events change nothing. Each combo box maps selected index 0 to 2 onto
' a fixed string list, in the same order used when loading, and the check boxes set booleans.
' CurrentObject must be assigned before the panel loads, or the fill fails on a null object.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_density_2d
    Public Property CurrentObject As DataClass.geom_density_2d
    ''' <summary>
    ''' Stays True until the first Loaded pass has filled every control; it gates that one-time fill
    ''' and stops txt_linemitre_TextChanged from writing the text back while it is being set.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        ' A stat change in the stat/position control makes the aesthetics control redraw itself.
        dataAES.RefreshGUI()
    End Sub
    Private Sub prop_geom_density_2d_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        'prevent the first time loading data. only reload data if a new object was selected. The new object will become loaded and trigger this event, otherwise this event will be constantly fired
        If FirstLoad = True Then
            'when needed, update this control to display the new selected object

            'directly update the gui and link it to the data
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            txt_linemitre.Text = CurrentObject.linemitre

            ' A lineend value other than these three strings leaves the combo box's current index
            ' as it is; the same holds for linejoin and show_legend below.
            If CurrentObject.lineend = "round" Then
                cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = "butt" Then
                cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = "square" Then
                cb_lineend.SelectedIndex = 2
            End If

            If CurrentObject.linejoin = "round" Then
                cb_linejoin.SelectedIndex = 0
            ElseIf CurrentObject.linejoin = "mitre" Then
                cb_linejoin.SelectedIndex = 1
            ElseIf CurrentObject.linejoin = "bevel" Then
                cb_linejoin.SelectedIndex = 2
            End If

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

            ' The legend setting is stored as the text "NA", "FALSE" or "TRUE", not as a Boolean.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after all controls are filled, so only edits made after loading reach
            ' linemitre.
            FirstLoad = False

        End If

    End Sub
    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        ' The index order must match the loading code: picking index 1 stores "butt", which the
        ' next load maps back to index 1. With no selection (index -1), lineend is left unchanged.
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = "round"

        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = "butt"

        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = "square"
        End If

    End Sub
    Private Sub cb_linejoin_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If cb_linejoin.SelectedIndex = 0 Then
            CurrentObject.linejoin = "round"

        ElseIf cb_linejoin.SelectedIndex = 1 Then
            CurrentObject.linejoin = "mitre"

        ElseIf cb_linejoin.SelectedIndex = 2 Then
            CurrentObject.linejoin = "bevel"

        End If
    End Sub
    Private Sub txt_linemitre_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Skipped during the first fill, so copying linemitre into the box does not assign it
        ' back.
        If (FirstLoad = False) Then
            CurrentObject.linemitre = txt_linemitre.Text
        End If
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Resets the mitre text to "1"; after loading, the TextChanged handler then stores that
        ' value in linemitre.
        txt_linemitre.Text = "1"
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Enter calls btn_RunPlot_Click on the main window's myPlotDefinition with
        ' Nothing for both arguments; the cast assumes the application's main window is a
        ' MainWindow.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The Checked and Unchecked handlers together keep na_rm equal to the box's state.
    ''' </summary>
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
End Class
