' Shows an online terrain map and keeps a set of text boxes in step with what is visible: the
' centre latitude and longitude, the zoom level and the coordinates of two opposite corners.
' Loading the window sets the provider, tile caching, starting zoom and centre. After that, every
' pan, zoom or window resize runs the same MapPosZoomChanged refresh. The window reports a choice
' only through isApply, which the confirm button sets before closing.
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsPresentation
Imports System.Windows
Imports System.Data.OleDb
Imports System.Windows.Controls.Ribbon
Imports Xceed.Wpf.AvalonDock.Layout
Imports Microsoft.Win32
Imports unvell.ReoGrid
Imports System.Windows.Media.Animation
''' <summary>
''' Interaction logic for win_OnlineMap.xaml
''' </summary>
Partial Public Class win_OnlineMap
    ''' <summary>
    ''' Stays False when the window is closed any way other than the confirm button.
    ''' </summary>
    Public isApply As Boolean = False
    ' --------------------------- zatvorenie okna --------------------------------' 
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub
    ' ------------------- nastavenie mapy pri nacitani okna ------------------------------------------------------' 
    Private Sub win_OnlineMap_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Errors here are swallowed, so the map keeps whatever settings were applied before the
        ' failure.
        Try
            ' --------------------------- nastavenie onlie mapy ---------------------------- '
            myMap.MapProvider = GoogleTerrainMapProvider.Instance
            myMap.Zoom = 4
            myMap.Manager.Mode = AccessMode.ServerAndCache
            myMap.Position = New PointLatLng(49.0954521625348, 18.80859375)
            ' ------------------------------ nastavenie ulozenie latitude a longtitude stredu mapy ---------------- '
            txt_c_Lat.Text = myMap.Position.Lat
            txt_c_Lon.Text = myMap.Position.Lng
            ' ---------------------------- Move map by dragging --------------------------'
            myMap.DragButton = System.Windows.Input.MouseButton.Left

        Catch ex As Exception
        End Try
    End Sub
    ' --------------------- vypocet  bodov ohranicujucich mapu  -------------------------------------' 
    Private Sub myMap_OnPositionChanged(point As PointLatLng) Handles myMap.OnPositionChanged
        MapPosZoomChanged()
    End Sub
    Private Sub MapPosZoomChanged()
        Try
            ' ----------------------------- nastavenie stredu mapy ---------------------------------- '
            txt_c_Lat.Text = Math.Round(myMap.Position.Lat, 6)
            txt_c_Lon.Text = Math.Round(myMap.Position.Lng, 6)
            ' The caller reads the zoom from this label.
            lbl_zoom.Content = myMap.Zoom
            ' ----------------------------- nastavenie bodov ohranicujucich myMap ---------------------------------- '
            txt_b_lat_1.Text = Math.Round(myMap.FromLocalToLatLng(0, myMap.ActualHeight).Lat, 6)
            txt_b_lon_1.Text = Math.Round(myMap.FromLocalToLatLng(0, myMap.ActualHeight).Lng, 6)
            txt_b_lat_2.Text = Math.Round(myMap.FromLocalToLatLng(myMap.ActualWidth, 0).Lat, 6)
            txt_b_lon_2.Text = Math.Round(myMap.FromLocalToLatLng(myMap.ActualWidth, 0).Lng, 6)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub myMap_OnMapZoomChanged() Handles myMap.OnMapZoomChanged
        MapPosZoomChanged()
    End Sub
    ''' <summary>
    ''' Resizing changes ActualWidth and ActualHeight, so the corner coordinates have to be
    ''' recomputed.
    ''' </summary>
    Private Sub win_OnlineMap_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        MapPosZoomChanged()
    End Sub
    ' ------------------- potvrdenie suradnic  -----------------------------------' 
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Me.isApply = True
        Me.Close()
    End Sub
End Class
