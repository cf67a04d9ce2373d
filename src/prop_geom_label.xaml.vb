' Edits a geom_label object held in CurrentObject. On the first Loaded event it copies the
' object's flags, legend choice, nudges and label settings into the controls, and each handler
' then writes user edits straight back to that object. The stat/position editor receives the
' object and the aes editor receives its aes. CurrentObject must therefore be set before the panel
' first loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_label
    Public Property CurrentObject As DataClass.geom_label
    ''' <summary>
    ''' True until the first Loaded pass finishes; the TextChanged handlers check it so filling the
    ''' text boxes does not write the same values back.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    ''' <summary>
    ''' Redraws the aes editor whenever the stat/position editor reports a stat change.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_label_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Runs only once, so a later Loaded event does not overwrite edits already made in the
        ' controls.
        If FirstLoad = True Then
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.dataAES.m_geom = Me.CurrentObject.aes                         'set current aes properties
            Me.dataAES.RefreshGUI()                                          'refresh gui property value

            If Me.CurrentObject.na_rm = True Then chb_na_rm.IsChecked    = True Else chb_na_rm.IsChecked    = False
            If Me.CurrentObject.inherit_aes = True Then chb_inheritAes.IsChecked = True Else chb_inheritAes.IsChecked = False

            ' Legend strings map to combo indexes NA=0, FALSE=1, TRUE=2; any other string leaves
            ' the selection unchanged.
            If Me.CurrentObject.show_legend = "NA"    Then Me.cb_ShowLegend.SelectedIndex = 0
            If Me.CurrentObject.show_legend = "FALSE" Then Me.cb_ShowLegend.SelectedIndex = 1
            If Me.CurrentObject.show_legend = "TRUE"  Then Me.cb_ShowLegend.SelectedIndex = 2

            If Me.CurrentObject.parse = True Then chb_parse.IsChecked = True Else chb_parse.IsChecked = False

            Me.txt_nudge_x.Text = Me.CurrentObject.nudge_x
            Me.txt_nudge_y.Text = Me.CurrentObject.nudge_y
            Me.txt_label_padding.Text = Me.CurrentObject.label_padding
            Me.txt_label_r.Text = Me.CurrentObject.label_r
            Me.txt_label_size.Text = Me.CurrentObject.label_size

            ' Cleared last, so the text assignments above run their TextChanged handlers while it
            ' is still True.
            FirstLoad = False
        End If
    End Sub


    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = False
    End Sub


    ''' <summary>
    ''' Inverse of the load mapping; an index outside 0 to 2, such as -1 with nothing selected,
    ''' leaves show_legend as it was.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then Me.CurrentObject.show_legend = "NA"
        If Me.cb_ShowLegend.SelectedIndex = 1 Then Me.CurrentObject.show_legend = "FALSE"
        If Me.cb_ShowLegend.SelectedIndex = 2 Then Me.CurrentObject.show_legend = "TRUE"
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = False
    End Sub


    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim m_Mainwindow As MainWindow
            m_Mainwindow = My.Application.MainWindow
            ' Enter runs the whole plot through the main window's plot definition, passing Nothing
            ' for sender and event args.
            m_Mainwindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub chb_parse_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.parse = True
    End Sub

    Private Sub chb_parse_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.parse = False
    End Sub


    Private Sub txt_nudge_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then Me.CurrentObject.nudge_x = txt_nudge_x.Text
        ' Not guarded by FirstLoad, so even loading a nudge such as 0.5 empties the position name.
        If Me.txt_nudge_x.Text <> "" Then Me.CurrentObject.position.position = ""

    End Sub

    Private Sub txt_nudge_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then Me.CurrentObject.nudge_y = txt_nudge_y.Text
        If Me.txt_nudge_y.Text <> "" Then Me.CurrentObject.position.position = ""
    End Sub

    Private Sub txt_label_padding_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Stored as typed, with no numeric check.
        If FirstLoad = False Then Me.CurrentObject.label_padding = txt_label_padding.Text
    End Sub

    Private Sub txt_label_r_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then Me.CurrentObject.label_r = txt_label_r.Text
    End Sub

    Private Sub txt_label_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then Me.CurrentObject.label_size = txt_label_size.Text
    End Sub

End Class
