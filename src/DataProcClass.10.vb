Partial Public Class DataProcClass

    ''' <summary>
    ''' Reads an ESRI shapefile through sf::st_read. The shapes become a table like map_data
    ''' gives: one row per vertex with long, lat, group (one ring or line part) and order, followed
    ''' by the attribute columns of the feature the vertex belongs to, so geom_polygon, geom_path
    ''' and geom_point can draw it.
    ''' </summary>
    <Serializable()> _
    Public Class shapefile
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_FileName As String
        Private m_ConvertCoord As Boolean = True
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "data_shapefile"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_map.png"
            End Get
        End Property


        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import data from shapefile." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property


        Public Property FileName As String
            Set(value As String)
                m_FileName = value
                parent.Updated = True
            End Set
            Get
                Return m_FileName
            End Get
        End Property

        ''' <summary>
        ''' True transforms the shapes to longitude and latitude (WGS84, EPSG 4326) before the
        ''' table is made. A file without a .prj then fails, as it has no system to convert from.
        ''' </summary>
        Public Property ConvertCoord As Boolean
            Set(value As Boolean)
                m_ConvertCoord = value
                parent.Updated = True
            End Set
            Get
                Return m_ConvertCoord
            End Get
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                ' local() keeps the helper objects out of the R session; only the result is
                ' assigned. The file must already be a quoted R expression, as for dbf.
                cmd = parent.Name & "<- local({" & vbCrLf
                If ConvertCoord = True Then
                    cmd = cmd & "shp <- sf::st_transform(sf::st_read(" & FileName & ", quiet=TRUE), 4326)" & vbCrLf
                Else
                    cmd = cmd & "shp <- sf::st_read(" & FileName & ", quiet=TRUE)" & vbCrLf
                End If
                ' st_coordinates gives X, Y and index columns L1, L2, ...: the last one numbers the
                ' feature, all of them together the ring or part. Points have no index column.
                cmd = cmd & "xy <- as.data.frame(sf::st_coordinates(shp))" & vbCrLf
                cmd = cmd & "L <- xy[grepl(""^L"", names(xy))]" & vbCrLf
                cmd = cmd & "id <- if (ncol(L) > 0) L[[ncol(L)]] else seq_len(nrow(xy))" & vbCrLf
                cmd = cmd & "data.frame(long=xy$X, lat=xy$Y, group=if (ncol(L) > 0) as.integer(interaction(L, drop=TRUE, lex.order=TRUE)) else id, order=seq_len(nrow(xy)), sf::st_drop_geometry(shp)[id, , drop=FALSE], row.names=NULL)" & vbCrLf
                cmd = cmd & "})" & vbCrLf

                Return cmd
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Reads the first band of a raster file (GeoTIFF and the other formats GDAL reads) through
    ''' raster::raster, as a table of cell centres x, y and the cell value, named after the band.
    ''' </summary>
    <Serializable()> _
    Public Class raster_file
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_FileName As String
        Private m_ConvertCoord As Boolean = False
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "data_raster"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_map.png"
            End Get
        End Property


        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import data from raster file." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property


        Public Property FileName As String
            Set(value As String)
                m_FileName = value
                parent.Updated = True
            End Set
            Get
                Return m_FileName
            End Get
        End Property

        ''' <summary>
        ''' True projects the raster to longitude and latitude (WGS84) before the table is made,
        ''' taking each cell's nearest value so values are not interpolated.
        ''' </summary>
        Public Property ConvertCoord As Boolean
            Set(value As Boolean)
                m_ConvertCoord = value
                parent.Updated = True
            End Set
            Get
                Return m_ConvertCoord
            End Get
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                ' raster's as.data.frame method is called by its namespace, so the package need not
                ' be attached.
                cmd = parent.Name & "<- raster::as.data.frame("

                If ConvertCoord = True Then
                    cmd = cmd & "raster::projectRaster(raster::raster(" & FileName & "), crs=""+proj=longlat +datum=WGS84"", method=""ngb""), "
                Else
                    cmd = cmd & "raster::raster(" & FileName & "), "
                End If

                cmd = cmd & "xy=TRUE)" & vbCrLf

                Return cmd
            End Get
        End Property

    End Class

End Class
