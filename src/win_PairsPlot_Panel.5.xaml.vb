Imports System.Drawing.Drawing2D
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports FastColoredTextBoxNS
Imports System.Windows.Media.Effects
Imports System.Windows.Forms

Partial Public Class win_PairsPlot_Panel
    Inherits Window

End Class
