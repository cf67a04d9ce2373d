' Shows and edits the settings of one DataClass.geom_bin2d object in a WPF panel. The first Loaded
' event copies the object's values into the stat/position control, the aesthetics control, the
' text boxes, the check boxes and the legend combo box. After that, each control's event handler
' writes user changes straight back to CurrentObject. FirstLoad separates the one-time fill from
' later edits.
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_bin2d

    Private _CurrentObject As DataClass.geom_bin2d
    ''' <summary>
    ''' Must be assigned before the control raises Loaded, because the load handler dereferences it
    ''' without a null check.
    ''' </summary>
    Public Property CurrentObject() As DataClass.geom_bin2d
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_bin2d)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True until the first Loaded pass ends. It stops the text handlers from writing back
    ''' during that fill, and it stops later Loaded events from overwriting the user's edits with
    ''' the stored values.
    ''' </summary>
    Private FirstLoad As Boolean = True


    ''' <summary>
    ''' A change of stat or position can affect which aesthetics apply, so the aesthetics panel is
    ''' redrawn.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_bin2d_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            ' The aesthetics control works on the object's own aes instance, so edits made there
            ' change CurrentObject directly.
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' Setting Text raises TextChanged, but FirstLoad is still True, so these values are
            ' not written back.
            txt_bins.Text = CurrentObject.bins
            txt_binwidth.Text = CurrentObject.binwidth

            If CurrentObject.drop = True Then
                chb_drop.IsChecked = True
            Else
                chb_drop.IsChecked = False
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
            ' Any other stored string matches none of these branches and leaves the combo box's
            ' current selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' From here on, text edits are pushed to CurrentObject.
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_bins_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not FirstLoad Then
            ' The text is stored without validation, so expressions such as c(10,20) reach the
            ' object as typed.
            CurrentObject.bins = txt_bins.Text
        End If
    End Sub

    Private Sub txt_binwidth_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Not FirstLoad Then
            CurrentObject.binwidth = txt_binwidth.Text
        End If
    End Sub

    ''' <summary>
    ''' The check box handlers are not gated by FirstLoad. Setting IsChecked during load raises them
    ''' and writes the same value back.
    ''' </summary>
    Private Sub chb_drop_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.drop = True
    End Sub

    Private Sub chb_drop_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.drop = False
    End Sub

    Private Sub txt_Data_KeyUp(sender As System.Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter runs the plot as if the main window's run button were clicked,
            ' passing Nothing for sender and args.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' The index order must match the mapping in the load handler: 0 is NA, 1 is FALSE, 2 is TRUE.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub MenuItem_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' Each preset only sets the text. The resulting TextChanged event stores it in
        ' CurrentObject.bins, once the first load has finished.
        Select Case CType(sender, MenuItem).Header
            Case "10"
                txt_bins.Text = 10
            Case "30"
                txt_bins.Text = 30
            Case "50"
                txt_bins.Text = 50
            Case "100"
                txt_bins.Text = 100
            Case "10 x 20"
                txt_bins.Text = "c(10,20)"
            Case "20 x 10"
                txt_bins.Text = "c(20,10)"
        End Select
    End Sub


    Private Sub MenuItem_Click_1(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' These are the same presets as for bins, applied to the binwidth text box. They reach
        ' CurrentObject.binwidth through its TextChanged handler.
        Select Case CType(sender, MenuItem).Header
            Case "10"
                txt_binwidth.Text = 10
            Case "30"
                txt_binwidth.Text = 30
            Case "50"
                txt_binwidth.Text = 50
            Case "100"
                txt_binwidth.Text = 100
            Case "10 x 20"
                txt_binwidth.Text = "c(10,20)"
            Case "20 x 10"
                txt_binwidth.Text = "c(20,10)"
        End Select
    End Sub
End Class
