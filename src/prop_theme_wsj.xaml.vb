' Binds a WPF panel to a theme_wsj object: on the first Loaded event it copies base family, base
' size, title family and color into the controls, and the handlers then write edits back. Color is
' stored with its double quotes included. The combo index maps 0 to 3 onto brown, gray, green and
' blue the same way in both directions. Pressing Return runs the main window's plot.
Imports System.Windows
Imports System.Windows.Controls
Imports Norvetix.DataClass
Public Class prop_theme_wsj

    Public Property CurrentObject As theme_wsj
    ''' <summary>
    ''' Stays True until Loaded has filled the controls, so a later Loaded does not refill them and
    ''' the size box's TextChanged writes nothing back during filling.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_theme_wsj_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family
            txt_base_size.Text = CurrentObject.base_size

            txt_title_family.Obj = CurrentObject
            txt_title_family.mode = "title_family"
            txt_title_family.txt_T.Text = CurrentObject.title_family


            ' Tripled quotes yield a value containing quote characters; any other value leaves the
            ' combo unselected.
            If CurrentObject.color = """brown""" Then
                cb_color.SelectedIndex = 0
            ElseIf CurrentObject.color = """gray""" Then
                cb_color.SelectedIndex = 1
            ElseIf CurrentObject.color = """green""" Then
                cb_color.SelectedIndex = 2
            ElseIf CurrentObject.color = """blue""" Then
                cb_color.SelectedIndex = 3
            End If


            firstLoad = False
        End If
    End Sub

    Private Sub cb_color_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_color.SelectedIndex = 0 Then
            CurrentObject.color = """brown"""
        ElseIf cb_color.SelectedIndex = 1 Then
            CurrentObject.color = """gray"""
        ElseIf cb_color.SelectedIndex = 2 Then
            CurrentObject.color = """green"""
        ElseIf cb_color.SelectedIndex = 3 Then
            CurrentObject.color = """blue"""
        End If
    End Sub


    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Return Then
            ' Passing Nothing for sender and arguments runs the plot as if its button were
            ' clicked.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_base_size_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.base_size = txt_base_size.Text

        End If
    End Sub

End Class
