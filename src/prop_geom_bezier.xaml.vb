' Binds a property panel to the DataClass.geom_bezier in CurrentObject. The first Loaded event
' passes the object to the stat/position and aesthetics controls and copies n, na_rm, inherit_aes
' and show_legend into the fields. Afterwards, each handler writes its control's value straight
' back to the object, and Enter in a field runs the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports Xceed.Wpf.AvalonDock
Imports System.Windows.Markup

Public Class prop_geom_bezier

    Public Property CurrentObject As DataClass.geom_bezier
    ''' <summary>
    ''' True until the first Loaded pass completes, so repeated Loaded events do not refill the
    ''' fields. Only the Loaded handler reads it.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        ' Redraws the aesthetics editor after the stat/position control reports a change.
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_bezier_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'Executes Everytime
        If FirstLoad Then
            'Executes at first load
            txt_statPos.objs = CurrentObject
            ' objs is assigned first because RefreshGUI draws from it; the same holds for m_geom
            ' before the aesthetics refresh.
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            ' This assignment raises txt_n_TextChanged, which stores the same text back to n.
            txt_n.Text = CurrentObject.n
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If
            ' inherits 
            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If
            ' Index 0 NA, 1 FALSE, 2 TRUE matches cb_ShowLegend_SelectionChanged. Unknown strings
            ' leave the selection as it is.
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


    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Every edit stores the text verbatim, including empty text.
        CurrentObject.n = txt_n.Text
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Runs the plot through the main window's plot definition, calling its click handler
            ' with null sender and arguments.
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
        ' show_legend
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        ' The Checked and Unchecked pair keeps inherit_aes equal to the checkbox.
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
