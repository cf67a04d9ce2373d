' Edits a fixed-aspect coordinate object, covering its x and y limits, expand flag and ratio. The
' first Loaded event copies the values into the controls, and only then is firstLoad cleared. This
' lets the change handlers ignore that first fill and write every later edit straight back. Enter
' reruns the plot, and context menu items insert preset limits and ratios.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_coord_fixed
    Public CurrentObject As DataClass.coord_fixed
    Dim firstLoad As Boolean = True
    Private Sub prop_coord_fixed_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF can raise Loaded again when the control re-enters the visual tree. The flag limits
        ' the fill to the first time, so a later load does not overwrite the user's edits.
        If firstLoad Then
            txt_xlim.Text = CurrentObject.xlim
            txt_ylim.Text = CurrentObject.ylim
            If CurrentObject.expand Then
                cb_expand.IsChecked = True
            Else
                cb_expand.IsChecked = False
            End If

            txt_ratio.Text = CurrentObject.ratio
            ' Cleared only after every control is filled, so the handlers treat the fill as
            ' loading rather than editing.
            firstLoad = False
        End If
    End Sub
    Private Sub txt_ratio_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.ratio = txt_ratio.Text
        End If
    End Sub
    Private Sub txt_xlim_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.xlim = txt_xlim.Text
        End If
    End Sub
    Private Sub txt_ylim_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.ylim = txt_ylim.Text
        End If
    End Sub
    Private Sub cb_expand_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.expand = True
        End If
    End Sub

    Private Sub cb_expand_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.expand = False
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim main As MainWindow = My.Application.MainWindow
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_xlim.Text = "1,100"
    End Sub
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_ylim.Text = "1,100"
    End Sub
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_ratio.Text = "1"
    End Sub
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        ' Ratio is stored only from the box, so both ratio presets reach CurrentObject through
        ' txt_ratio_TextChanged.
        txt_ratio.Text = "1/5"
    End Sub
End Class
