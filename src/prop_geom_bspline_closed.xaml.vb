' Edits a DataClass.geom_bspline_closed object through a WPF property panel, in the same pattern
' as the open B-spline panel. It has no line-end or spline-type controls. On the first Loaded
' event, the object's values fill the controls and the object is passed to the stat/position and
' aesthetics editors. From then on, each control handler writes its change back into
' CurrentObject. Pressing Enter in the data box runs the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Forms
Imports System.Windows.Input
Imports Xceed.Wpf.AvalonDock

Public Class prop_geom_bspline_closed
    ''' <summary>
    ''' Backing field that must be set before Loaded fires, since the load code reads its members
    ''' without a null check.
    ''' </summary>
    Private _CurrentObject As DataClass.geom_bspline_closed
    Public Property CurrentObject() As DataClass.geom_bspline_closed
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_bspline_closed)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Keeps the control setup to the first Loaded event, because WPF may raise Loaded more than
    ''' once for the same panel.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    ''' <summary>
    ''' Redraws the aesthetics editor whenever the stat or position selection changes.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_bspline_closed_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        If FirstLoad Then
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

            ' Maps NA, FALSE and TRUE to indices 0, 1 and 2. Unrecognised text leaves the current
            ' selection untouched.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            txt_n.Text = CurrentObject.n

            ' Set only after all controls are filled, so a repeated Loaded event changes nothing.
            FirstLoad = False
        End If

    End Sub

    Private Sub txt_n_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        ' Copies the text unvalidated on every change, so CurrentObject.n always mirrors the box.
        CurrentObject.n = txt_n.Text
    End Sub


    Private Sub chb_na_rm_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub


    Private Sub chb_na_rm_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' The reverse of the mapping used when loading. No selection (-1) leaves show_legend as it
        ' was.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub


    Private Sub chb_inheritAes_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        ' Any key other than Enter is ignored. Enter calls the main window's run handler directly,
        ' passing Nothing for sender and event data.
        If e.Key = Key.Enter Then
            Dim mainwind As MainWindow = My.Application.MainWindow
            mainwind.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub
End Class
