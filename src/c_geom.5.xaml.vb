Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl

End Class
