''' <summary>
''' Binds a segment-geometry property panel to the DataClass.geom_segment in CurrentObject, which
''' must be set before the control loads. The first Loaded event fills the stat/position and
''' aesthetics editors, the check boxes, the legend and line-end combo boxes and the arrow text box
''' from the model, then clears FirstLoad. From then on, each handler writes edits back to the
''' model. The arrow text can be typed, reset to NULL, or filled from a win_Arrow dialog, and every
''' route ends in txt_arrow_TextChanged.
''' </summary>
Public Class prop_geom_segment
    Public Property CurrentObject As DataClass.geom_segment
    Private FirstLoad As Boolean = True
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub


    Private Sub prop_geom_segment_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()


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

            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Set while FirstLoad is still True, so txt_arrow_TextChanged does not copy it back.
            ' The line end maps "round" to index 0, "butt" to 1 and "square" to 2; other strings
            ' leave the selection unchanged.
            txt_arrow.Text = CurrentObject.arrow
            If CurrentObject.lineend = "round" Then
                cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = "butt" Then
                cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = "square" Then
                cb_lineend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, so guarded handlers skip the load-time
            ' changes.
            FirstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Unguarded, so the load-time selection writes the same string back; an index of -1 leaves
    ''' lineend unchanged.
    ''' </summary>
    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = "round"
        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = "butt"
        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = "square"
        End If
    End Sub
    ''' <summary>
    ''' Only edits made after loading reach CurrentObject.arrow, including text set by the two menu
    ''' items.
    ''' </summary>
    Private Sub txt_arrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.arrow = txt_arrow.Text
        End If
    End Sub


    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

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

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Same Enter shortcut as the other property panels: it calls the main window's run
            ' handler with Nothing arguments, and DirectCast throws if the main window is not a
            ' MainWindow.
            DirectCast(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Puts the literal text NULL in the box; txt_arrow_TextChanged then stores it in the
        ' model.
        txt_arrow.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Dim win As New win_Arrow
        ' Modal, so execution waits here until the dialog closes. Its code replaces the arrow text
        ' only when IsApply is True, so a cancelled dialog leaves the text as it was.
        win.ShowDialog()
        If win.IsApply Then
            txt_arrow.Text = win.GetCode
        End If
    End Sub
End Class
