' Defines one class per ggplot2 layer type (step, polygon, linerange, pointrange, map, quantile,
' raster, rect), plus the R-code builder for geom_path; each class holds that layer's settings and
' turns them into R source text. Every class is built with its parent Plot and immediately creates
' its own geom_aes, passing a layer-name string and itself. The RCode property then asks that
' geom_aes for the data source, the aesthetic mappings and the other properties. It adds the
' position text and the layer's own arguments in a fixed order and returns one call ending in ") +
' " and a line break, so layer calls can be joined one after another. The properties are plain
' get/set wrappers over private fields whose initial values are the defaults that appear in the
' generated call.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Controls
Imports System.IO


Partial Public Class DataClass


    Partial Public Class geom_path

        ''' <summary>
        ''' Builds one geom_path(...) call by appending "name=value, " fragments in a fixed order:
        ''' data, aes(...), other aesthetic settings, position, stat, the line-drawing arguments,
        ''' then na.rm, show.legend and inherit.aes. Because every fragment ends in ", ", a single
        ''' trim before the closing parenthesis drops only the last separator.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim strRes As String = ""
                strRes = strRes & "geom_path("

                ' Whether a data= argument is written depends on aes.Data being non-empty, but the
                ' text written is aes.DataFinal, so the two must agree on when a layer has its own
                ' data source.
                If aes.Data <> "" Then strRes = strRes & "data=" & aes.DataFinal & ", "
                ' The mappings come back as one string; when it is empty no aes() call is written
                ' at all.
                Dim aesprop As String = aes.GetAESProperties()
                If aesprop <> "" Then
                    strRes = strRes & "aes(" & aesprop
                    ' Trims the whole string built so far, which now ends with the mapping text:
                    ' "x=a, y=b, " becomes "aes(x=a, y=b" here and "aes(x=a, y=b), " after the
                    ' next line. Mapping text without a trailing ", " is left whole.
                    If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                    strRes = strRes & "), "
                End If
                ' Non-mapping properties are appended verbatim, so they must bring their own
                ' trailing ", " to stay separated from the position text that follows.
                Dim nonaesprop As String = aes.GetNonAESProperties()
                If nonaesprop <> "" Then strRes = strRes & nonaesprop
                ' Position text is inserted unconditionally and unchecked; it needs its own
                ' trailing separator for the stat argument after it to stay a separate argument.
                strRes = strRes & position.RCode()
                ' Chr(34) is the double-quote character, so stat becomes an R string literal such
                ' as stat="identity"; an empty stat leaves the argument out.
                If stat <> "" Then strRes = strRes & "stat=" & Chr(34) & stat & Chr(34) & ", "
                ' lineend and linejoin are quoted like stat, so they hold bare words and must not
                ' carry their own quotes.
                If lineend <> "" Then strRes = strRes & "lineend=" & Chr(34) & lineend & Chr(34) & ", "
                If linejoin <> "" Then strRes = strRes & "linejoin=" & Chr(34) & linejoin & Chr(34) & ", "
                ' linemitre and arrow are written without quotes, so they must already be valid R
                ' expressions, such as a number or a call.
                If linemitre <> "" Then strRes = strRes & "linemitre=" & linemitre & ", "
                If arrow <> "" Then strRes = strRes & "arrow=" & arrow & ", "
                ' na.rm is always written, as TRUE or FALSE; it is never left out.
                If na_rm = True Then strRes = strRes & "na.rm=TRUE, " Else strRes = strRes & "na.rm=FALSE, "
                ' show_legend is inserted raw: "TRUE" yields show.legend=TRUE, and an empty string
                ' omits the argument.
                If show_legend <> "" Then strRes = strRes & "show.legend=" & show_legend & ", "
                ' Both branches end in ", ", so the string always ends with a separator at this
                ' point.
                If inherit_aes = True Then strRes = strRes & "inherit.aes=TRUE, " Else strRes = strRes & "inherit.aes=FALSE, "
                ' Because of the inherit.aes fragment just above, this check always succeeds and
                ' removes exactly that last separator.
                If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                ' With no data, no mappings, empty extras and default flags, the call ends "...
                ' na.rm=FALSE, inherit.aes=TRUE) + " followed by a carriage return and line feed.
                strRes = strRes & ") + " & vbCrLf

                Return strRes
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one stair-step layer and renders it as a geom_step(...) call. Defaults are an identity
    ''' position, stat "identity", direction "hv", na.rm FALSE and inherit.aes TRUE. Serializable
    ''' covers every field, including parent and the aes object, so their types must be serializable
    ''' as well.
    ''' </summary>
    <Serializable()> Public Class geom_step
        ''' <summary>
        ''' Back-reference set by the constructor; RCode does not read it.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Exposed through IsEnabled; RCode does not consult it, so the generated text is the same
        ''' whether the layer is enabled or not.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        ''' <summary>
        ''' Each instance builds its own ggPosition from "identity", so two layers share a position
        ''' object only if one is assigned through the setter.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' Written as stat="identity" unless cleared to an empty string.
        ''' </summary>
        Private m_stat As String = "identity"
        ''' <summary>
        ''' Written quoted, as direction ="hv" by default; an empty string omits the argument.
        ''' </summary>
        Private m_direction As String = "hv"
        Private m_na_rm As Boolean = False
        ''' <summary>
        ''' Empty by default, which keeps show.legend out of the generated call.
        ''' </summary>
        Private m_show_legend As String = ""
        ''' <summary>
        ''' True by default, so RCode writes inherit.aes=TRUE unless this is cleared.
        ''' </summary>
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' parent is assigned before geom_aes is constructed, so it is already set when the new
        ''' geom_aes receives Me.
        ''' </summary>
        Sub New(ByVal par As Plot)
            parent = par
            ' Goes through the aes setter into m_aes; RCode dereferences aes without a check, so
            ' it must not be set to Nothing later.
            aes = New geom_aes("step", Me)
        End Sub

        ''' <summary>
        ''' Fixed display name; it matches the function name that RCode writes.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "geom_step"
            End Get
        End Property

        ''' <summary>
        ''' WPF pack-style path to an image resource in the Norvetix assembly.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_step.png "
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed help text shown for this layer type.
        ''' </summary>
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Connect observations by stairs."
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(ByVal value As geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return Me.m_stat
            End Get
            Set(ByVal value As String)
                Me.m_stat = value
            End Set
        End Property

        Public Property direction() As String
            Get
                Return Me.m_direction
            End Get
            Set(ByVal value As String)
                Me.m_direction = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Same fragment order as geom_path, with direction taking the place of the line-ending
        ''' arguments.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim strRes As String = ""
                strRes = strRes & "geom_step("

                ' A layer with an empty aes.Data produces no data= argument.
                If aes.Data <> "" Then strRes = strRes & "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties()
                If aesprop <> "" Then
                    strRes = strRes & "aes(" & aesprop
                    ' Removes only a trailing ", " of the mapping text, leaving room for the
                    ' closing ")" and a fresh separator.
                    If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                    strRes = strRes & "), "
                End If
                Dim nonaesprop As String = aes.GetNonAESProperties()
                If nonaesprop <> "" Then strRes = strRes & nonaesprop
                ' The position text sits between the other aesthetic settings and stat, so it must
                ' end in its own separator.
                strRes = strRes & position.RCode()
                If stat <> "" Then strRes = strRes & "stat=" & Chr(34) & stat & Chr(34) & ", "
                ' The field is wrapped in double quotes; with the default "hv" this yields
                ' direction ="hv", and R ignores the space before "=".
                If direction <> "" Then strRes = strRes & "direction =" & Chr(34) & direction & Chr(34) & ", "
                If na_rm = True Then strRes = strRes & "na.rm=TRUE, " Else strRes = strRes & "na.rm=FALSE, "
                If show_legend <> "" Then strRes = strRes & "show.legend=" & show_legend & ", "
                ' Always ends in ", ", so the trim below always removes this separator.
                If inherit_aes = True Then strRes = strRes & "inherit.aes=TRUE, " Else strRes = strRes & "inherit.aes=FALSE, "
                If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                ' Defaults with no mappings give geom_step(<position text>stat="identity",
                ' direction ="hv", na.rm=FALSE, inherit.aes=TRUE) + and a line break.
                strRes = strRes & ") + " & vbCrLf

                Return strRes
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one filled-polygon layer with no layer-specific arguments beyond stat, na.rm,
    ''' show.legend and inherit.aes, and renders it as geom_polygon(...).
    ''' </summary>
    <Serializable()> Public Class geom_polygon
        ''' <summary>
        ''' Set by the constructor and not read in RCode.
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        ''' <summary>
        ''' A fresh identity position per instance; its RCode text is always part of the output.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Sub New(ByVal par As Plot)
            parent = par
            ' Hands "polygon" and this instance to geom_aes, which supplies the data, mapping and
            ' other-property text used in RCode.
            aes = New geom_aes("polygon", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_polygon"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_polygon.png "
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Polygon, a filled path."
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(ByVal value As geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return Me.m_stat
            End Get
            Set(ByVal value As String)
                Me.m_stat = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Emits data, aes(...), other settings, position, stat, then the three flags; no other
        ''' layer-specific arguments are written.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim strRes As String = ""
                strRes = strRes & "geom_polygon("

                If aes.Data <> "" Then strRes = strRes & "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties()
                If aesprop <> "" Then
                    strRes = strRes & "aes(" & aesprop
                    ' Only a trailing ", " is removed; a mapping string without one is closed as
                    ' it stands.
                    If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                    strRes = strRes & "), "
                End If
                Dim nonaesprop As String = aes.GetNonAESProperties()
                If nonaesprop <> "" Then strRes = strRes & nonaesprop
                strRes = strRes & position.RCode()
                ' An empty stat removes the argument entirely rather than writing stat="".
                If stat <> "" Then strRes = strRes & "stat=" & Chr(34) & stat & Chr(34) & ", "
                If na_rm = True Then strRes = strRes & "na.rm=TRUE, " Else strRes = strRes & "na.rm=FALSE, "
                If show_legend <> "" Then strRes = strRes & "show.legend=" & show_legend & ", "
                ' Always adds a trailing separator, which the next line then removes.
                If inherit_aes = True Then strRes = strRes & "inherit.aes=TRUE, " Else strRes = strRes & "inherit.aes=FALSE, "
                If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                ' With "x=a, y=b, " as mappings and nothing else set, the result is
                ' geom_polygon(aes(x=a, y=b), <position text>stat="identity", na.rm=FALSE,
                ' inherit.aes=TRUE) + and a line break.
                strRes = strRes & ") + " & vbCrLf

                Return strRes
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one vertical-interval layer and renders it as geom_linerange(...); it has the same
    ''' settings and output shape as geom_polygon.
    ''' </summary>
    <Serializable()> Public Class geom_linerange
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        ''' <summary>
        ''' Per-instance identity position, written by RCode after the other aesthetic settings.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Sub New(ByVal par As Plot)
            parent = par
            ' "linerange" and this instance go to geom_aes; the constructor sets parent first.
            aes = New geom_aes("linerange", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_linerange"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_linerange.png "
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip() As String
            Get
                Return "An interval represented by a vertical line."
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(ByVal value As geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return Me.m_stat
            End Get
            Set(ByVal value As String)
                Me.m_stat = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Same assembly as the other layers: optional data and aes(...), raw other properties,
        ''' position, quoted stat, then na.rm, show.legend and inherit.aes.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim strRes As String = ""
                strRes = strRes & "geom_linerange("

                ' If aes.Data is empty, no data= argument appears even when DataFinal would have
                ' text.
                If aes.Data <> "" Then strRes = strRes & "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties()
                If aesprop <> "" Then
                    strRes = strRes & "aes(" & aesprop
                    If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                    strRes = strRes & "), "
                End If
                Dim nonaesprop As String = aes.GetNonAESProperties()
                If nonaesprop <> "" Then strRes = strRes & nonaesprop
                ' Always writes the position text, even when it is the default identity position.
                strRes = strRes & position.RCode()
                If stat <> "" Then strRes = strRes & "stat=" & Chr(34) & stat & Chr(34) & ", "
                If na_rm = True Then strRes = strRes & "na.rm=TRUE, " Else strRes = strRes & "na.rm=FALSE, "
                If show_legend <> "" Then strRes = strRes & "show.legend=" & show_legend & ", "
                ' Guarantees a trailing ", ", so the final trim always has one to remove.
                If inherit_aes = True Then strRes = strRes & "inherit.aes=TRUE, " Else strRes = strRes & "inherit.aes=FALSE, "
                If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                ' The " + " suffix means the caller's concatenation of layers reads as one ggplot2
                ' expression.
                strRes = strRes & ") + " & vbCrLf

                Return strRes
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one point-in-interval layer and renders it as geom_pointrange(...), adding a fatten
    ''' argument after stat.
    ''' </summary>
    <Serializable()> Public Class geom_pointrange
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "identity"
        ''' <summary>
        ''' Kept as text and written unquoted, so the default produces fatten=4; an empty string
        ''' omits it.
        ''' </summary>
        Private m_fatten As String = "4"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Sub New(ByVal par As Plot)
            parent = par
            ' Passes "pointrange" and this instance to geom_aes.
            aes = New geom_aes("pointrange", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_pointrange"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_pointrange.png "
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip() As String
            Get
                Return "An interval represented by a vertical line, with a point in the middle."
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(ByVal value As geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return Me.m_stat
            End Get
            Set(ByVal value As String)
                Me.m_stat = value
            End Set
        End Property

        Public Property fatten() As String
            Get
                Return Me.m_fatten
            End Get
            Set(ByVal value As String)
                Me.m_fatten = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Fragment order is data, aes(...), other settings, position, stat, fatten, then the three
        ''' flags.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim strRes As String = ""
                strRes = strRes & "geom_pointrange("
                If aes.Data <> "" Then strRes = strRes & "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties()
                If aesprop <> "" Then
                    strRes = strRes & "aes(" & aesprop
                    If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                    strRes = strRes & "), "
                End If
                Dim nonaesprop As String = aes.GetNonAESProperties()
                If nonaesprop <> "" Then strRes = strRes & nonaesprop
                strRes = strRes & position.RCode()
                If stat <> "" Then strRes = strRes & "stat=" & Chr(34) & stat & Chr(34) & ", "
                ' fatten must hold a valid R numeric expression, because it is inserted without
                ' quotes.
                If fatten <> "" Then strRes = strRes & "fatten=" & fatten & ", "
                If na_rm = True Then strRes = strRes & "na.rm=TRUE, " Else strRes = strRes & "na.rm=FALSE, "
                If show_legend <> "" Then strRes = strRes & "show.legend=" & show_legend & ", "
                If inherit_aes = True Then strRes = strRes & "inherit.aes=TRUE, " Else strRes = strRes & "inherit.aes=FALSE, "
                ' Removes the separator left by the inherit.aes fragment.
                If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                ' Defaults give geom_pointrange(<position text>stat="identity", fatten=4,
                ' na.rm=FALSE, inherit.aes=TRUE) + and a line break.
                strRes = strRes & ") + " & vbCrLf

                Return strRes
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one reference-map polygon layer and renders it as geom_map(...). It stores position
    ''' and stat like the others, but its RCode reads only the aes object, na_rm, show_legend and
    ''' inherit_aes.
    ''' </summary>
    <Serializable()> Public Class geom_map
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        ''' <summary>
        ''' Reachable through the position property; RCode here does not write its text.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' Stored as "identity" but not written by this class's RCode.
        ''' </summary>
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Sub New(ByVal par As Plot)
            parent = par
            ' Passes "map" and this instance to geom_aes.
            aes = New geom_aes("map", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_map"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_map.png "
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Polygons from a reference map."
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(ByVal value As geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return Me.m_stat
            End Get
            Set(ByVal value As String)
                Me.m_stat = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds geom_map(...) from data, aes(...), other settings, na.rm, show.legend and
        ''' inherit.aes, with no position or stat arguments.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim strRes As String = ""
                strRes = strRes & "geom_map("

                If aes.Data <> "" Then strRes = strRes & "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties()
                If aesprop <> "" Then
                    strRes = strRes & "aes(" & aesprop
                    If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                    strRes = strRes & "), "
                End If
                Dim nonaesprop As String = aes.GetNonAESProperties()
                If nonaesprop <> "" Then strRes = strRes & nonaesprop
                ' Because no position text comes before it, na.rm follows the other aesthetic
                ' settings directly.
                If na_rm = True Then strRes = strRes & "na.rm=TRUE, " Else strRes = strRes & "na.rm=FALSE, "
                If show_legend <> "" Then strRes = strRes & "show.legend=" & show_legend & ", "
                If inherit_aes = True Then strRes = strRes & "inherit.aes=TRUE, " Else strRes = strRes & "inherit.aes=FALSE, "
                If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                ' With nothing set beyond the defaults, the output is geom_map(na.rm=FALSE,
                ' inherit.aes=TRUE) + and a line break.
                strRes = strRes & ") + " & vbCrLf

                Return strRes
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one quantile-regression line layer and renders it as geom_quantile(...), with
    ''' line-ending, line-join and mitre-limit arguments after stat.
    ''' </summary>
    <Serializable()> Public Class geom_quantile
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' Differs from the other layers here: the default writes stat="quantile".
        ''' </summary>
        Private m_stat As String = "quantile"
        Private m_aes As geom_aes
        ''' <summary>
        ''' Written quoted, as lineend="butt".
        ''' </summary>
        Private m_lineend As String = "butt"
        ''' <summary>
        ''' Written quoted, as linejoin="round".
        ''' </summary>
        Private m_linejoin As String = "round"
        ''' <summary>
        ''' The Integer literal 1 is converted to the String "1" on assignment, so the default
        ''' output is linemitre=1, unquoted.
        ''' </summary>
        Private m_linemitre As String = 1
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Sub New(ByVal par As Plot)
            parent = par
            ' Passes "quantile" and this instance to geom_aes; parent is already set at that
            ' point.
            aes = New geom_aes("quantile", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_quantile"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_quantile.png "
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Add quantile lines from a quantile regression."
            End Get
        End Property

        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return Me.m_stat
            End Get
            Set(ByVal value As String)
                Me.m_stat = value
            End Set
        End Property

        Public Property aes() As geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(ByVal value As geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Public Property lineend() As String
            Get
                Return Me.m_lineend
            End Get
            Set(ByVal value As String)
                Me.m_lineend = value
            End Set
        End Property

        Public Property linejoin() As String
            Get
                Return Me.m_linejoin
            End Get
            Set(ByVal value As String)
                Me.m_linejoin = value
            End Set
        End Property

        Public Property linemitre() As String
            Get
                Return Me.m_linemitre
            End Get
            Set(ByVal value As String)
                Me.m_linemitre = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Same order as geom_path: data, aes(...), other settings, position, stat, lineend,
        ''' linejoin, linemitre, then the three flags.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim strRes As String = ""
                strRes = strRes & "geom_quantile("

                If aes.Data <> "" Then strRes = strRes & "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties()
                If aesprop <> "" Then
                    strRes = strRes & "aes(" & aesprop
                    If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                    strRes = strRes & "), "
                End If
                Dim nonaesprop As String = aes.GetNonAESProperties()
                If nonaesprop <> "" Then strRes = strRes & nonaesprop
                strRes = strRes & position.RCode()
                If stat <> "" Then strRes = strRes & "stat=" & Chr(34) & stat & Chr(34) & ", "
                ' An empty lineend or linejoin omits that argument; any other value is quoted as
                ' given.
                If lineend <> "" Then strRes = strRes & "lineend=" & Chr(34) & lineend & Chr(34) & ", "
                If linejoin <> "" Then strRes = strRes & "linejoin=" & Chr(34) & linejoin & Chr(34) & ", "
                ' linemitre is unquoted, so a non-numeric value would reach R as a bare
                ' expression.
                If linemitre <> "" Then strRes = strRes & "linemitre=" & linemitre & ", "
                If na_rm = True Then strRes = strRes & "na.rm=TRUE, " Else strRes = strRes & "na.rm=FALSE, "
                If show_legend <> "" Then strRes = strRes & "show.legend=" & show_legend & ", "
                If inherit_aes = True Then strRes = strRes & "inherit.aes=TRUE, " Else strRes = strRes & "inherit.aes=FALSE, "
                If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                ' Defaults give geom_quantile(<position text>stat="quantile", lineend="butt",
                ' linejoin="round", linemitre=1, na.rm=FALSE, inherit.aes=TRUE) + and a line
                ' break.
                strRes = strRes & ") + " & vbCrLf

                Return strRes
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one raster-tile layer and renders it as geom_raster(...), adding hjust, vjust and
    ''' interpolate after stat.
    ''' </summary>
    <Serializable()> Public Class geom_raster
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "identity"
        ''' <summary>
        ''' Text written unquoted as hjust=0.5; the same applies to vjust below.
        ''' </summary>
        Private m_hjust As String = "0.5"
        Private m_vjust As String = "0.5"
        ''' <summary>
        ''' A Boolean, so RCode always writes interpolate=TRUE or interpolate=FALSE.
        ''' </summary>
        Private m_interpolate As Boolean = False
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Sub New(ByVal par As Plot)
            parent = par
            ' Passes "raster" and this instance to geom_aes.
            aes = New geom_aes("raster", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_raster"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_raster.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip() As String
            Get
                Return "High-performance rectangular tiling."
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(ByVal value As geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return Me.m_stat
            End Get
            Set(ByVal value As String)
                Me.m_stat = value
            End Set
        End Property

        Public Property hjust() As String
            Get
                Return Me.m_hjust
            End Get
            Set(ByVal value As String)
                Me.m_hjust = value
            End Set
        End Property

        Public Property vjust() As String
            Get
                Return Me.m_vjust
            End Get
            Set(ByVal value As String)
                Me.m_vjust = value
            End Set
        End Property

        Public Property interpolate() As Boolean
            Get
                Return Me.m_interpolate
            End Get
            Set(ByVal value As Boolean)
                Me.m_interpolate = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Fragment order is data, aes(...), other settings, position, stat, hjust, vjust,
        ''' interpolate, then na.rm, show.legend and inherit.aes.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim strRes As String = ""
                strRes = strRes & "geom_raster("

                If aes.Data <> "" Then strRes = strRes & "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties()
                If aesprop <> "" Then
                    strRes = strRes & "aes(" & aesprop
                    If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                    strRes = strRes & "), "
                End If
                Dim nonaesprop As String = aes.GetNonAESProperties()
                If nonaesprop <> "" Then strRes = strRes & nonaesprop
                strRes = strRes & position.RCode()
                If stat <> "" Then strRes = strRes & "stat=" & Chr(34) & stat & Chr(34) & ", "
                ' hjust and vjust go in raw, so they must be numeric R expressions; an empty value
                ' omits the argument.
                If hjust <> "" Then strRes = strRes & "hjust=" & hjust & ", "
                If vjust <> "" Then strRes = strRes & "vjust=" & vjust & ", "
                ' Unlike hjust and vjust, interpolate is never omitted.
                If interpolate = True Then strRes = strRes & "interpolate=TRUE, " Else strRes = strRes & "interpolate=FALSE, "
                If na_rm = True Then strRes = strRes & "na.rm=TRUE, " Else strRes = strRes & "na.rm=FALSE, "
                If show_legend <> "" Then strRes = strRes & "show.legend=" & show_legend & ", "
                If inherit_aes = True Then strRes = strRes & "inherit.aes=TRUE, " Else strRes = strRes & "inherit.aes=FALSE, "
                If strRes.EndsWith(", ") Then strRes = strRes.Substring(0, strRes.Length - 2)
                ' Defaults give geom_raster(<position text>stat="identity", hjust=0.5, vjust=0.5,
                ' interpolate=FALSE, na.rm=FALSE, inherit.aes=TRUE) + and a line break.
                strRes = strRes & ") + " & vbCrLf

                Return strRes
            End Get
        End Property
    End Class

    <Serializable()> Partial Public Class geom_rect
        ''' <summary>
        ''' Settings for a rectangle layer: parent plot, enabled flag, aes object, identity
        ''' position, stat "identity" and the three flags, with the same defaults as geom_polygon.
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        ''' <summary>
        ''' Each rectangle layer gets its own identity position object.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Sub New(ByVal par As Plot)
            parent = par
            ' Passes "rect" and this instance to geom_aes after parent is set, so the aes property
            ' is non-null once construction ends.
            aes = New geom_aes("rect", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_rect"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_rect.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip() As String
            Get
                Return "2d rectangles."
            End Get
        End Property

        Public Property aes() As geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(ByVal value As geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return Me.m_stat
            End Get
            Set(ByVal value As String)
                Me.m_stat = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to True, like every other layer in this class.
        ''' </summary>
        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

    End Class

End Class
