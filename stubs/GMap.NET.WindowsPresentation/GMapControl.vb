' Stand-in for GMap.NET's WPF map control. A map control needs a tile server, which can't be had here,
' so this control draws no tiles: it keeps the view's state (centre, zoom), draws a plain background
' (which also takes the mouse), pans with the drag button, zooms with the wheel, and converts
' local points to latitude/longitude with the Web-Mercator formulas (256-pixel tiles).
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports GMap.NET
Imports GMap.NET.MapProviders

Namespace GMap.NET.WindowsPresentation

    Public Delegate Sub PositionChanged(point As PointLatLng)
    Public Delegate Sub MapZoomChanged()

    Public Class TileManager
        ''' <summary>
        ''' Mode is only stored here and changes nothing. In GMap.NET the manager's mode chooses
        ''' whether tiles come from the server, the local cache or both.
        ''' </summary>
        Public Property Mode As AccessMode
    End Class

    Public Class GMapControl
        Inherits Control

        Public Event OnPositionChanged As PositionChanged
        Public Event OnMapZoomChanged As MapZoomChanged

        ''' <summary>
        ''' The zoom range of 2 to 17 is fixed here. GMap.NET's control exposes MinZoom and MaxZoom
        ''' as settable properties.
        ''' </summary>
        Private Const MinZoom As Double = 2, MaxZoom As Double = 17, MaxLat As Double = 85.05112878
        Private m_Zoom As Double = MinZoom
        Private m_Position As PointLatLng
        Private dragStart As Point?
        Private dragCentre As Point

        Public Property MapProvider As GMapProvider
        Public Property DragButton As MouseButton = MouseButton.Right
        Public ReadOnly Property Manager As New TileManager

        Public Sub New()
            Background = New SolidColorBrush(Color.FromRgb(&HE8, &HEE, &HF2))
            Focusable = True
        End Sub

        Public Property Zoom As Double
            Get
                Return m_Zoom
            End Get
            Set(value As Double)
                value = Math.Max(MinZoom, Math.Min(MaxZoom, value))
                If value = m_Zoom Then Return
                m_Zoom = value
                RaiseEvent OnMapZoomChanged()
            End Set
        End Property

        Public Property Position As PointLatLng
            Get
                Return m_Position
            End Get
            Set(value As PointLatLng)
                value = New PointLatLng(Math.Max(-MaxLat, Math.Min(MaxLat, value.Lat)), ((value.Lng + 180) Mod 360 + 360) Mod 360 - 180)
                If value.Lat = m_Position.Lat AndAlso value.Lng = m_Position.Lng Then Return
                m_Position = value
                RaiseEvent OnPositionChanged(value)
            End Set
        End Property

        ''' <summary>Latitude/longitude of a point given in this control's pixels (0,0 = top left).</summary>
        Public Function FromLocalToLatLng(x As Integer, y As Integer) As PointLatLng
            Dim c = ToPixel(m_Position)
            Return ToLatLng(New Point(c.X + x - ActualWidth / 2, c.Y + y - ActualHeight / 2))
        End Function

        ' Web Mercator: the whole world is 256 * 2^zoom pixels wide and high.
        Private ReadOnly Property WorldSize As Double
            Get
                Return 256 * Math.Pow(2, m_Zoom)
            End Get
        End Property

        Private Function ToPixel(p As PointLatLng) As Point
            Dim s = Math.Sin(p.Lat * Math.PI / 180)
            Return New Point((p.Lng + 180) / 360 * WorldSize, (0.5 - Math.Log((1 + s) / (1 - s)) / (4 * Math.PI)) * WorldSize)
        End Function

        Private Function ToLatLng(px As Point) As PointLatLng
            Dim n = Math.PI - 2 * Math.PI * px.Y / WorldSize
            Return New PointLatLng(Math.Atan(Math.Sinh(n)) * 180 / Math.PI, px.X / WorldSize * 360 - 180)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseButtonEventArgs)
            MyBase.OnMouseDown(e)
            If e.ChangedButton <> DragButton Then Return
            dragStart = e.GetPosition(Me)
            dragCentre = ToPixel(m_Position)
            CaptureMouse()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If Not dragStart.HasValue Then Return
            Dim p = e.GetPosition(Me)
            Position = ToLatLng(New Point(dragCentre.X - (p.X - dragStart.Value.X), dragCentre.Y - (p.Y - dragStart.Value.Y)))
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseButtonEventArgs)
            MyBase.OnMouseUp(e)
            If e.ChangedButton <> DragButton OrElse Not dragStart.HasValue Then Return
            dragStart = Nothing
            ReleaseMouseCapture()
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseWheelEventArgs)
            MyBase.OnMouseWheel(e)
            Zoom = Math.Round(m_Zoom) + Math.Sign(e.Delta)
            e.Handled = True
        End Sub

        ''' <summary>Draws the plain background.</summary>
        Protected Overrides Sub OnRender(dc As DrawingContext)
            dc.DrawRectangle(Background, Nothing, New Rect(0, 0, ActualWidth, ActualHeight))
        End Sub
    End Class
End Namespace
