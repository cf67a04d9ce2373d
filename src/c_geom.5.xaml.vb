Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

End Class
