' Edits a solarized-theme object in a property panel. On first load it copies the object's font
' family, base size and light flag into the controls, and after that each control change writes
' straight back to the object. Pressing Enter in a wired box reruns the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Public Class prop_theme_solarized
    ''' <summary>
    ''' Untyped, so member access on it is late-bound and resolved at run time.
    ''' </summary>
    Public Property CurrentObject
    Dim firstLoad As Boolean = True

    Private Sub prop_theme_solarized_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family

            txt_base_size.Text = CurrentObject.base_size

            If CurrentObject.light Then
                chb_light.IsChecked = True
            Else
                chb_light.IsChecked = False
            End If

            ' Cleared last, so the Checked, Unchecked and TextChanged events raised while the
            ' controls above are filled are ignored.
            firstLoad = False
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

    Private Sub chb_light_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.light = True
        End If
    End Sub

    Private Sub chb_light_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.light = False
        End If
    End Sub
End Class
