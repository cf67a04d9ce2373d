' Edits a DataClass.geom_text object through a WPF property panel. On the first Loaded event the
' object's current values are copied into the controls, and its aes and stat/position parts are
' handed to the dataAES and txt_StatPos sub-editors. After that, each control's event handler
' writes its change straight back into CurrentObject. CurrentObject must therefore be set before
' the panel loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_text
    Public Property CurrentObject As DataClass.geom_text
    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. It stops Loaded from repopulating the
    ''' controls, and keeps the nudge TextChanged handlers from writing values back while Loaded
    ''' fills them in.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    ''' <summary>
    ''' A stat or position change in txt_StatPos can affect which aesthetics apply, so the
    ''' aesthetics editor is redrawn.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub


    Private Sub prop_geom_text_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()


            ' The aesthetics editor edits CurrentObject.aes itself, so its edits land on the
            ' object without any copy-back step.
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
            ' Maps the stored string to a combo index: "NA" is 0, "FALSE" is 1, "TRUE" is 2. Any
            ' other string leaves the selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            If CurrentObject.parse = True Then
                chb_parse.IsChecked = True
            Else
                chb_parse.IsChecked = False
            End If

            ' Setting Text raises TextChanged. FirstLoad is still True here, so the handler does
            ' not write the value back.
            txt_nudge_x.Text = CurrentObject.nudge_x
            txt_nudge_y.Text = CurrentObject.nudge_y
            If CurrentObject.check_overlap = True Then
                chb_check_overlap.IsChecked = True
            Else
                chb_check_overlap.IsChecked = False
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

    ''' <summary>
    ''' The reverse of the mapping in Loaded. An index outside 0 to 2, such as -1, leaves
    ''' show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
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

    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)

        ' Enter triggers a plot run through the main window's plot definition, passing Nothing for
        ' both sender and arguments.
        If e.Key = Key.Enter Then
            Dim b = CType(My.Application.MainWindow, MainWindow)
            b.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub chb_parse_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.parse = True
    End Sub

    Private Sub chb_parse_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.parse = False
    End Sub

    Private Sub txt_nudge_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            ' The text is stored as typed, with no numeric check.
            CurrentObject.nudge_x = txt_nudge_x.Text
        End If

        ' This runs even during the first load. Any non-empty nudge text, for example "0.5",
        ' clears the position setting to "".
        If txt_nudge_x.Text <> "" Then
            CurrentObject.position.position = ""
        End If

    End Sub

    Private Sub txt_nudge_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            CurrentObject.nudge_y = txt_nudge_y.Text
        End If

        ' Same rule as for nudge_x: a non-empty y nudge also clears the position setting.
        If txt_nudge_y.Text <> "" Then
            CurrentObject.position.position = ""
        End If

    End Sub

    Private Sub chb_check_overlap_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.check_overlap = True
    End Sub

    Private Sub chb_check_overlap_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.check_overlap = False
    End Sub
End Class
