' Shows a theme_hc object's values in the panel's controls on first load, then writes later
' control edits back to CurrentObject. The firstLoad flag stops the change handlers from writing
' while the controls are being filled, so CurrentObject must be set before Loaded fires. Pressing
' Enter asks the main window's plot definition to run.
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class prop_theme_hc
    Public Property CurrentObject As DataClass.theme_hc
    Dim firstLoad As Boolean = True

    Private Sub prop_theme_hc_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family

            txt_base_size.Text = CurrentObject.base_size

            ' bgcolor keeps its double quotes, so it is compared with the quoted literal. Any
            ' other value selects index 1.
            If CurrentObject.bgcolor = """default""" Then
                cb_bgcolor.SelectedIndex = 0
            Else
                cb_bgcolor.SelectedIndex = 1
            End If

            firstLoad = False
        End If
    End Sub

#Region "change property value"

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub

    Private Sub txt_base_size_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.base_size = txt_base_size.Text
    End Sub

    Private Sub txt_bgcolor_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_bgcolor.SelectedIndex = 0 Then
                CurrentObject.bgcolor = """default"""
            Else
                CurrentObject.bgcolor = """darkunica"""
            End If

        End If
    End Sub

#End Region

End Class
