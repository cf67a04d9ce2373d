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
                ApplyZoom()
            End Set
        End Property

        Protected Overrides Sub OnContentChanged(oldContent As Object, newContent As Object)
            MyBase.OnContentChanged(oldContent, newContent)
            Dim old = TryCast(oldContent, FrameworkElement)
            If old IsNot Nothing Then old.LayoutTransform = Transform.Identity
            ApplyZoom()
        End Sub

        Private Sub ApplyZoom()
            Dim el = TryCast(Content, FrameworkElement)
            If el IsNot Nothing Then el.LayoutTransform = New ScaleTransform(m_Zoom, m_Zoom)
        End Sub
    End Class
End Namespace
