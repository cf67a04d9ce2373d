' Property panel that ties a histogram layer object to its form controls. On the first Loaded
' event it copies the layer's stat/position, aesthetics, bin settings, NA handling, aes
' inheritance and legend mode into the controls. After that, each control's handler writes its
' value back to CurrentObject. The FirstLoad flag stops the text-box handlers from writing while
' the boxes are being filled, and pressing Enter in the data box runs the plot through the main
' window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports Norvetix.DataClass

Public Class prop_geom_histogram
    ''' <summary>
    ''' Layer being edited; it must be set before the panel loads, because the Loaded handler reads
    ''' its members without a null check.
    ''' </summary>
    Public Property CurrentObject As geom_histogram

    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so filling the text boxes does not echo values
    ''' back, and later Loaded events do not refill the controls over the user's edits.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    ''' <summary>
    ''' When the stat or position changes, the aesthetics grid is redrawn so it matches.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_histogram_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If FirstLoad Then
            ' The stat/position control gets the object before dataAES is refreshed, so the
            ' aesthetics grid is drawn after it.
            Me.txt_StatPos.objs = CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.dataAES.m_geom = CurrentObject.aes
            Me.dataAES.RefreshGUI()

            Me.txt_binwidth.Text = CurrentObject.binwidth
            Me.txt_bins.Text = CurrentObject.bins
            Me.txt_breaks.Text = CurrentObject.breaks

            ' The checkbox handlers are not gated by FirstLoad, so setting IsChecked here can only
            ' write the same value back to CurrentObject.
            If CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If

            ' Legend mode is stored as the text NA, FALSE or TRUE, mapped to combo index 0, 1 or
            ' 2; any other text leaves the selection as it is.
            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If


            ' Cleared only after every control is filled, so the text handlers start writing back
            ' only from here on.
            FirstLoad = False

        End If


    End Sub

    ''' <summary>
    ''' Stores the typed text without validation once loading has finished.
    ''' </summary>
    Private Sub txt_bins_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            CurrentObject.bins = txt_bins.Text
        End If
    End Sub

    Private Sub txt_binwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            CurrentObject.binwidth = txt_binwidth.Text
        End If
    End Sub

    ''' <summary>
    ''' Enter does the same as the main window's Run Plot button, passing Nothing for sender and
    ''' event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverses the Loaded mapping; with no selection (index -1), show_legend is left unchanged.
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

    Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            CurrentObject.breaks = txt_breaks.Text
        End If
    End Sub

    ''' <summary>
    ''' The TextChanged event raised by this assignment stores the example breaks in CurrentObject.
    ''' </summary>
    Private Sub MenuItem1_Click(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(10,20,50,80,90)"
    End Sub
End Class
