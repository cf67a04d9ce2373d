' Property panel that edits the bar-layer settings object in CurrentObject. On the first Loaded
' event it hands that object to the stat/position and aesthetics controls and copies width, NA
' removal, aesthetic inheritance and legend mode into the inputs. After that, each input's handler
' writes its value straight back to the same object. CurrentObject must be set before the panel
' loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Data.DataTable

Public Class prop_geom_bar
    Public Property CurrentObject As DataClass.geom_bar
    ''' <summary>
    ''' Makes the object-to-inputs copy run once, so later Loaded events don't overwrite edits;
    ''' while still True it also blocks the width handler from writing back.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        ' Redraws the aesthetics control after the stat/position control reports a change.
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_bar_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            '--------------------------------------------------------------------------------
            '--- Content
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            ' This raises txt_width_TextChanged, but FirstLoad is still True, so nothing is
            ' written back.
            txt_width.Text = CurrentObject.width

            ' Setting IsChecked raises the Checked/Unchecked handlers, which store the same value
            ' again.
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

            ' Index mapping: 0 = "NA", 1 = "FALSE", 2 = "TRUE", matching
            ' cb_ShowLegend_SelectionChanged; any other string leaves the selection as it was.
            If CurrentObject.show_legend = "NA" Then cb_ShowLegend.SelectedIndex = 0
            If CurrentObject.show_legend = "FALSE" Then cb_ShowLegend.SelectedIndex = 1
            If CurrentObject.show_legend = "TRUE" Then cb_ShowLegend.SelectedIndex = 2

            '--------------------------------------------------------------------------------
            '--- Flow Control
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            Dim m_MainWindow As MainWindow = Application.Current.MainWindow
            m_MainWindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_width_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The text is stored unchecked, so non-numeric input reaches the object too.
        If FirstLoad = False Then CurrentObject.width = txt_width.Text
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then CurrentObject.show_legend = "NA"
        If cb_ShowLegend.SelectedIndex = 1 Then CurrentObject.show_legend = "FALSE"
        If cb_ShowLegend.SelectedIndex = 2 Then CurrentObject.show_legend = "TRUE"
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Each preset goes through txt_width_TextChanged, so after loading, "40 %" stores "0.4";
        ' unmatched headers change nothing.
        Select Case CType(sender, MenuItem).Header
            Case "20 %"
                txt_width.Text = "0.2"
            Case "40 %"
                txt_width.Text = "0.4"
            Case "60 %"
                txt_width.Text = "0.6"
            Case "80 %"
                txt_width.Text = "0.8"
            Case "100 %"
                txt_width.Text = 1
        End Select
    End Sub
End Class
