Imports System.Windows.Threading
Imports Microsoft.Win32
Imports System.Windows.Controls

Partial Public Class cPlotDefinition
    Inherits System.Windows.Controls.UserControl

End Class
