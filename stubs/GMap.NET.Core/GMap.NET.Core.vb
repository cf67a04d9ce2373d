' Stand-in for the GMap.NET.Core map library, which no registry serves.
' It holds only the types and members that Norvetix calls; it fetches no tiles.
Namespace GMap.NET

    Public Structure PointLatLng
        Public Property Lat As Double
        Public Property Lng As Double
        Public Sub New(lat As Double, lng As Double)
            Me.Lat = lat
            Me.Lng = lng
        End Sub
    End Structure

    Public Enum AccessMode
        ServerAndCache
    End Enum
End Namespace

Namespace GMap.NET.MapProviders

    Public MustInherit Class GMapProvider
    End Class

    Public Class GoogleTerrainMapProvider
        Inherits GMapProvider
        Public Shared ReadOnly Instance As New GoogleTerrainMapProvider
    End Class
End Namespace
