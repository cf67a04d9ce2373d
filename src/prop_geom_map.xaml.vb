' Binds a map geometry object to its property panel. The first Loaded event copies the object's
' aesthetics, na_rm and inherit_aes flags and legend setting into the controls, and the handlers
' then write each user change back into the object. CurrentObject must be set before the panel
' loads. Pressing Enter in the data box reruns the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_map
    Private _CurrentObject As DataClass.geom_map
    Public Property CurrentObject As DataClass.geom_map
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.geom_map)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Makes later Loaded events leave the controls as the user left them instead of refilling them
    ''' from the object.
    ''' </summary>
    Private FirstLoad As Boolean = True
    Private Sub prop_geom_map_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            Me.dataAES.m_geom = CurrentObject.aes
            Me.dataAES.RefreshGUI()
            ' Setting IsChecked may raise the Checked or Unchecked handler, which writes the same
            ' value back, so the object ends unchanged.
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

            ' Strings other than "NA", "FALSE" and "TRUE" leave the combo box selection untouched.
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

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mainW As MainWindow
            ' Throws an InvalidCastException if the main window is of another type.
            mainW = CType(Application.Current.MainWindow, MainWindow)
            mainW.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
