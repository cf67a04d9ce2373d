' Edits a DataClass.geom_polygon's settings in a WPF panel. On first load, the Loaded handler
' copies the object into the controls. It passes the whole object to the stat/position editor and
' its aes to the aesthetics editor. After that, each change handler writes its control's value
' straight back into CurrentObject.
Imports System.Windows.Controls.Primitives

Class prop_geom_pointrange

    Inherits UserControl

    Private _CurrentObject As DataClass.geom_pointrange
    Public Property CurrentObject As DataClass.geom_pointrange
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.geom_pointrange)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True until the first Loaded pass ends, because WPF can raise Loaded again when the
    ''' control re-enters the visual tree, and a second fill would overwrite later edits.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' The stat/position editor and the aesthetics editor share the same geom object, so a
    ''' stat/position change is followed by a redraw of the aesthetics editor.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_pointrange_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            ' CurrentObject must already be assigned here; a Nothing value fails on the aes access
            ' below.
            txt_StatPos.objs = Me.CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = Me.CurrentObject.aes
            dataAES.RefreshGUI()

            txt_fatten.Text = Me.CurrentObject.fatten

            If (Me.CurrentObject.na_rm) Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If (Me.CurrentObject.inherit_aes) Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Any show_legend value other than these three leaves the combo box's selection as it
            ' is.
            If Me.CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf Me.CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf Me.CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False
        End If
    End Sub

    Private Sub txt_fatten_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Assigning txt_fatten.Text during the first load raises this handler, and the guard keeps
        ' that assignment from being written back.
        If Not FirstLoad Then
            Me.CurrentObject.fatten = txt_fatten.Text
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Index 0, 1 and 2 map back to NA, FALSE and TRUE, mirroring the load mapping. Any other
        ' index, such as -1 with nothing selected, leaves show_legend unchanged.
        If cb_ShowLegend.SelectedIndex = 0 Then
            Me.CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            Me.CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            Me.CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = False
    End Sub

    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Windows.Input.Key.Enter Then
            ' Pressing Enter runs the plot through the main window's plot definition, passing
            ' Nothing as sender and args. The cast throws if the application's main window is not
            ' a MainWindow.
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
