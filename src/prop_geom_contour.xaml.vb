' Binds a property panel to a contour layer object held in CurrentObject. On first load it copies
' the object's settings into the controls, and after that each control change is written straight
' back to the object. The stat/position editor and the aesthetics editor get the object, or its
' aes, before their own refresh. The combo boxes map fixed indexes to option strings in both
' directions, so item order in each box must match those mappings.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_contour
    
    ''' <summary>
    ''' Must be set before the panel loads; every handler dereferences it directly.
    ''' </summary>
    Property CurrentObject As DataClass.geom_contour
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, which also keeps the mitre box from writing
    ''' back during that pass.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        ' A new stat or position can change which aesthetics apply, so the aesthetics editor is
        ' redrawn.
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_contour_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' Loaded can fire again when the panel re-enters the visual tree; the flag stops the
        ' controls being refilled each time.
        If FirstLoad Then
            ' The object is assigned first so the refresh reads it.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            ' Assigned while FirstLoad is still True, so TextChanged does not copy it straight
            ' back.
            txt_linemitre.Text = CurrentObject.linemitre


            ' Setting SelectedIndex fires SelectionChanged, which writes the same string back:
            ' "butt" selects index 1, and the handler sets lineend to "butt" again. A string
            ' outside the three leaves the index as it was.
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

            ' Indexes 0, 1 and 2 stand for NA, FALSE and TRUE.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, so later mitre edits reach the object.
            FirstLoad = False
        End If
    End Sub


    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_lineend.SelectionChanged
        ' An index outside 0 to 2, such as -1 with nothing selected, leaves lineend unchanged.
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = "round"
        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = "butt"
        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = "square"
        End If
    End Sub

    Private Sub cb_linejoin_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_linejoin.SelectionChanged
        If cb_linejoin.SelectedIndex = 0 Then
            CurrentObject.linejoin = "round"
        ElseIf cb_linejoin.SelectedIndex = 1 Then
            CurrentObject.linejoin = "mitre"
        ElseIf cb_linejoin.SelectedIndex = 2 Then
            CurrentObject.linejoin = "bevel"
        End If
    End Sub
    Private Sub txt_linemitre_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txt_linemitre.TextChanged
        If Not FirstLoad Then
            ' The text is stored as typed, empty or not, with no numeric check.
            CurrentObject.linemitre = txt_linemitre.Text
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs) Handles txt_linemitre.KeyUp
        If e.Key = Key.Enter Then
            ' Runs the plot through the main window's plot definition, passing Nothing for sender
            ' and arguments.
            CType(System.Windows.Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs) Handles chb_na_rm.Checked
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs) Handles chb_na_rm.Unchecked
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cb_ShowLegend.SelectionChanged
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs) Handles chb_inheritAes.Checked
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs) Handles chb_inheritAes.Unchecked
        CurrentObject.inherit_aes = False
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' After first load this also sets linemitre to "1" through the TextChanged handler.
        txt_linemitre.Text = "1"
    End Sub
End Class
