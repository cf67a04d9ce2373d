' A WPF property panel that edits the geom object held in the late-bound CurrentObject. On the
' first Loaded event it copies the object's settings into the controls: the stat/position editor,
' the aesthetics editor, two checkboxes, the legend combo, and the expand and radius text. After
' that, each control's change handler writes its value straight back onto the same object.
' CurrentObject must be set before the panel first loads, because its members are resolved at run
' time.
Imports System.Windows
Imports System.Windows.Controls
Imports DataClass

Public Class prop_geom_mark_rect

    Public Property CurrentObject
    ''' <summary>
    ''' Makes the Loaded handler fill the controls only once, so a later Loaded event does not
    ''' reload them from the object.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub prop_geom_mark_rect_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            ' Setting IsChecked here raises the Checked or Unchecked handler, which writes the
            ' same value back to the object.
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
            ' A show_legend value other than these three strings leaves the combo's selection as
            ' it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            txt_expand.Text = CurrentObject.expand
            txt_radius.Text = CurrentObject.radius

            FirstLoad = False
        End If


    End Sub

    ''' <summary>
    ''' Puts a 5 mm unit expression into the expand box, and the TextChanged handler then stores it
    ''' on the object.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_expand.Text = "unit(5, ""mm"")"


    End Sub

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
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

    ''' <summary>
    ''' Indexes 0, 1 and 2 map to "NA", "FALSE" and "TRUE", mirroring the load code; any other
    ''' index, such as -1 when nothing is selected, leaves show_legend untouched.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then ' NA
            CurrentObject.show_legend = "NA"

        ElseIf cb_ShowLegend.SelectedIndex = 1 Then  ' FALSE
            CurrentObject.show_legend = "FALSE"

        ElseIf cb_ShowLegend.SelectedIndex = 2 Then  ' TRUE
            CurrentObject.show_legend = "TRUE"

        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Enter runs the plot through the main window's plot definition, so the application's main
    ''' window must be a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs)
        If e.Key = Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_radius.Text = "unit(5, ""mm"")"
    End Sub
End Class
