' Code-behind for a WPF property panel that edits the geom_sina object assigned to CurrentObject.
' On the first Loaded event it hands the object to txt_StatPos and its aes to dataAES, then copies
' na_rm, inherit_aes and show_legend into the checkboxes and combo box. After that, each control
' handler writes changes straight back to that same object, so CurrentObject must be set before
' the panel loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports DataClass
Public Class prop_geom_sina

    Public Property CurrentObject As DataClass.geom_sina

    ''' <summary>
    ''' Loaded can fire more than once in WPF, so this flag keeps the controls from being filled
    ''' from the object again on a later load.
    ''' </summary>
    Private FirstLoad As Boolean = True


    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub


    Private Sub prop_geom_sina_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()


            ' Setting IsChecked here can raise the Checked or Unchecked handler, which only writes
            ' the same value back.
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

            ' cb_ShowLegend
            If CurrentObject.show_legend = "NA" Then
                ' Indices 0, 1 and 2 stand for NA, FALSE and TRUE, the same mapping
                ' cb_ShowLegend_SelectionChanged uses in reverse. Any other string leaves the
                ' selection as it was.
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If



            FirstLoad = False

        End If

    End Sub

    ' untuk otomatis plot
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' The plot run handler is called directly, with Nothing for both sender and e.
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
    ''' This handler has no FirstLoad guard, so during loading it writes back the string that the
    ''' load step just mapped to this index.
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
End Class
