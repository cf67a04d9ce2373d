Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Picker for a proj4 definition. The caller opens it with ShowDialog and, when isApply is True,
''' reads ProjDef, the definition without quotes.
''' </summary>
Public Class win_projections
    ''' <summary>
    ''' Only the apply handler sets this, and only after ProjDef is filled, so Cancel, the title-bar
    ''' close button or a double click with no row selected all leave it False.
    ''' </summary>
    Public isApply As Boolean = False
    ''' <summary>
    ''' Holds the applied row's Def, for example "+proj=longlat +datum=WGS84 +no_defs" for the
    ''' second row; it stays "" when nothing is applied.
    ''' </summary>
    Public ProjDef As String = ""

    Private Sub win_projections_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The rows are rebuilt on every load in this order, and no row is preselected, so the user
        ' must pick one before Apply does anything.
        Dim Items As New List(Of ProjItem)
        Items.Add(New ProjItem("Robinson", "+proj=robin +lon_0=0 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Longitude/latitude (WGS84)", "+proj=longlat +datum=WGS84 +no_defs"))
        Items.Add(New ProjItem("Mercator", "+proj=merc +lon_0=0 +k=1 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Mollweide", "+proj=moll +lon_0=0 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Winkel Tripel", "+proj=wintri +lon_0=0 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Eckert IV", "+proj=eck4 +lon_0=0 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Equal Earth", "+proj=eqearth +lon_0=0 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Equirectangular", "+proj=eqc +lat_ts=0 +lat_0=0 +lon_0=0 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Orthographic", "+proj=ortho +lat_0=40 +lon_0=0 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Albers equal area (USA)", "+proj=aea +lat_1=29.5 +lat_2=45.5 +lat_0=37.5 +lon_0=-96 +x_0=0 +y_0=0 +ellps=GRS80 +datum=NAD83 +units=m +no_defs"))
        ' In proj4 strings, +x_0 and +y_0 are a false easting and northing in metres added to
        ' every projected coordinate, so this grid's origin sits 4000000 m east and 2800000 m
        ' north of the point at lat 52, lon 10.
        Items.Add(New ProjItem("Lambert conformal conic (Europe)", "+proj=lcc +lat_1=35 +lat_2=65 +lat_0=52 +lon_0=10 +x_0=4000000 +y_0=2800000 +ellps=GRS80 +units=m +no_defs"))
        Items.Add(New ProjItem("Lambert azimuthal equal area (Europe)", "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +units=m +no_defs"))
        Items.Add(New ProjItem("Polar stereographic (north)", "+proj=stere +lat_0=90 +lat_ts=70 +lon_0=-45 +k=1 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Polar stereographic (south)", "+proj=stere +lat_0=-90 +lat_ts=-71 +lon_0=0 +k=1 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Sinusoidal", "+proj=sinu +lon_0=0 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        Items.Add(New ProjItem("Gall-Peters", "+proj=cea +lon_0=0 +lat_ts=45 +x_0=0 +y_0=0 +ellps=WGS84 +datum=WGS84 +units=m +no_defs"))
        ' A plain List raises no change notifications, so the rows stay fixed once bound.
        lst_Proj.ItemsSource = Items
    End Sub

    ''' <summary>
    ''' This handler closes without touching isApply or ProjDef, so the caller still sees False and
    ''' "".
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Apply needs a selected row; without one the window stays open.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        ' SelectedIndex is -1 when no row is selected, and then the window stays open.
        If lst_Proj.SelectedIndex > -1 Then
            ' SelectedItem is one of the ProjItem objects bound at load, so the cast holds.
            ProjDef = CType(lst_Proj.SelectedItem, ProjItem).Def
            isApply = True
            Me.Close()
        End If
    End Sub

    Private Sub lst_Proj_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        ' This reuses the Apply handler, which ignores its arguments, so Nothing is passed for
        ' both.
        Button_Click_1(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Row type for the list; the GridView columns bind by Name and Def.
    ''' </summary>
    Public Class ProjItem
        Private m_name As String
        Private m_def As String

        Public Property Name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property

        Public Property Def As String
            Get
                Return m_def
            End Get
            Set(value As String)
                m_def = value
            End Set
        End Property

        ''' <summary>
        ''' The constructor writes the backing fields directly, so any string, Nothing included, is
        ''' stored unchanged.
        ''' </summary>
        Sub New(ByVal Name As String, ByVal Def As String)
            m_name = Name
            m_def = Def
        End Sub
    End Class
End Class
