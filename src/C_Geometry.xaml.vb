' Code-behind for a WPF user control whose constructor only builds the XAML-defined layout.
Imports System.Math
Imports WPF.JoshSmith.ServiceProviders.UI
Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl

    Dim FirstLoad As Boolean = True
    Public AreAES As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
