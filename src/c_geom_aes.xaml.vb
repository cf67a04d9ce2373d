' WPF user control exposing a public geom_aes data object and an untyped object field.
Partial Public Class c_geom_aes
    Inherits System.Windows.Controls.UserControl

    Public m_geom As DataClass.geom_aes
    Public obj As Object
End Class
