''' <summary>
''' Edits a vertical-line layer object held in CurrentObject, which must be assigned before the
''' first load. The first Loaded event passes the object's aes to the aesthetics editor and copies
''' na_rm and show_legend into their controls. Afterwards, the handlers write changes straight back,
''' and Enter in the data box runs the plot through the main window.
''' </summary>
Public Class prop_geom_vline
    Private _CurrentObject As DataClass.geom_vline
    Public Property CurrentObject() As DataClass.geom_vline
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_vline)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Only limits Loaded to its first pass; none of the handlers here check it, so values set
    ''' during loading are written back unchanged.
    ''' </summary>
    Private FirstLoad As Boolean = True
    Private Sub prop_geom_vline_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If (FirstLoad) Then
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            

            If (CurrentObject.na_rm) Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If


            ' Index order NA, FALSE, TRUE must match cb_ShowLegend_SelectionChanged; any other
            ' text leaves the selection as it was.
            If (CurrentObject.show_legend = "NA") Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf (CurrentObject.show_legend = "FALSE") Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf (CurrentObject.show_legend = "TRUE") Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Runs the plot through the main window's run-button handler, passing Nothing for sender
        ' and arguments.
        If e.Key = Key.Enter Then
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
        If (cb_ShowLegend.SelectedIndex = 0) Then
            CurrentObject.show_legend = "NA"
        ElseIf (cb_ShowLegend.SelectedIndex = 1) Then
            CurrentObject.show_legend = "FALSE"
        ElseIf (cb_ShowLegend.SelectedIndex = 2) Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

 
End Class
