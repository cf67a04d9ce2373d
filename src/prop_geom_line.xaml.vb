''' <summary>
''' Lets the user edit a DataClass.geom_line through a property panel. CurrentObject must be set
''' before the first Loaded event, which copies its stat/position, aesthetics, NA removal, aesthetic
''' inheritance and legend settings into the child controls. After that, each checkbox and combo box
''' handler writes its value straight back to CurrentObject, a stat change redraws the aesthetics
''' panel, and Enter in the data box runs the plot.
''' </summary>
Public Class prop_geom_line
   Public Property CurrentObject As DataClass.geom_line
   ''' <summary>
   ''' WPF can raise Loaded more than once, so this flag makes sure the controls are filled from
   ''' CurrentObject only on the first load.
   ''' </summary>
   Dim FirstLoad As Boolean = True
   Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
       dataAES.RefreshGUI()
   End Sub
   Private Sub prop_geom_line_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
       If (FirstLoad) Then
           txt_StatPos.objs = CurrentObject
           txt_StatPos.RefreshGUI()
           ' m_geom is assigned before RefreshGUI so the aesthetics panel draws this geom's aes.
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
           ' The strings map to indices 0, 1 and 2 in the same order that
           ' cb_ShowLegend_SelectionChanged uses. Any other value leaves the current selection as
           ' it is.
           If CurrentObject.show_legend = "NA" Then
               cb_ShowLegend.SelectedIndex = 0
           ElseIf CurrentObject.show_legend = "FALSE" Then
               cb_ShowLegend.SelectedIndex = 1
           ElseIf CurrentObject.show_legend = "TRUE" Then
               cb_ShowLegend.SelectedIndex = 2
           End If
           FirstLoad = False
       End If
   End Sub
   Private Sub chb_na_rm_Checked(sender As Object, e As Windows.RoutedEventArgs)
       CurrentObject.na_rm = True
   End Sub
   Private Sub chb_na_rm_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
       CurrentObject.na_rm = False
   End Sub
   Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
       ' This is the inverse of the Loaded mapping; for example, index 1 stores "FALSE". An index
       ' of -1 (no selection) leaves show_legend unchanged.
       If cb_ShowLegend.SelectedIndex = 0 Then
           CurrentObject.show_legend = "NA"
       ElseIf cb_ShowLegend.SelectedIndex = 1 Then
           CurrentObject.show_legend = "FALSE"
       ElseIf cb_ShowLegend.SelectedIndex = 2 Then
           CurrentObject.show_legend = "TRUE"
       End If
   End Sub
   Private Sub chb_inheritAes_Checked(sender As Object, e As Windows.RoutedEventArgs)
       CurrentObject.inherit_aes = True
   End Sub
   Private Sub chb_inheritAes_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
       CurrentObject.inherit_aes = False
   End Sub
   Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
       If e.Key = Input.Key.Return Then
           ' Enter works as a Run Plot shortcut: the main window is cast to MainWindow, and its
           ' click handler is called with no sender or arguments.
           CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
       End If
   End Sub
End Class
