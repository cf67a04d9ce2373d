' Provides the code-behind for a WPF property panel that edits one geom_bkde object. On the first
' Loaded event, it copies the object's values into the stat/position control, the aesthetics
' control, the text boxes, the check boxes and the legend combo box. After that, the event
' handlers write each control change straight back into the same object. CurrentObject must be set
' before the panel loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_bkde
    Private _CurrentObject As DataClass.geom_bkde
    Public Property CurrentObject() As DataClass.geom_bkde
        Get
            Return (_CurrentObject)
        End Get
        Set(ByVal value As DataClass.geom_bkde)
            _CurrentObject = value
        End Set
    End Property


    ''' <summary>
    ''' When the stat or position changes, the aesthetics control is redrawn so it reflects the
    ''' current state.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    ''' <summary>
    ''' Loaded can fire more than once, so this flag limits copying from CurrentObject into the
    ''' controls to the first load.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    Private Sub prop_geom_bkde_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()


            Me.txt_bandwidth.Text = CurrentObject.bandwidth
            Me.txt_range_x.Text = CurrentObject.range_x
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
            ' A show_legend value other than "NA", "FALSE" or "TRUE" leaves the combo box
            ' selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False
        End If
    End Sub

    Private Sub txt_bandwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bandwidth = Me.txt_bandwidth.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Fills in a preset bandwidth value.
        Me.txt_bandwidth.Text = "0.25"
    End Sub

    Private Sub txt_range_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.range_x = Me.txt_range_x.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Me.txt_range_x.Text = "c(2, 6)"
    End Sub

    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's plot button handler, passing Nothing
    ''' for both arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Uses the same index mapping as the load step: 0 is "NA", 1 is "FALSE" and 2 is "TRUE".
        ' Any other index, such as -1 when nothing is selected, keeps the old value.
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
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
