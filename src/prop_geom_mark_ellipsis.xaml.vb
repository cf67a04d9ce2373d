' Property panel that edits a DataClass.geom_mark_ellipsis object. On first load it copies the
' object's fields into the stat/position box, the aesthetics grid, two check boxes, a legend combo
' box and four text boxes. After that, each control's handler writes its value straight back into
' CurrentObject. CurrentObject must be assigned before Loaded fires, since every handler
' dereferences it.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_geom_mark_ellipsis
    Public Property CurrentObject As DataClass.geom_mark_ellipsis
    ''' <summary>
    ''' Guards the Loaded handler, because WPF can raise Loaded again when the panel is re-added to
    ''' the visual tree; without it, every re-entry would reset the controls from the object.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub prop_geom_mark_ellipsis_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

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

            ' Maps the stored legend string to a combo index (NA=0, FALSE=1, TRUE=2), the inverse
            ' of cb_ShowLegend_SelectionChanged; any other string leaves the selection as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            txt_expand.Text = CurrentObject.expand
            txt_tol.Text = CurrentObject.tol
            txt_radius.Text = CurrentObject.radius
            txt_n.Text = CurrentObject.n

            FirstLoad = False
        End If
    End Sub

    Private Sub txt_tol_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.tol = txt_tol.Text
    End Sub

    ''' <summary>
    ''' Fills in a preset expand value by writing to the box, not the object; CurrentObject changes
    ''' only through the box's TextChanged handler.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_expand.Text = "unit(5, ""mm"")"
    End Sub

    ''' <summary>
    ''' When the stat or position changes, the aesthetics grid is redrawn from the m_geom it was
    ''' given on load.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.n = txt_n.Text
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.expand = txt_expand.Text
    End Sub

    Private Sub txt_radius_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.radius = txt_radius.Text
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' A SelectedIndex of -1 (nothing selected) matches no branch, so show_legend keeps its
        ' previous value.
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
            ' Enter in the data box runs the plot by calling the main window's run-button handler
            ' with Nothing for sender and args; the CType cast requires the application's main
            ' window to be a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same preset as the expand menu item, here for radius, going through the radius box.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_radius.Text = "unit(5, ""mm"")"
    End Sub
End Class
