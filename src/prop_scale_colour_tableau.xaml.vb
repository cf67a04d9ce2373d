' Edits CurrentObject.palette through a ten-entry combo box. Loaded hands CurrentObject to the
' shared scale control, then turns the stored palette string into a combo index. SelectionChanged
' turns a chosen index back into the same string, so the two If chains must stay mirror images.
' The firstLoad flag orders the two, so that setup selections are never written back, and Enter in
' the combo box runs the plot.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_scale_colour_tableau
    Public CurrentObject

    Private firstLoad As Boolean = True

    Private Sub prop_scale_colour_tableau_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Runs only on the first Loaded event. WPF can raise Loaded again when the control
        ' re-enters the visual tree, and those later events do nothing here.
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            ' Indices 0 to 9 follow the ComboBoxItem order in the XAML, so adding or reordering
            ' items means changing both chains. Values are the ggthemes 4 names of the classic
            ' palettes the items list, with literal double quotes.
            If CurrentObject.palette = """Classic 10""" Then
                txt_palette.SelectedIndex = 0
            ElseIf CurrentObject.palette = """Classic 20""" Then
                txt_palette.SelectedIndex = 1
            ElseIf CurrentObject.palette = """Classic 10 Medium""" Then
                txt_palette.SelectedIndex = 2
            ElseIf CurrentObject.palette = """Classic 10 Light""" Then
                txt_palette.SelectedIndex = 3
            ElseIf CurrentObject.palette = """Classic Color Blind""" Then
                txt_palette.SelectedIndex = 4
            ElseIf CurrentObject.palette = """Classic Traffic Light""" Then
                txt_palette.SelectedIndex = 5
            ElseIf CurrentObject.palette = """Classic Purple-Gray 12""" Then
                txt_palette.SelectedIndex = 6
            ElseIf CurrentObject.palette = """Classic Blue-Red 12""" Then
                txt_palette.SelectedIndex = 7
            ElseIf CurrentObject.palette = """Classic Green-Orange 12""" Then
                txt_palette.SelectedIndex = 8
            ElseIf CurrentObject.palette = """Classic Cyclic""" Then
                ' A palette outside these ten, or one stored without the surrounding quotes,
                ' matches no branch, and the selection is left as it was.
                txt_palette.SelectedIndex = 9
            End If
            ' Set to False last, so the SelectionChanged events raised by the assignments above
            ' see True and do not write the palette back.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs) Handles txt_palette.KeyUp
        If (e.Key = Windows.Input.Key.Enter) Then
            ' Enter triggers a run with Nothing for both sender and event args. CType throws if
            ' the application's main window is not a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_palette_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles txt_palette.SelectionChanged
        ' For example, choosing index 4 stores "Classic Color Blind" with its quotes. A
        ' SelectedIndex of -1 or above 9 matches no branch and leaves the palette untouched.
        If Me.firstLoad = False Then
            If Me.txt_palette.SelectedIndex = 0 Then
                CurrentObject.palette = """Classic 10"""
            ElseIf Me.txt_palette.SelectedIndex = 1 Then
                CurrentObject.palette = """Classic 20"""
            ElseIf Me.txt_palette.SelectedIndex = 2 Then
                CurrentObject.palette = """Classic 10 Medium"""
            ElseIf Me.txt_palette.SelectedIndex = 3 Then
                CurrentObject.palette = """Classic 10 Light"""
            ElseIf Me.txt_palette.SelectedIndex = 4 Then
                CurrentObject.palette = """Classic Color Blind"""
            ElseIf Me.txt_palette.SelectedIndex = 5 Then
                CurrentObject.palette = """Classic Traffic Light"""
            ElseIf Me.txt_palette.SelectedIndex = 6 Then
                CurrentObject.palette = """Classic Purple-Gray 12"""
            ElseIf Me.txt_palette.SelectedIndex = 7 Then
                CurrentObject.palette = """Classic Blue-Red 12"""
            ElseIf Me.txt_palette.SelectedIndex = 8 Then
                CurrentObject.palette = """Classic Green-Orange 12"""
            ElseIf Me.txt_palette.SelectedIndex = 9 Then
                CurrentObject.palette = """Classic Cyclic"""
            End If
        End If

    End Sub

End Class
