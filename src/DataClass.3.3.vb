Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class DataClass

    'scalebar(data = NULL, dist, height = 0.02, dd2km = TRUE, model = NULL, x.min, x.max, y.min
    '  , y.max, anchor, facet.var, facet.lev)
    <Serializable()>
    Public Class scalebar

        ''' <summary>
        ''' Values are raw R code pasted after "name=". Text such as location or model must include
        ''' its own double quotes.
        ''' </summary>
        Public parent As DataClass.Plot

        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""

        Private m_location As String = "" & Chr(34) & "bottomright" & Chr(34) & ""
        ''' <summary>
        ''' dist starts empty, so it is omitted until the user sets segment lengths such as c(0, 50,
        ''' 100).
        ''' </summary>
        Private m_dist As String = ""
        ''' <summary>
        ''' The numeric initializers are stored as the text "0.02" and "5". As a result, height,
        ''' st.dist and st.size are always written unless cleared.
        ''' </summary>
        Private m_height As String = "0.02"
        Private m_st_dist As String = "0.02"
        ''' <summary>
        ''' st_bottom and dd2km are Booleans and have no empty state, so RCode always writes them as
        ''' TRUE or FALSE.
        ''' </summary>
        Private m_st_bottom As Boolean = True
        Private m_st_size As String = 5
        Private m_dd2km As Boolean = True
        ''' <summary>
        ''' An empty model is omitted, which leaves R's default in force. A value such as "WGS84"
        ''' must be entered with its quotes.
        ''' </summary>
        Private m_model As String = ""
        ''' <summary>
        ''' The bounds start as Nothing. VB compares Nothing as equal to "", so they are skipped
        ''' until set.
        ''' </summary>
        Private m_x_min As String
        Private m_x_max As String
        Private m_y_min As String
        Private m_y_max As String
        Private m_anchor As String = ""
        Private m_facet_var As String = ""
        Private m_facet_lev As String = ""

        ReadOnly Property Text() As String
            Get
                Return "scalebar"
            End Get
        End Property

        ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/scalebar.png"
            End Get
        End Property

        Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip() As String
            Get
                Return "Adds a scale bar to your maps."
            End Get
        End Property


        Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' This wraps Data in subset(...) when a filter is present. For example, Data df with
        ''' filter year == 2000 gives subset(df, year == 2000). CR+LF pairs become spaces so the
        ''' call stays on one line.
        ''' </summary>
        ReadOnly Property DataFinal() As String
            Get
                Dim tmp As String
                If DataFilter = "" Then
                    tmp = m_Data
                Else
                    tmp = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
                Return tmp
            End Get
        End Property


        Property location() As String
            Get
                Return (m_location)
            End Get
            Set(ByVal value As String)
                m_location = value
            End Set
        End Property

        Property dist() As String
            Get
                Return (m_dist)
            End Get
            Set(ByVal value As String)
                m_dist = value
            End Set
        End Property

        Property height() As String
            Get
                Return (m_height)
            End Get
            Set(ByVal value As String)
                m_height = value
            End Set
        End Property

        Property st_dist() As String
            Get
                Return (m_st_dist)
            End Get
            Set(ByVal value As String)
                m_st_dist = value
            End Set
        End Property

        Property st_bottom() As Boolean
            Get
                Return (m_st_bottom)
            End Get
            Set(ByVal value As Boolean)
                m_st_bottom = value
            End Set
        End Property

        Property st_size() As String
            Get
                Return (m_st_size)
            End Get
            Set(ByVal value As String)
                m_st_size = value
            End Set
        End Property

        Property dd2km() As Boolean
            Get
                Return (m_dd2km)
            End Get
            Set(ByVal value As Boolean)
                m_dd2km = value
            End Set
        End Property

        Property model() As String
            Get
                Return (m_model)
            End Get
            Set(ByVal value As String)
                m_model = value
            End Set
        End Property

        Property x_min() As String
            Get
                Return (m_x_min)
            End Get
            Set(ByVal value As String)
                m_x_min = value
            End Set
        End Property

        Property x_max() As String
            Get
                Return (m_x_max)
            End Get
            Set(ByVal value As String)
                m_x_max = value
            End Set
        End Property

        Property y_min() As String
            Get
                Return (m_y_min)
            End Get
            Set(ByVal value As String)
                m_y_min = value
            End Set
        End Property

        Property y_max() As String
            Get
                Return (m_y_max)
            End Get
            Set(ByVal value As String)
                m_y_max = value
            End Set
        End Property

        Property anchor() As String
            Get
                Return (m_anchor)
            End Get
            Set(ByVal value As String)
                m_anchor = value
            End Set
        End Property

        ''' <summary>
        ''' facet_var and facet_lev are pasted as R expressions, so a vector must be written out,
        ''' for example c("region").
        ''' </summary>
        Property facet_var() As String
            Get
                Return (m_facet_var)
            End Get
            Set(ByVal value As String)
                m_facet_var = value
            End Set
        End Property

        Property facet_lev() As String
            Get
                Return (m_facet_lev)
            End Get
            Set(ByVal value As String)
                m_facet_lev = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ReadOnly Property RCode() As String
            Get

                Dim Dim_RCode As String = ""
                ' The ggsn:: prefix calls the function without attaching the package, but the
                ' package must be installed.
                Dim_RCode &= "ggsn::scalebar("

                ' DataFinal is used so the filter applies. When Data is empty, data= and any
                ' filter are both left out.
                If Data <> "" Then Dim_RCode &= "data=" & DataFinal & ", "

                'Specify which quadrant to place scale bar in, one of 'bottomright' (default), 'topright', 'bottomleft' or 'topleft'
                If location <> "" Then Dim_RCode &= "location=" & location & ", "
                'The length of each segment. For geographic maps, when model='WGS84' can be either c(5, 5, 5, 5) or c(0, 50, 100, 150). For UTM conformal projection, the unit is meters. For other type of projection, it is probably any arbitrary unit.
                If dist <> "" Then Dim_RCode &= "dist=" & dist & ", "
                '(Necessary) The height of scale bar relative to the vertical length of the map. For example, when it is 0.02, 2% of the vertical map length.
                If height <> "" Then Dim_RCode &= "height=" & height & ", "
                'The distance between text and top of scale bar relative to the vertical length of the map. For example, when it is 0.02, 2% of the vertical map length.
                If st_dist <> "" Then Dim_RCode &= "st.dist=" & st_dist & ", "
                'Scale text at bottom?
                If st_bottom = True Then
                    ' Both Boolean arguments are always emitted, so the argument list is never
                    ' empty and the trim always removes a separator.
                    Dim_RCode &= "st.bottom=TRUE, "
                Else
                    Dim_RCode &= "st.bottom=FALSE, "
                End If
                'Text size which can be increased or decreased, relative to original base size.
                If st_size <> "" Then Dim_RCode &= "st.size=" & st_size & ", "
                'Distance unit in term of 'km'. If TRUE, divide dist (which is in meter) by 1000 to get km. Only work with model='WGS84'
                If dd2km = True Then
                    Dim_RCode &= "dd2km=TRUE, "
                Else
                    Dim_RCode &= "dd2km=FALSE, "
                End If
                'The reference earth ellipsoidal model, one of 'WGS84' (default) and 'NAD83'. Set to NULL for other type of projection.
                If model <> "" Then Dim_RCode &= "model=" & model & ", "
                'An x-location override. Numeric giving (absolute) location. Object of class unit for relative unit. If given it overrides the location setting
                If x_min <> "" Then Dim_RCode &= "x.min=" & x_min & ", "
                'An x-location override. Numeric giving (absolute) location. Object of class unit for relative unit. If given it overrides the location setting
                If x_max <> "" Then Dim_RCode &= "x.max=" & x_max & ", "
                'An y-location override. Numeric giving (absolute) location. Object of class unit for relative unit. If given it overrides the location setting
                If y_min <> "" Then Dim_RCode &= "y.min=" & y_min & ", "
                'An y-location override. Numeric giving (absolute) location. Object of class unit for relative unit. If given it overrides the location setting
                If y_max <> "" Then Dim_RCode &= "y.max=" & y_max & ", "
                'A character object of length 2 giving the justification of the scale bar
                If anchor <> "" Then Dim_RCode &= "anchor=" & anchor & ", "
                'A character object of length LENGTH OF FACETS specifying which facet variables to fix when plotting a small facet, usually include all except one
                If facet_var <> "" Then Dim_RCode &= "facet.var=" & facet_var & ", "
                'A character object of length LENGTH OF FACETS specifying the level of the facet variables
                If facet_lev <> "" Then Dim_RCode &= "facet.lev=" & facet_lev & ", "


                ' With all defaults the result is 'ggsn::scalebar(location="bottomright",
                ' height=0.02, st.dist=0.02, st.bottom=TRUE, st.size=5, dd2km=TRUE) + '.
                If Dim_RCode.EndsWith(", ") Then Dim_RCode = Dim_RCode.Substring(0, Dim_RCode.Length - 2)
                Dim_RCode &= ") + " & vbCrLf

                Return Dim_RCode
            End Get
        End Property


    End Class


End Class
