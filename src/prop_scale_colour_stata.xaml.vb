' Binds a four-entry combo box to CurrentObject.scheme and stores each scheme name with literal
' double quotes around it. On the first load, the shared scale control is set up and the index of
' the stored scheme is selected. After that, selection changes write the name back, and Enter runs
' the plot.
Imports System.Windows.Controls
Imports System.Windows

Public Class prop_scale_colour_stata
    Public CurrentObject

    Private firstLoad As Boolean = True

    Private Sub prop_scale_colour_stata_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            ' Indices 0 to 3 must match the chain in txt_palette_SelectionChanged, or a reload
            ' would show a different scheme from the one stored. An unmatched scheme leaves the
            ' index as it was.
            If CurrentObject.scheme = """s2color""" Then
                txt_palette.SelectedIndex = 0
            ElseIf CurrentObject.scheme = """s1rcolor""" Then
                txt_palette.SelectedIndex = 1
            ElseIf CurrentObject.scheme = """s1color""" Then
                txt_palette.SelectedIndex = 2
            ElseIf CurrentObject.scheme = """mono""" Then
                txt_palette.SelectedIndex = 3
            End If
            firstLoad = False
        End If
    End Sub

    Private Sub txt_palette_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles txt_palette.SelectionChanged
        ' The flag is still True while Loaded assigns SelectedIndex, so the change event raised by
        ' that assignment is skipped.
        If Me.firstLoad = False Then
            If Me.txt_palette.SelectedIndex = 0 Then
                CurrentObject.scheme = """s2color"""
            ElseIf Me.txt_palette.SelectedIndex = 1 Then
                CurrentObject.scheme = """s1rcolor"""
            ElseIf Me.txt_palette.SelectedIndex = 2 Then
                CurrentObject.scheme = """s1color"""
            ElseIf Me.txt_palette.SelectedIndex = 3 Then
                CurrentObject.scheme = """mono"""
            End If
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs) Handles txt_palette.KeyUp
        If (e.Key = Windows.Input.Key.Enter) Then
            ' The plot definition's run button handler is called directly, with no sender or event
            ' data.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

End Class
