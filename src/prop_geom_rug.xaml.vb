' Binds a rug-geometry property panel to the DataClass.geom_rug in CurrentObject, which must be
' set before the control loads. On the first Loaded event, model values are copied into the
' stat/position editor, the aesthetics editor, the check boxes and the legend combo box. After
' that, each control's handler writes user changes straight back to the model. FirstLoad separates
' the two phases, and a stat/position change refreshes the aesthetics editor.
Imports System.ComponentModel
Public Class prop_geom_rug
    Public Property CurrentObject As DataClass.geom_rug
    ''' <summary>
    ''' Stays True until the first Loaded pass ends. It guards the side handlers, and it stops later
    ''' Loaded events (WPF raises Loaded again when the control re-enters the visual tree) from
    ''' overwriting user edits with model values.
    ''' </summary>
    Private FirstLoad As Boolean = True
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub



    Private Sub prop_geom_rug_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then

            ' Each editor receives its object before RefreshGUI, so the refresh reads the current
            ' model.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ' Side boxes are only ticked here, never cleared, so a side that is False keeps
            ' whatever state the box already has.
            If CurrentObject.Side_B Then
                chb_sides_B.IsChecked = True
            End If

            If CurrentObject.Side_L Then
                chb_sides_L.IsChecked = True
            End If

            If CurrentObject.Side_R Then
                chb_sides_R.IsChecked = True
            End If

            If CurrentObject.Side_T Then
                chb_sides_T.IsChecked = True
            End If

            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If


            ' Maps "NA" to index 0, "FALSE" to 1 and "TRUE" to 2; any other string leaves the
            ' selection untouched. The na_rm, inherit_aes and legend handlers have no FirstLoad
            ' guard, so these load-time assignments write the same values back to the model.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared last, so the guarded handlers ignore every control change made above.
            FirstLoad = False
        End If
    End Sub




    Private Sub chb_sides_T_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.Side_T = True
        End If
    End Sub

    Private Sub chb_sides_T_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.Side_T = False
        End If
    End Sub

    Private Sub chb_sides_R_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.Side_R = True
        End If
    End Sub

    Private Sub chb_sides_R_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.Side_R = False
        End If
    End Sub

    Private Sub chb_sides_B_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.Side_B = True
        End If
    End Sub

    Private Sub chb_sides_B_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.Side_B = False
        End If
    End Sub

    Private Sub chb_sides_L_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.Side_L = True
        End If
    End Sub

    Private Sub chb_sides_L_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.Side_L = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Enter reruns the plot by calling the main window's run handler directly with Nothing
            ' for both arguments; DirectCast throws if the main window is not a MainWindow.
            DirectCast(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Inverse of the load mapping; a SelectedIndex of -1 (no selection) leaves show_legend
    ''' unchanged.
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
End Class
