' Defines ggalt layer classes nested in DataClass; seven of them (encircle, lollipop, dumbbell,
' xspline, bkde, bkde2d, horizon) turn their stored options into one line of R source through a
' read-only RCode property. Each RCode writes, in order, the ggalt::geom_ call name, an optional
' data= argument, the aes(...) mapping and the non-aesthetic settings from the layer's geom_aes
' object, then the layer-specific arguments, and finally na.rm, show.legend and inherit.aes. Every
' argument is appended with a trailing ", ", and the last separator is cut before ") + " and a
' newline are added, so the lines of several layers can be joined into one ggplot expression.
' Options are stored as raw R code and pasted in unquoted, except stat, which RCode wraps in
' double quotes. Where a constructor is shown, it creates the layer's geom_aes first, because
' RCode dereferences aes without a null check; geom_emoji instead keeps its own data name and
' filter and combines them into a subset() call.
Imports System.Management

Partial Public Class DataClass

    Partial Public Class geom_encircle

        ''' <summary>
        ''' Builds the ggalt::geom_encircle call from aes, position and the encircle options.
        ''' expand, s_shape and spread are written only when non-empty, while s_open, na.rm and
        ''' inherit.aes are always written as TRUE or FALSE, so the argument list is never empty and
        ''' the trim at the end always finds a trailing separator to remove.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str &= "ggalt::geom_encircle("
                ' Tests aes.Data but writes aes.DataFinal, so an empty data name drops the data=
                ' argument entirely, and ggplot2 then draws the layer from the plot's own data.
                If aes.Data <> "" Then str &= "data=" & aes.DataFinal & ", "
                Dim aesProp As String = aes.GetAESProperties
                If aesProp <> "" Then
                    str &= "aes(" & aesProp
                    ' This trim runs on the whole string right after the mapping text, so it only
                    ' removes a separator that the mapping itself ended with: if aesProp is "x=a,
                    ' y=b, " the text becomes "ggalt::geom_encircle(aes(x=a, y=b), " once the
                    ' closing parenthesis and a new separator are added.
                    If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                    str &= "), "
                End If
                Dim nonAesProp As String = aes.GetNonAESProperties
                ' The non-aesthetic text from geom_aes is appended with no separator added here,
                ' so whatever follows starts directly after its last character.
                If nonAesProp <> "" Then str &= nonAesProp

                ' position.RCode is appended without a check or separator; the stat= argument that
                ' follows starts right after it, so the position text has to end with its own ", "
                ' unless it is empty.
                str &= position.RCode
                ' stat holds a bare name and is the one option quoted here: a value of identity is
                ' written as stat="identity". An empty stat omits the argument.
                If stat <> "" Then str &= "stat=""" & stat & """, "
                If expand <> "" Then str &= "expand=" & expand & ", "
                If s_shape <> "" Then str &= "s_shape=" & s_shape & ", "
                If spread <> "" Then str &= "spread=" & spread & ", "
                ' Boolean options are never omitted; both states are written out, so changing a
                ' default in the field initializer changes the generated R call even when the user
                ' never touches the option.
                If s_open = True Then str &= "s_open=TRUE, " Else str &= "s_open=FALSE, "
                If na_rm = True Then str &= "na.rm=TRUE, " Else str &= "na.rm=FALSE, "
                If show_legend <> "" Then str &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then str &= "inherit.aes=TRUE, " Else str &= "inherit.aes=FALSE, "

                ' Removes the separator left by the last argument; since na.rm is always written,
                ' this branch is taken on every call.
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                ' The trailing " + " and line break let the caller append the next layer directly;
                ' the final layer in a chain therefore needs that "+" handled by whoever assembles
                ' the full expression.
                str &= ") + " & vbNewLine

                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Serializable with no NonSerialized fields, so the parent Plot reference and the aes object
    ''' are serialized together with the option values.
    ''' </summary>
    <Serializable()> Public Class geom_lollipop
        ''' <summary>
        ''' Set once by the constructor to the owning Plot; nothing in this class reads it.
        ''' </summary>
        Public parent As Plot
        Public Sub New(par As Plot)
            parent = par
            ' Creates the mapping object with the layer name "lollipop" and this instance, which
            ' gives aes a non-null value before RCode can run.
            aes = New geom_aes("lollipop", Me)
        End Sub
        ReadOnly Property Text As String
            Get
                Return "geom_lollipop"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' WPF pack path to an image resource compiled into the Norvetix assembly.
                Return "/Norvetix;component/Images/geom_lollipop.png"
            End Get
        End Property
        ''' <summary>
        ''' Starts True; it is only stored and returned here, and RCode does not consult it.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "The lollipop geom is used to create lollipop charts."
            End Get
        End Property

        Private m_aes As geom_aes
        ''' <summary>
        ''' The setter accepts any value, including Nothing, which would make RCode fail on its
        ''' first aes.Data access.
        ''' </summary>
        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to an identity position, but the lollipop RCode never writes position, so
        ''' changing it has no effect on the generated call.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Holds "identity", yet the lollipop RCode does not emit stat, so this value never reaches
        ''' R.
        ''' </summary>
        Private m_stat As String = "identity"
        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Private m_horizontal As Boolean = False
        Public Property horizontal() As Boolean
            Get
                Return m_horizontal
            End Get
            Set(ByVal value As Boolean)
                m_horizontal = value
            End Set
        End Property

        ''' <summary>
        ''' Pasted verbatim as R code, so a literal colour needs its own quotes: a stored value of
        ''' "red" including the quote characters yields point.colour="red", while red without quotes
        ''' is read by R as a variable name. Empty omits the argument.
        ''' </summary>
        Private m_point_colour As String = ""
        Public Property point_colour() As String
            Get
                Return m_point_colour
            End Get
            Set(ByVal value As String)
                m_point_colour = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R text as well; for example 3 is written as point.size=3, and an empty string drops
        ''' the argument.
        ''' </summary>
        Private m_point_size As String = ""
        Public Property point_size() As String
            Get
                Return m_point_size
            End Get
            Set(ByVal value As String)
                m_point_size = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the ggalt::geom_lollipop call. With no data, empty mapping strings and all
        ''' defaults the result is "ggalt::geom_lollipop(horizontal=FALSE, na.rm=FALSE,
        ''' inherit.aes=TRUE) + " followed by a newline; position and stat are not part of this
        ''' call.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get
                Dim str As String = ""
                str &= "ggalt::geom_lollipop("
                If aes.Data <> "" Then str &= "data=" & aes.DataFinal & ", "
                Dim aesProp As String = aes.GetAESProperties
                If aesProp <> "" Then
                    str &= "aes(" & aesProp
                    If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                    str &= "), "
                End If
                Dim nonAesProp As String = aes.GetNonAESProperties
                If nonAesProp <> "" Then str &= nonAesProp
                ' horizontal is always written; the property names use underscores, while the
                ' emitted R names below switch to dots, for example point_colour becomes
                ' point.colour.
                If horizontal = True Then str &= "horizontal=TRUE, " Else str &= "horizontal=FALSE, "
                If point_colour <> "" Then str &= "point.colour=" & point_colour & ", "
                If point_size <> "" Then str &= "point.size=" & point_size & ", "
                If na_rm = True Then str &= "na.rm=TRUE, " Else str &= "na.rm=FALSE, "
                If show_legend <> "" Then str &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then str &= "inherit.aes=TRUE, " Else str &= "inherit.aes=FALSE, "

                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine

                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Serializable like the other layers, so parent and aes travel with the saved dumbbell
    ''' settings.
    ''' </summary>
    <Serializable()> Public Class geom_dumbbell
        Public parent As Plot
        Public Sub New(par As Plot)
            parent = par
            ' Creates the geom_aes for "dumbbell" before any RCode call, giving aes a non-null
            ' value.
            aes = New geom_aes("dumbbell", Me)
        End Sub
        ReadOnly Property Text As String
            Get
                Return "geom_dumbbell"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_dumbbell.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "The dumbbell geom is used to create dumbbell charts."
            End Get
        End Property


        Private m_aes As geom_aes
        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_stat As String = "identity"
        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Colour of the x end point as raw R text; quotes must be part of the stored value for a
        ''' literal colour, and an empty value omits colour_x.
        ''' </summary>
        Private m_colour_x As String = ""
        Public Property colour_x() As String
            Get
                Return m_colour_x
            End Get
            Set(ByVal value As String)
                m_colour_x = value
            End Set
        End Property

        ''' <summary>
        ''' Size of the x end point as raw R text, written as size_x=value only when non-empty.
        ''' </summary>
        Private m_size_x As String = ""
        Public Property size_x() As String
            Get
                Return m_size_x
            End Get
            Set(ByVal value As String)
                m_size_x = value
            End Set
        End Property

        Private m_colour_xend As String = ""
        Public Property colour_xend() As String
            Get
                Return m_colour_xend
            End Get
            Set(ByVal value As String)
                m_colour_xend = value
            End Set
        End Property

        Private m_size_xend As String = ""
        Public Property size_xend() As String
            Get
                Return m_size_xend
            End Get
            Set(ByVal value As String)
                m_size_xend = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False, and RCode always writes it, so every generated dumbbell call carries
        ''' dot_guide=FALSE unless the user enables it.
        ''' </summary>
        Private m_dot_guide As Boolean = False
        Public Property dot_guide() As Boolean
            Get
                Return m_dot_guide
            End Get
            Set(ByVal value As Boolean)
                m_dot_guide = value
            End Set
        End Property

        ''' <summary>
        ''' Written whenever non-empty, independent of dot_guide, so a size set here is still passed
        ''' to R when the guide is switched off.
        ''' </summary>
        Private m_dot_guide_size As String = ""
        Public Property dot_guide_size() As String
            Get
                Return m_dot_guide_size
            End Get
            Set(ByVal value As String)
                m_dot_guide_size = value
            End Set
        End Property

        Private m_dot_guide_colour As String = ""
        Public Property dot_guide_colour() As String
            Get
                Return m_dot_guide_colour
            End Get
            Set(ByVal value As String)
                m_dot_guide_colour = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the ggalt::geom_dumbbell call. With no data, empty mappings and defaults it
        ''' yields "ggalt::geom_dumbbell(dot_guide=FALSE, na.rm=FALSE, inherit.aes=TRUE) + " and a
        ''' newline; position and stat are not written by this call.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get
                Dim str As String = ""
                str &= "ggalt::geom_dumbbell("
                If aes.Data <> "" Then str &= "data=" & aes.DataFinal & ", "
                Dim aesProp As String = aes.GetAESProperties
                If aesProp <> "" Then
                    str &= "aes(" & aesProp
                    If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                    str &= "), "
                End If
                Dim nonAesProp As String = aes.GetNonAESProperties
                If nonAesProp <> "" Then str &= nonAesProp
                ' The four endpoint options keep their underscore names in R, unlike na.rm and
                ' show.legend, so they are emitted exactly as the property names read.
                If colour_x <> "" Then str &= "colour_x=" & colour_x & ", "
                If size_x <> "" Then str &= "size_x=" & size_x & ", "
                If colour_xend <> "" Then str &= "colour_xend=" & colour_xend & ", "
                If size_xend <> "" Then str &= "size_xend=" & size_xend & ", "
                If dot_guide = True Then str &= "dot_guide=TRUE, " Else str &= "dot_guide=FALSE, "
                ' dot_guide_size and dot_guide_colour follow dot_guide but are gated only by being
                ' non-empty, not by the dot_guide flag.
                If dot_guide_size <> "" Then str &= "dot_guide_size=" & dot_guide_size & ", "
                If dot_guide_colour <> "" Then str &= "dot_guide_colour=" & dot_guide_colour & ", "
                If na_rm = True Then str &= "na.rm=TRUE, " Else str &= "na.rm=FALSE, "
                If show_legend <> "" Then str &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then str &= "inherit.aes=TRUE, " Else str &= "inherit.aes=FALSE, "

                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine

                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Serializable; the spline defaults below are part of the stored state and are written into
    ''' every generated call.
    ''' </summary>
    <Serializable()> Public Class geom_xspline
        Public parent As Plot
        Public Sub New(par As Plot)
            parent = par
            ' Creates the geom_aes for "xspline" so RCode can read aes immediately.
            aes = New geom_aes("xspline", Me)
        End Sub
        ReadOnly Property Text As String
            Get
                Return "geom_xspline"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_xspline.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Connect control points/observations with an X-spline"
            End Get
        End Property


        Private m_aes As geom_aes
        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to the xspline stat, and RCode quotes it, giving stat="xspline" in the output.
        ''' </summary>
        Private m_stat As String = "xspline"
        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as R number text; the default yields spline_shape=-0.25, and clearing it removes
        ''' the argument so R applies its own default.
        ''' </summary>
        Private m_spline_shape As String = "-0.25"
        Public Property spline_shape() As String
            Get
                Return m_spline_shape
            End Get
            Set(ByVal value As String)
                m_spline_shape = value
            End Set
        End Property

        ''' <summary>
        ''' Always written; the default produces open=TRUE.
        ''' </summary>
        Private m_open As Boolean = True
        Public Property open() As Boolean
            Get
                Return m_open
            End Get
            Set(ByVal value As Boolean)
                m_open = value
            End Set
        End Property

        ''' <summary>
        ''' Always written; the default produces rep_ends=TRUE.
        ''' </summary>
        Private m_rep_ends As Boolean = True
        Public Property rep_ends() As Boolean
            Get
                Return m_rep_ends
            End Get
            Set(ByVal value As Boolean)
                m_rep_ends = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the ggalt::geom_xspline call. With no data, empty mappings and an empty position
        ''' text the defaults give "ggalt::geom_xspline(stat="xspline", spline_shape=-0.25,
        ''' open=TRUE, rep_ends=TRUE, na.rm=FALSE, inherit.aes=TRUE) + " and a newline.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get
                Dim str As String = ""
                str &= "ggalt::geom_xspline("
                If aes.Data <> "" Then str &= "data=" & aes.DataFinal & ", "
                Dim aesProp As String = aes.GetAESProperties
                If aesProp <> "" Then
                    str &= "aes(" & aesProp
                    If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                    str &= "), "
                End If
                Dim nonAesProp As String = aes.GetNonAESProperties
                If nonAesProp <> "" Then str &= nonAesProp

                ' Position text comes before stat, so its output must end with a separator for
                ' stat= to start a new argument.
                str &= position.RCode
                If stat <> "" Then str &= "stat=""" & stat & """, "
                If spline_shape <> "" Then str &= "spline_shape=" & spline_shape & ", "
                If open = True Then str &= "open=TRUE, " Else str &= "open=FALSE, "
                If rep_ends = True Then str &= "rep_ends=TRUE, " Else str &= "rep_ends=FALSE, "
                If na_rm = True Then str &= "na.rm=TRUE, " Else str &= "na.rm=FALSE, "
                If show_legend <> "" Then str &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then str &= "inherit.aes=TRUE, " Else str &= "inherit.aes=FALSE, "

                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine

                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Serializable; holds the one-dimensional density settings written by RCode.
    ''' </summary>
    <Serializable()> Public Class geom_bkde
        Public parent As Plot
        Public Sub New(par As Plot)
            parent = par
            ' Creates the geom_aes for "bkde" so that aes is set before RCode dereferences it.
            aes = New geom_aes("bkde", Me)
        End Sub
        ReadOnly Property Text As String
            Get
                Return "geom_bkde"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' Uses the generic density icon rather than a bkde-specific image.
                Return "/Norvetix;component/Images/geom_density.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "A kernel density estimate, useful for displaying the distribution of variables with underlying smoothness."
            End Get
        End Property


        Private m_aes As geom_aes
        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Default stat "bkde", written as stat="bkde".
        ''' </summary>
        Private m_stat As String = "bkde"
        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R text for the bandwidth; empty leaves the argument out so the R function chooses
        ''' its own.
        ''' </summary>
        Private m_bandwidth As String = ""
        Public Property bandwidth() As String
            Get
                Return m_bandwidth
            End Get
            Set(ByVal value As String)
                m_bandwidth = value
            End Set
        End Property

        ''' <summary>
        ''' Written under the R name range.x, with the underscore turned into a dot; the value must
        ''' already be valid R, such as a c(...) vector.
        ''' </summary>
        Private m_range_x As String = ""
        Public Property range_x() As String
            Get
                Return m_range_x
            End Get
            Set(ByVal value As String)
                m_range_x = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the ggalt::geom_bkde call; with no data, empty mappings and an empty position
        ''' text the defaults give "ggalt::geom_bkde(stat="bkde", na.rm=FALSE, inherit.aes=TRUE) + "
        ''' and a newline.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get
                Dim str As String = ""
                str &= "ggalt::geom_bkde("
                If aes.Data <> "" Then str &= "data=" & aes.DataFinal & ", "
                Dim aesProp As String = aes.GetAESProperties
                If aesProp <> "" Then
                    str &= "aes(" & aesProp
                    If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                    str &= "), "
                End If
                Dim nonAesProp As String = aes.GetNonAESProperties
                If nonAesProp <> "" Then str &= nonAesProp

                str &= position.RCode
                If stat <> "" Then str &= "stat=""" & stat & """, "
                If bandwidth <> "" Then str &= "bandwidth=" & bandwidth & ", "
                If range_x <> "" Then str &= "range.x=" & range_x & ", "
                If na_rm = True Then str &= "na.rm=TRUE, " Else str &= "na.rm=FALSE, "
                If show_legend <> "" Then str &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then str &= "inherit.aes=TRUE, " Else str &= "inherit.aes=FALSE, "

                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine

                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Serializable; adds line styling and a contour switch to the density options of geom_bkde.
    ''' </summary>
    <Serializable()> Public Class geom_bkde2d
        Public parent As Plot
        Public Sub New(par As Plot)
            parent = par
            ' Creates the geom_aes for "bkde2d" so RCode can read aes without a null check
            ' failing.
            aes = New geom_aes("bkde2d", Me)
        End Sub
        ReadOnly Property Text As String
            Get
                Return "geom_bkde2d"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' Uses the generic 2d density icon.
                Return "/Norvetix;component/Images/geom_density2d.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Contours from a 2d density estimate."
            End Get
        End Property


        Private m_aes As geom_aes
        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Default stat "bkde2d", written quoted as stat="bkde2d".
        ''' </summary>
        Private m_stat As String = "bkde2d"
        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Private m_bandwidth As String = ""
        Public Property bandwidth() As String
            Get
                Return m_bandwidth
            End Get
            Set(ByVal value As String)
                m_bandwidth = value
            End Set
        End Property

        Private m_range_x As String = ""
        Public Property range_x() As String
            Get
                Return m_range_x
            End Get
            Set(ByVal value As String)
                m_range_x = value
            End Set
        End Property

        ''' <summary>
        ''' The doubled quotes are a VB literal whose value is "butt" with the quote characters
        ''' included, so RCode writes lineend="butt" as an R string; a replacement value must carry
        ''' its own quotes.
        ''' </summary>
        Private m_lineend As String = """butt"""
        Public Property lineend() As String
            Get
                Return m_lineend
            End Get
            Set(ByVal value As String)
                m_lineend = value
            End Set
        End Property

        ''' <summary>
        ''' Always written; the default gives contour=TRUE.
        ''' </summary>
        Private m_contour As Boolean = True
        Public Property contour() As Boolean
            Get
                Return m_contour
            End Get
            Set(ByVal value As Boolean)
                m_contour = value
            End Set
        End Property

        ''' <summary>
        ''' Same quoting rule as lineend: the stored value already contains the quotes, producing
        ''' linejoin="round".
        ''' </summary>
        Private m_linejoin As String = """round"""
        Public Property linejoin() As String
            Get
                Return m_linejoin
            End Get
            Set(ByVal value As String)
                m_linejoin = value
            End Set
        End Property

        ''' <summary>
        ''' Numeric text written unquoted as linemitre=1.
        ''' </summary>
        Private m_linemitre As String = "1"
        Public Property linemitre() As String
            Get
                Return m_linemitre
            End Get
            Set(ByVal value As String)
                m_linemitre = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the ggalt::geom_bkde2d call. With no data, empty mappings and an empty position
        ''' text the defaults give "ggalt::geom_bkde2d(stat="bkde2d", lineend="butt",
        ''' linejoin="round", linemitre=1, contour=TRUE, na.rm=FALSE, inherit.aes=TRUE) + " and a
        ''' newline.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get
                Dim str As String = ""
                str &= "ggalt::geom_bkde2d("
                If aes.Data <> "" Then str &= "data=" & aes.DataFinal & ", "
                Dim aesProp As String = aes.GetAESProperties
                If aesProp <> "" Then
                    str &= "aes(" & aesProp
                    If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                    str &= "), "
                End If
                Dim nonAesProp As String = aes.GetNonAESProperties
                If nonAesProp <> "" Then str &= nonAesProp

                str &= position.RCode
                If stat <> "" Then str &= "stat=""" & stat & """, "
                If bandwidth <> "" Then str &= "bandwidth=" & bandwidth & ", "
                If range_x <> "" Then str &= "range.x=" & range_x & ", "
                ' Line options are written in the order lineend, linejoin, linemitre, and then
                ' contour, which differs from the field order; R matches them by name, so the
                ' order does not change their meaning.
                If lineend <> "" Then str &= "lineend=" & lineend & ", "
                If linejoin <> "" Then str &= "linejoin=" & linejoin & ", "
                If linemitre <> "" Then str &= "linemitre=" & linemitre & ", "
                If contour = True Then str &= "contour=TRUE, " Else str &= "contour=FALSE, "
                If na_rm = True Then str &= "na.rm=TRUE, " Else str &= "na.rm=FALSE, "
                If show_legend <> "" Then str &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then str &= "inherit.aes=TRUE, " Else str &= "inherit.aes=FALSE, "

                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine

                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Serializable; holds the horizon plot settings.
    ''' </summary>
    <Serializable()> Public Class geom_horizon
        Public parent As Plot
        Public Sub New(par As Plot)
            parent = par
            ' Creates the geom_aes for "horizon" before RCode is called.
            aes = New geom_aes("horizon", Me)
        End Sub
        ReadOnly Property Text As String
            Get
                Return "geom_horizon"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_horizon.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Plot a time series as a horizon plot"
            End Get
        End Property


        Private m_aes As geom_aes
        Public Property aes() As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Holds "horizon", but the horizon RCode does not emit stat, so the value never reaches R.
        ''' </summary>
        Private m_stat As String = "horizon"
        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R text written as bandwidth=value when non-empty.
        ''' </summary>
        Private m_bandwidth As String = ""
        Public Property bandwidth() As String
            Get
                Return m_bandwidth
            End Get
            Set(ByVal value As String)
                m_bandwidth = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the ggalt::geom_horizon call without position or stat. With no data, empty
        ''' mappings and defaults it yields "ggalt::geom_horizon(na.rm=FALSE, inherit.aes=TRUE) + "
        ''' and a newline.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get
                Dim str As String = ""
                str &= "ggalt::geom_horizon("
                If aes.Data <> "" Then str &= "data=" & aes.DataFinal & ", "
                Dim aesProp As String = aes.GetAESProperties
                If aesProp <> "" Then
                    str &= "aes(" & aesProp
                    If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                    str &= "), "
                End If
                Dim nonAesProp As String = aes.GetNonAESProperties
                If nonAesProp <> "" Then str &= nonAesProp
                If bandwidth <> "" Then str &= "bandwidth=" & bandwidth & ", "
                If na_rm = True Then str &= "na.rm=TRUE, " Else str &= "na.rm=FALSE, "
                If show_legend <> "" Then str &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then str &= "inherit.aes=TRUE, " Else str &= "inherit.aes=FALSE, "

                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine

                Return str
            End Get
        End Property

    End Class

    <Serializable()> Partial Public Class geom_emoji
        Public parent As Plot

        ReadOnly Property Text As String
            Get
                Return "geom_emoji"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/add_emoji.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "wrapper layer for visualizing emoji"
            End Get
        End Property

        ''' <summary>
        ''' An R condition used to filter the rows, such as x &gt; 1; an empty string means no
        ''' filtering.
        ''' </summary>
        Private m_DataFilter As String = ""
        Public Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        ''' <summary>
        ''' Name or R expression of the data source; DataFinal reads the field directly instead of
        ''' going through this property.
        ''' </summary>
        Private m_Data As String = ""
        Public Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the data expression used for the layer. With Data "df" and an empty filter it
        ''' returns "df"; with filter "x &gt; 1" it returns "subset(df, x &gt; 1)".
        ''' </summary>
        ReadOnly Property DataFinal As String
            Get
                Dim ret As String
                If DataFilter = "" Then
                    ret = m_Data
                Else
                    ' Newline sequences in the filter become spaces, so a filter typed over
                    ' several lines stays inside one line of R code: "x > 1" and "& y < 2" on two
                    ' lines become "subset(df, x > 1 & y < 2)". An empty Data still yields
                    ' "subset(, ...)".
                    ret = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If

                Return ret
            End Get
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' The remaining options keep raw R source text: m_alias and m_color include their quote
        ''' characters so they would be written as R strings, while m_size and m_vjust hold unquoted
        ''' numeric text.
        ''' </summary>
        Private m_stat As String = "identity"

        Private m_x As String = ""

        Private m_y As String = ""

        Private m_alias As String = """rose"""

        Private m_color As String = """#67001F"""

        Private m_size As String = "120"

        Private m_vjust As String = "0.25"

    End Class

End Class
