Imports System.Windows.Controls.Primitives
Imports Norvetix.Standard
Imports Norvetix.Verification

Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl

End Class
