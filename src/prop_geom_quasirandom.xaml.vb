' Edits a geom_quasirandom object through a WPF property panel. On the first Loaded event it
' copies the object's fields into checkboxes, text boxes and combo boxes, and hands the object and
' its aes to the txt_StatPos and dataAES child controls. FirstLoad is then cleared. From then on
' the control handlers write the user's choices straight back into the same object, so
' CurrentObject must be assigned before the panel loads. Combo box indexes map to fixed literal
' strings, and pressing Enter in a data box runs the plot through the main window's plot
' definition.
Imports Microsoft.Win32
Imports DataClass

Public Class prop_geom_quasirandom

    ''' <summary>
    ''' Shared by every handler and dereferenced with no null check, so it has to be set before
    ''' Loaded or any control event fires.
    ''' </summary>
    Private _CurrentObject As geom_quasirandom

    Public Property CurrentObject() As geom_quasirandom
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As geom_quasirandom)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. This stops a later Loaded event from
    ''' reloading the controls. It also makes the varwidth, method and groupOnX handlers ignore the
    ''' control changes made during loading.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' Refreshes the aes editor whenever the stat/position control reports a change, so both views
    ''' stay consistent.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_quasirandom_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then

            txt_StatPos.objs = CurrentObject
            ' This panel edits only the stat part, so the position part of the shared control is
            ' hidden.
            txt_StatPos.IsPositionVisible = False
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

            ' show_legend is kept as literal text, with "NA", "FALSE" and "TRUE" mapping to
            ' indexes 0 to 2. Any other value leaves the current selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            If CurrentObject.varwidth = True Then
                chb_varwidth.IsChecked = True
            Else
                chb_varwidth.IsChecked = False
            End If

            txt_bandwidth.Text = CurrentObject.bandwidth
            txt_nbins.Text = CurrentObject.nbins

            ' method is stored with embedded double quotes, so the match is against "smiley"
            ' including its quote characters, which selects index 2.
            If CurrentObject.method = """quasirandom""" Then
                cb_method.SelectedIndex = 0
            ElseIf CurrentObject.method = """pseudorandom""" Then
                cb_method.SelectedIndex = 1
            ElseIf CurrentObject.method = """smiley""" Then
                cb_method.SelectedIndex = 2
            ElseIf CurrentObject.method = """frowney""" Then
                cb_method.SelectedIndex = 3
            End If

            ' groupOnX uses the same text-to-index scheme, with "NULL" at index 0.
            If CurrentObject.groupOnX = "NULL" Then
                cb_groupOnX.SelectedIndex = 0
            ElseIf CurrentObject.groupOnX = "FALSE" Then
                cb_groupOnX.SelectedIndex = 1
            ElseIf CurrentObject.groupOnX = "TRUE" Then
                cb_groupOnX.SelectedIndex = 2
            End If

            txt_dodge_width.Text = CurrentObject.dodge_width

            ' Cleared only after all controls are filled, so the guarded handlers skip the changes
            ' made above.
            FirstLoad = False
        End If
    End Sub

    Private Sub chb_varwidth_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If FirstLoad = True Then Exit Sub
        CurrentObject.varwidth = True
    End Sub

    Private Sub chb_varwidth_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If FirstLoad = True Then Exit Sub
        CurrentObject.varwidth = False
    End Sub

    ''' <summary>
    ''' There is no FirstLoad guard here, and the raw text is stored as typed. For example, typing
    ''' 0.5 stores "0.5", and the load step writes the same value back.
    ''' </summary>
    Private Sub txt_bandwidth_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.bandwidth = txt_bandwidth.Text
    End Sub

    Private Sub txt_nbins_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.nbins = txt_nbins.Text
    End Sub

    ''' <summary>
    ''' Reverses the mapping used on load. An index outside 0 to 3, such as -1 when nothing is
    ''' selected, leaves method as it was.
    ''' </summary>
    Private Sub cb_method_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = True Then Exit Sub
        If cb_method.SelectedIndex = 0 Then
            CurrentObject.method = """quasirandom"""
        ElseIf cb_method.SelectedIndex = 1 Then
            CurrentObject.method = """pseudorandom"""
        ElseIf cb_method.SelectedIndex = 2 Then
            CurrentObject.method = """smiley"""
        ElseIf cb_method.SelectedIndex = 3 Then
            CurrentObject.method = """frowney"""
        End If
    End Sub

    Private Sub cb_groupOnX_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = True Then Exit Sub
        If cb_groupOnX.SelectedIndex = 0 Then
            CurrentObject.groupOnX = "NULL"
        ElseIf cb_groupOnX.SelectedIndex = 1 Then
            CurrentObject.groupOnX = "FALSE"
        ElseIf cb_groupOnX.SelectedIndex = 2 Then
            CurrentObject.groupOnX = "TRUE"
        End If
    End Sub

    Private Sub txt_dodge_width_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.dodge_width = txt_dodge_width.Text
    End Sub

    ''' <summary>
    ''' Unguarded, so the load step's assignment writes the current value back unchanged.
    ''' </summary>
    Private Sub chb_na_rm_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverses the show_legend mapping. Any index outside 0 to 2 leaves the stored text untouched.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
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

    ''' <summary>
    ''' Enter runs the plot directly through the main window's plot definition, passing Nothing for
    ''' the sender and the arguments. The cast requires the application's main window to be a
    ''' MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
