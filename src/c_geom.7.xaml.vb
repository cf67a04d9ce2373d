Imports System.Runtime.CompilerServices
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Events
Imports unvell.ReoGrid.CellTypes
Imports unvell.ReoGrid.Formula
Imports unvell.ReoGrid.DataFormat
Imports unvell.ReoGrid.Drawing
Imports unvell.ReoGrid.Editor
Imports unvell.ReoGrid.IO
Imports unvell.ReoGrid.IO.OpenXML.Schema

''' <summary>
''' Логика взаимодействия для c_geom.xaml
''' </summary>
Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

End Class
