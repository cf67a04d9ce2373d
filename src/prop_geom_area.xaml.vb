' Binds a DataClass.geom_area to the panel's controls. On the first Loaded event it gives the
' object to txt_StatPos and its aes to dataAES, then sets the na_rm, inherit_aes and show_legend
' controls from it. The event handlers then write each change back into that object. CurrentObject
' must be set before the panel loads, because nothing here checks it for null.
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class prop_geom_area
    Private _CurrentObject As DataClass.geom_area
    Public Property CurrentObject As DataClass.geom_area
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.geom_area)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Limits the load-time population to the first Loaded event, since WPF can raise Loaded more
    ''' than once.
    ''' </summary>
    Dim FirstLoad As Boolean = True


    ''' <summary>
    ''' Refreshes dataAES after txt_StatPos reports a stat change, so the aesthetics view matches
    ''' the shared object.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_area_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            ' Because dataAES works on the object's own aes, its edits need no copying back.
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
            ' Maps "NA", "FALSE" and "TRUE" to combo indices 0, 1 and 2; an unrecognised string
            ' leaves the combo untouched.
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
        ' Reverses the load mapping. An index outside 0–2 changes nothing.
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

            ' Enter triggers the main window's run-plot handler with Nothing arguments. This only
            ' works while the main window is a MainWindow.
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
