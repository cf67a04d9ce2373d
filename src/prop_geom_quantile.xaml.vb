' Property panel that binds one DataClass.geom_quantile to WPF controls. On the first Loaded event
' it copies the object's line, NA, inheritance and legend settings into text boxes, combo boxes
' and check boxes, and hands the object and its aes to the txt_StatPos and dataAES child controls.
' Afterwards each change handler writes its control's value straight back to the same object, so
' the object always holds the current settings. CurrentObject must be assigned before the panel
' loads, because the Loaded handler reads it without a null check.
Imports Microsoft.Win32
Imports System.Windows.Media.Animation
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_geom_quantile
    Private _CurrentObject As DataClass.geom_quantile
    Public Property CurrentObject() As DataClass.geom_quantile
        Get
            Return CType(Me._CurrentObject, DataClass.geom_quantile)
        End Get
        Set(value As DataClass.geom_quantile)
            Me._CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Loaded can fire again when the panel is re-shown, so this flag limits population to the
    ''' first time. It also lets txt_linemitre_TextChanged ignore the Text assignment made during
    ''' loading.
    ''' </summary>
    Private FirstLoad As Boolean = True
    ''' <summary>
    ''' Keeps the aes panel in step with the stat/position control by redrawing it whenever that
    ''' control reports a change.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub
    Private Sub prop_geom_quantile_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            ' Each child control gets its data before its RefreshGUI call, so the refresh draws
            ' from this object.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            txt_linemitre.Text = CurrentObject.linemitre


            ' A lineend string other than these three leaves the combo's selection as it was.
            If CurrentObject.lineend = "round" Then
                cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = "butt" Then
                cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = "square" Then
                cb_lineend.SelectedIndex = 2
            End If

            If CurrentObject.linejoin = "round" Then
                cb_linejoin.SelectedIndex = 0
            ElseIf CurrentObject.linejoin = "mitre" Then
                cb_linejoin.SelectedIndex = 1
            ElseIf CurrentObject.linejoin = "bevel" Then
                cb_linejoin.SelectedIndex = 2
            End If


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

            ' Legend indexes run NA, FALSE, TRUE, the same order that
            ' cb_ShowLegend_SelectionChanged maps back to strings.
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

    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' This index-to-string mapping mirrors the Loaded handler. Index -1 (no selection) matches
        ' no branch and leaves lineend untouched.
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = "round"
        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = "butt"
        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = "square"
        End If
    End Sub

    Private Sub cb_linejoin_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_linejoin.SelectedIndex = 0 Then
            CurrentObject.linejoin = "round"
        ElseIf cb_linejoin.SelectedIndex = 1 Then
            CurrentObject.linejoin = "mitre"
        ElseIf cb_linejoin.SelectedIndex = 2 Then
            CurrentObject.linejoin = "bevel"
        End If
    End Sub

    Private Sub txt_linemitre_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Skips the change raised by the load-time Text assignment. After loading, the text is
        ' stored as typed, with no validation.
        If FirstLoad = True Then Exit Sub
        CurrentObject.linemitre = txt_linemitre.Text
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
        ' Enter acts as a shortcut for the main window's run-plot button, calling its click
        ' handler with no sender or arguments.
        If e.Key = System.Windows.Input.Key.Enter Then
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting Text raises TextChanged, which stores "1" in linemitre once loading has
        ' finished.
        Me.txt_linemitre.Text = "1"
    End Sub
End Class
