' Binds a DataClass.geom_arc_bar to the panel's controls. On the first Loaded event it gives the
' object to txt_StatPos and its aes to dataAES, then copies na_rm, inherit_aes, show_legend,
' expand, radius and n into the controls. After that, the event handlers write each edit straight
' back into the same object. CurrentObject must be assigned before the panel loads, because the
' load code and the handlers dereference it without a null check.
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class prop_geom_arc_bar
    Private _CurrentObject As DataClass.geom_arc_bar
    Public Property CurrentObject As DataClass.geom_arc_bar
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.geom_arc_bar)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the controls from being repopulated if WPF raises Loaded again, for example when the
    ''' panel is re-attached to the visual tree.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Private Sub prop_geom_arc_bar_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            ' dataAES receives the object's own aes, so aesthetic edits made there land directly
            ' in CurrentObject.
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
            ' show_legend is held as the text "NA", "FALSE" or "TRUE", shown at combo index 0, 1
            ' or 2; any other string leaves the selection as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' The raw values go into the text boxes unchanged; the TextChanged handlers below copy
            ' text back the other way.
            txt_expand.Text = CurrentObject.expand
            txt_radius.Text = CurrentObject.radius
            txt_n.Text = CurrentObject.n
            FirstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' A stat change in txt_StatPos can affect the aesthetics, so dataAES is redrawn from the
    ''' shared object.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Runs on every keystroke and stores the box text without any validation here.
        CurrentObject.n = txt_n.Text
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.expand = txt_expand.Text
    End Sub

    Private Sub txt_radius_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.radius = txt_radius.Text
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' This is the inverse of the load mapping. With no selection (index -1), show_legend keeps
        ' its previous value.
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

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then

            ' Pressing Enter runs the plot just as the main window's run button does, passing
            ' Nothing for sender and args. The cast requires the application's main window to be a
            ' MainWindow.
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
