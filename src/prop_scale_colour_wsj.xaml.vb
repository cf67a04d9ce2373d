Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
''' <summary>
''' A property panel that shows and edits the palette of a plot object. On its first Loaded event it
''' passes CurrentObject to scale_prop, builds that control's GUI, and selects the combo item
''' matching the object's palette string. After that, each change of selection writes the matching
''' palette string back to the object. CurrentObject must be set before Loaded fires.
''' </summary>
Class prop_scale_colour_wsj
    ''' <summary>
    ''' Late-bound, so it must expose a palette member holding a string that includes its own double
    ''' quotes.
    ''' </summary>
    Public CurrentObject As Object
    Private firstLoad As Boolean = True
    Private Sub prop_scale_colour_wsj_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            'specific
            If CurrentObject.palette = """rgby""" Then
                txt_palette.SelectedIndex = 0
            ElseIf CurrentObject.palette = """red_green""" Then
                txt_palette.SelectedIndex = 1
            ElseIf CurrentObject.palette = """black_green""" Then
                txt_palette.SelectedIndex = 2
            ElseIf CurrentObject.palette = """dem_rep""" Then
                txt_palette.SelectedIndex = 3
            ElseIf CurrentObject.palette = """colors6""" Then
                txt_palette.SelectedIndex = 4
            End If
            ' Because the flag is cleared here, a later Loaded event does not reload the GUI or
            ' reset the selection.
            firstLoad = False
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter runs the plot through the main window's plot definition, with no sender or event
        ' arguments.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Index order must match the ComboBoxItem order in the XAML. firstLoad keeps the selection
    ''' made in Loaded from being written back.
    ''' </summary>
    Private Sub txt_palette_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If firstLoad = False Then
            ' A SelectedIndex of -1 (nothing selected) matches no branch and writes nothing.
            If txt_palette.SelectedIndex = 0 Then
                CurrentObject.palette = """rgby"""
            ElseIf txt_palette.SelectedIndex = 1 Then
                CurrentObject.palette = """red_green"""
            ElseIf txt_palette.SelectedIndex = 2 Then
                CurrentObject.palette = """black_green"""
            ElseIf txt_palette.SelectedIndex = 3 Then
                CurrentObject.palette = """dem_rep"""
            ElseIf txt_palette.SelectedIndex = 4 Then
                CurrentObject.palette = """colors6"""
            End If
        End If
    End Sub
End Class
