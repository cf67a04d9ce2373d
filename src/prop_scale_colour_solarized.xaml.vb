' Keeps a combo box of eight accent colours in step with CurrentObject.accent, whose values carry
' literal double quotes. On the first load, the shared scale control is set up and the stored
' accent selects the matching index. After that, each new selection writes the colour name back.
' Pressing Enter in the combo box runs the plot through the main window's plot definition.
Imports System.Windows.Controls
Imports System.Windows

Public Class prop_scale_colour_solarized
    Public CurrentObject
    Private firstLoad As Boolean = True

    Private Sub prop_scale_colour_solarized_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            ' Matching is exact, quotes included. An accent stored without the quotes, or in
            ' another case, matches nothing, and the combo box keeps its prior selection.
            If CurrentObject.accent = """yellow""" Then
                txt_palette.SelectedIndex = 0
            ElseIf CurrentObject.accent = """orange""" Then
                txt_palette.SelectedIndex = 1
            ElseIf CurrentObject.accent = """red""" Then
                txt_palette.SelectedIndex = 2
            ElseIf CurrentObject.accent = """magenta""" Then
                txt_palette.SelectedIndex = 3
            ElseIf CurrentObject.accent = """violet""" Then
                txt_palette.SelectedIndex = 4
            ElseIf CurrentObject.accent = """blue""" Then
                txt_palette.SelectedIndex = 5
            ElseIf CurrentObject.accent = """cyan""" Then
                txt_palette.SelectedIndex = 6
            ElseIf CurrentObject.accent = """green""" Then
                txt_palette.SelectedIndex = 7
            End If
            ' The flag is cleared only after SelectedIndex is set. The SelectionChanged event
            ' raised by that assignment therefore still sees True and does not write the same
            ' value back during setup.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_palette_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles txt_palette.SelectionChanged
        ' For example, index 2 stores the five characters "red", quotes included. An index of -1
        ' or anything past 7 leaves accent unchanged.
        If firstLoad = False Then
            If Me.txt_palette.SelectedIndex = 0 Then
                CurrentObject.accent = """yellow"""
            ElseIf Me.txt_palette.SelectedIndex = 1 Then
                CurrentObject.accent = """orange"""
            ElseIf Me.txt_palette.SelectedIndex = 2 Then
                CurrentObject.accent = """red"""
            ElseIf Me.txt_palette.SelectedIndex = 3 Then
                CurrentObject.accent = """magenta"""
            ElseIf Me.txt_palette.SelectedIndex = 4 Then
                CurrentObject.accent = """violet"""
            ElseIf Me.txt_palette.SelectedIndex = 5 Then
                CurrentObject.accent = """blue"""
            ElseIf Me.txt_palette.SelectedIndex = 6 Then
                CurrentObject.accent = """cyan"""
            ElseIf Me.txt_palette.SelectedIndex = 7 Then
                CurrentObject.accent = """green"""
            End If

        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs) Handles txt_palette.KeyUp
        If (e.Key = Windows.Input.Key.Enter) Then
            ' Both arguments are Nothing, so the click handler gets no sender or event data. CType
            ' throws if the application's main window is not a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
