' Partial user control that, on its first Loaded event only, calls RefreshGUI and then sets
' txt_family's mode to "family".
Imports System.Drawing.Text

Partial Public Class c_geom_aes
    Inherits System.Windows.Controls.UserControl

    Dim FirstLoad As Boolean = True
    Public AreAES As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub c_geom_aes_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' WPF can raise Loaded again when the control re-enters the visual tree, so FirstLoad
        ' keeps this setup to one run.
        If FirstLoad Then
            RefreshGUI()
            FirstLoad = False
            txt_family.mode = "family"
        End If
    End Sub

End Class
