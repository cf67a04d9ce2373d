' Partial WPF user control publicly exposing a DataClass.stat_geom field and an untyped Object
' field.
Imports System
Imports System.Resources
Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl
    Public m_geom As DataClass.stat_geom
    Public obj As Object
End Class
