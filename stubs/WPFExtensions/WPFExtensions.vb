' Stand-in for the WPFExtensions library's ZoomControl, which no registry serves.
' It holds only the members that Norvetix calls: a content control that scales its content by Zoom.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace WPFExtensions.Controls

    Public Class ZoomControl
        Inherits ContentControl

        Private m_Zoom As Double = 1

        ''' <summary>Scale factor of the content (1 = natural size).</summary>
        Public Property Zoom As Double
            Get
                Return m_Zoom
            End Get
            Set(value As Double)
                m_Zoom = value
                Dim el = TryCast(Content, FrameworkElement)
                If el IsNot Nothing Then el.LayoutTransform = New ScaleTransform(value, value)
            End Set
        End Property
    End Class
End Namespace
