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

    ''' <summary>
    ''' Set by InitializeComponent so the markup is loaded only once; later calls return without
    ''' reloading.
    ''' </summary>
    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As System.Uri = New System.Uri("/Norvetix;component/controls/customtextbox/c_geom.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>
    Friend Function _CreateDelegate(ByVal delegateType As System.Type, ByVal handler As String) As System.Delegate
        ' Binds the named handler method on this instance; Delegate.CreateDelegate throws
        ' ArgumentException when no method of that name fits delegateType.
        Return [Delegate].CreateDelegate(delegateType, Me, handler)
    End Function

End Class
