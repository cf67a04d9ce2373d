Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class win_PartialSave

End Class
