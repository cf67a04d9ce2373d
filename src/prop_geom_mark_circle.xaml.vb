' A WPF property panel that edits one object through late-bound calls, so member names such as
' aes, na_rm and radius are resolved at run time. On load it copies the object's values into the
' controls. From then on, each control's change handler writes its new value straight back to the
' same object. CurrentObject must be set before the panel loads.
Imports System.Windows.Controls
Imports System.Windows.Input
''' <summary>
''' Logica di interazione per prop_geom_mark_circle.xaml
''' </summary>
Public Class prop_geom_mark_circle

    Dim _CurrentObject As Object
    Public Property CurrentObject() As Object
        Set(ByVal value As Object)
            _CurrentObject = value
        End Set
        Get
            Return _CurrentObject
        End Get
    End Property

    ''' <summary>
    ''' Loaded can fire more than once, so this flag limits filling the controls to the first time.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Private Sub prop_geom_mark_circle_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            ' The aesthetics editor gets the object's aes before its refresh so that it shows that
            ' data.
            dataAES.m_geom = CurrentObject.aes

            dataAES.RefreshGUI()

            If (CurrentObject.na_rm = True) Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If (CurrentObject.inherit_aes = True) Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' Only the strings "NA", "FALSE" and "TRUE" map to indexes 0, 1 and 2. Any other value
            ' leaves the combo's selection as it was.
            If (CurrentObject.show_legend = "NA") Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf (CurrentObject.show_legend = "FALSE") Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf (CurrentObject.show_legend = "TRUE") Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            txt_expand.Text = CurrentObject.expand
            txt_radius.Text = CurrentObject.radius
            txt_n.Text = CurrentObject.n
            FirstLoad = False
        End If


    End Sub

    ''' <summary>
    ''' Writes a preset expression into the box. The doubled quotes produce unit(5, "mm").
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_expand.Text = "unit(5, ""mm"")"
    End Sub

    ''' <summary>
    ''' Keeps the aesthetics grid in step whenever the stat/position editor reports a change.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    ''' <summary>
    ''' Stores the raw text without checking it, so a value like "abc" reaches the object unchanged.
    ''' </summary>
    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.n = txt_n.Text
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.expand = txt_expand.Text
    End Sub

    Private Sub txt_radius_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.radius = txt_radius.Text
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverses the mapping used on load. A selection of -1 writes nothing.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)

        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If

    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Pressing Enter starts the main window's plot run, passing Nothing as both sender and event
    ''' args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same preset as the expand menu, applied to the radius box.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_radius.Text = "unit(5, ""mm"")"
    End Sub
End Class
