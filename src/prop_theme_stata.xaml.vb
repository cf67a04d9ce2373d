' Property panel for a Stata-theme object. On first load it shows the font family, base size and
' colour scheme, then writes later edits back to the object. The scheme is kept on the object as a
' quoted string. The load and selection handlers translate between those strings and combo
' positions 0 to 7 in the same order, so both lists must change together.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Public Class prop_theme_stata
    Public Property CurrentObject As DataClass.theme_stata
    Dim firstLoad As Boolean = True

    Private Sub prop_theme_stata_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family

            txt_base_size.Text = CurrentObject.base_size

            ' Stored values carry their own double quotes: the literal """s2color""" is the
            ' 9-character text "s2color" with quotes, not the bare 7-character name. A value
            ' matching none of the eight leaves the combo selection unchanged.
            If CurrentObject.scheme = """s2color""" Then
                cb_scheme.SelectedIndex = 0
            ElseIf CurrentObject.scheme = """s2mono""" Then
                cb_scheme.SelectedIndex = 1
            ElseIf CurrentObject.scheme = """s1color""" Then
                cb_scheme.SelectedIndex = 2
            ElseIf CurrentObject.scheme = """s1rcolor""" Then
                cb_scheme.SelectedIndex = 3
            ElseIf CurrentObject.scheme = """s1mono""" Then
                cb_scheme.SelectedIndex = 4
            ElseIf CurrentObject.scheme = """s2manual""" Then
                cb_scheme.SelectedIndex = 5
            ElseIf CurrentObject.scheme = """s1manual""" Then
                cb_scheme.SelectedIndex = 6
            ElseIf CurrentObject.scheme = """sj""" Then
                cb_scheme.SelectedIndex = 7
            End If

            ' Set only after the combo is positioned, so the SelectionChanged raised by that
            ' assignment does not write the scheme back.
            firstLoad = False
        End If
    End Sub

    Private Sub cb_scheme_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            ' Index -1 (no selection) or any index above 7 matches no branch and leaves the scheme
            ' untouched.
            If cb_scheme.SelectedIndex = 0 Then
                CurrentObject.scheme = """s2color"""
            ElseIf cb_scheme.SelectedIndex = 1 Then
                CurrentObject.scheme = """s2mono"""
            ElseIf cb_scheme.SelectedIndex = 2 Then
                CurrentObject.scheme = """s1color"""
            ElseIf cb_scheme.SelectedIndex = 3 Then
                CurrentObject.scheme = """s1rcolor"""
            ElseIf cb_scheme.SelectedIndex = 4 Then
                CurrentObject.scheme = """s1mono"""
            ElseIf cb_scheme.SelectedIndex = 5 Then
                CurrentObject.scheme = """s2manual"""
            ElseIf cb_scheme.SelectedIndex = 6 Then
                CurrentObject.scheme = """s1manual"""
            ElseIf cb_scheme.SelectedIndex = 7 Then
                CurrentObject.scheme = """sj"""
            End If
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_base_size_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.base_size = txt_base_size.Text
        End If
    End Sub
End Class
