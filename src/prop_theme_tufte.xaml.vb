' Property panel for a Tufte-theme object. The first Loaded event copies the font family, base
' size and ticks flag into the controls. From then on the checkbox and size box push every change
' back to the object, and Enter in a wired box reruns the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Public Class prop_theme_tufte
    Public Property CurrentObject As DataClass.theme_tufte
    ''' <summary>
    ''' True until the first Loaded finishes. Loaded can fire again when the panel is re-added to
    ''' the visual tree, and this flag keeps the controls from being refilled.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_theme_tufte_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family

            txt_base_size.Text = CurrentObject.base_size

            If CurrentObject.ticks = True Then
                chb_ticks.IsChecked = True
            Else
                chb_ticks.IsChecked = False
            End If

            firstLoad = False
        End If
    End Sub

    Private Sub chb_ticks_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.ticks = True
        End If
    End Sub

    Private Sub chb_ticks_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.ticks = False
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
