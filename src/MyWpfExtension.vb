' The My namespace that Visual Basic WPF programs carry, with the members the files call
Namespace My
    ''' <summary>
    ''' Lets callers write My.Application and My.Computer without the module name.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Module MyWpfExtension
        ''' <summary>
        ''' Built once, so every My.Computer call returns the same object.
        ''' </summary>
        Private ReadOnly s_Computer As New Global.Microsoft.VisualBasic.Devices.Computer

        Friend ReadOnly Property Application() As Global.Norvetix.Application
            Get
                ' Casts the running WPF application to Norvetix.Application; another application
                ' type makes CType throw.
                Return CType(Global.System.Windows.Application.Current, Global.Norvetix.Application)
            End Get
        End Property

        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer
            End Get
        End Property
    End Module
End Namespace

Partial Public Class Application
    ''' <summary>
    ''' Describes the assembly holding this code, built once per Application.
    ''' </summary>
    Private ReadOnly m_Info As New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly())

    Friend ReadOnly Property Info() As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            Return m_Info
        End Get
    End Property
End Class
