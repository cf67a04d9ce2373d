' Binds a property panel to the DataClass.geom_beeswarm held in CurrentObject. On the first Loaded
' event it hands the object to the stat/position and aesthetics controls, then copies each stored
' setting into the checkboxes, combo boxes and text boxes, turning stored strings into fixed list
' indexes. After that, each control's handler writes its new value straight back to CurrentObject,
' so that object is the one piece of shared state. Pressing Enter in a field runs the plot through
' the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports Xceed.Wpf.AvalonDock
Imports System.Windows.Markup

Public Class prop_geom_beeswarm

    ''' <summary>
    ''' Must be set before the panel first loads, because the Loaded handler dereferences it.
    ''' </summary>
    Public Property CurrentObject As DataClass.geom_beeswarm
    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. WPF raises Loaded again whenever the panel
    ''' re-enters the visual tree, and this flag stops the fields from being refilled each time.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        ' Redraws the aesthetics editor after the stat/position control reports a change.
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_beeswarm_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'Executes Everytime
        If FirstLoad Then
            'Executes at first load
            txt_statPos.objs = CurrentObject
            ' The position choice is hidden for this geom. Both objs, set above, and this flag are
            ' in place before RefreshGUI draws the control.
            txt_statPos.IsPositionVisible = False
            txt_StatPos.RefreshGUI()
            ' The aesthetics editor works on the geom's aes object, so it is assigned before its
            ' refresh.
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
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
            If CurrentObject.show_legend = "NA" Then
                ' The index order 0 NA, 1 FALSE, 2 TRUE matches cb_ShowLegend_SelectionChanged.
                ' Any other string leaves the current selection as it is.
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' priority beeswarm
            If CurrentObject.priority = ControlChars.Quote + "ascending" + ControlChars.Quote Then
                ' Stored priority values include literal quote characters. For example, index 2
                ' matches a nine-character value: a quote, density, a quote.
                cb_priority.SelectedIndex = 0
            ElseIf CurrentObject.priority = ControlChars.Quote + "descending" + ControlChars.Quote Then
                cb_priority.SelectedIndex = 1
            ElseIf CurrentObject.priority = ControlChars.Quote + "density" + ControlChars.Quote Then
                cb_priority.SelectedIndex = 2
            ElseIf CurrentObject.priority = ControlChars.Quote + "random" + ControlChars.Quote Then
                cb_priority.SelectedIndex = 3
            ElseIf CurrentObject.priority = ControlChars.Quote + "none" + ControlChars.Quote Then
                cb_priority.SelectedIndex = 4
            End If
            ' Setting Text here raises txt_cex_TextChanged, which writes the same text back to
            ' cex.
            txt_cex.Text = CurrentObject.cex
            ' groupOnX  
            If CurrentObject.groupOnX = "NULL" Then
                ' groupOnX uses unquoted NULL, FALSE and TRUE at indexes 0 to 2, the same mapping
                ' as cb_groupOnX_SelectionChanged.
                cb_groupOnX.SelectedIndex = 0
            ElseIf CurrentObject.groupOnX = "FALSE" Then
                cb_groupOnX.SelectedIndex = 1
            ElseIf CurrentObject.groupOnX = "TRUE" Then
                cb_groupOnX.SelectedIndex = 2
            End If
            txt_dodge_width.Text = CurrentObject.dodge_width

            ' Cleared only after every control is filled, so the guarded handlers ignore the
            ' selection changes caused above.
            FirstLoad = False
        End If
    End Sub

    Private Sub cb_priority_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Changes raised before or during the first load are ignored, so the combo box's initial
        ' state cannot overwrite the priority read from CurrentObject.
        If FirstLoad = True Then
            Exit Sub
        End If
        ' This is the reverse of the Loaded mapping. An index outside 0 to 4, such as -1 when
        ' nothing is selected, leaves priority unchanged.
        If cb_priority.SelectedIndex = 0 Then
            CurrentObject.priority = ControlChars.Quote + "ascending" + ControlChars.Quote
        ElseIf cb_priority.SelectedIndex = 1 Then
            CurrentObject.priority = ControlChars.Quote + "descending" + ControlChars.Quote
        ElseIf cb_priority.SelectedIndex = 2 Then
            CurrentObject.priority = ControlChars.Quote + "density" + ControlChars.Quote
        ElseIf cb_priority.SelectedIndex = 3 Then
            CurrentObject.priority = ControlChars.Quote + "random" + ControlChars.Quote
        ElseIf cb_priority.SelectedIndex = 4 Then
            CurrentObject.priority = ControlChars.Quote + "none" + ControlChars.Quote
        End If
    End Sub

    Private Sub txt_cex_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' There is no FirstLoad guard here. Every change copies the whole text to cex verbatim,
        ' including empty text.
        CurrentObject.cex = txt_cex.Text
    End Sub

    Private Sub cb_groupOnX_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Same guard as the priority handler, for the same reason.
        If FirstLoad = True Then
            Exit Sub
        End If
        If cb_groupOnX.SelectedIndex = 0 Then
            CurrentObject.groupOnX = "NULL"
        ElseIf cb_groupOnX.SelectedIndex = 1 Then
            CurrentObject.groupOnX = "FALSE"
        ElseIf cb_groupOnX.SelectedIndex = 2 Then
            CurrentObject.groupOnX = "TRUE"
        End If
    End Sub

    Private Sub txt_dodge_width_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Copied verbatim on each change, with no FirstLoad guard.
        CurrentObject.dodge_width = txt_dodge_width.Text
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        ' The Checked and Unchecked pair keeps na_rm equal to the box. The IsChecked assignment
        ' during load fires one of them too.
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

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter runs the plot by calling the plot definition's click handler directly with null
        ' sender and arguments; other keys do nothing. CType throws if the application's main
        ' window is not a MainWindow.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
