''' <summary>
''' Lets the user edit one treemap geom object through WPF controls, writing each change straight
''' back to that object. On the first Loaded event it passes the object to the stat/position editor
''' and its aes to the aesthetics editor. It then fills the fixed, na_rm and inherit_aes checkboxes
''' and the show_legend combo from the object's fields. From then on, the checkbox and combo
''' handlers copy the user's choices back. A stat change refreshes the aesthetics editor, and Enter
''' in the data box starts the main window's plot run.
''' </summary>
Public Class prop_geom_treemap
    ''' <summary>
    ''' Declared without a type, so it is Object. Members such as fixed, aes and show_legend are
    ''' therefore resolved only at run time, and a missing member fails only when it is reached.
    ''' </summary>
    Public Property CurrentObject
    ''' <summary>
    ''' Guards the load code below so it runs once; repeated Loaded events would otherwise overwrite
    ''' the user's pending control state.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Private Sub prop_geom_treemap_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()


            ' Besides na_rm and inherit_aes, a treemap also carries a fixed flag, mirrored here
            ' and written back by the chb_fixed handlers.
            If CurrentObject.fixed = True Then
                chb_fixed.IsChecked = True
            Else
                chb_fixed.IsChecked = False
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

            ' Index order must match the combo items: "NA" is 0, "FALSE" is 1, "TRUE" is 2. An
            ' unrecognised value leaves the selection unchanged.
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
        ' Inverse of the mapping in the Loaded handler. A selection index of -1 writes nothing.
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

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Calls the plot definition's run-button handler directly with Nothing arguments.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        ' The chosen stat can change which aesthetics apply, so the aesthetics editor is redrawn.
        dataAES.RefreshGUI()
    End Sub

    Private Sub chb_fixed_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.fixed = True
    End Sub

    Private Sub chb_fixed_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.fixed = False
    End Sub
End Class
