Partial Public Class c_geom_aes
    Inherits System.Windows.Controls.UserControl

End Class
