' Builds the text of R ggplot2 layer calls for several geometry kinds. Each kind is a serializable
' class whose properties hold that layer's settings. A class is constructed with its owning Plot,
' keeps it in parent, and creates its geom_aes helper from a short kind name and itself; field
' initializers have already supplied the defaults by then. The RCode getter holds the only real
' logic: it reads the helper's data and mapping text, then the layer's own properties, and appends
' each as an argument followed by ", ". A final trim drops the last separator and the call is
' closed with ") + " and a line break.
Option Explicit On


Partial Public Class DataClass

#Region "Geometry..."

    Partial Public Class geom_rect

        ''' <summary>
        ''' Assembles the geom_rect call in a fixed order: data, mapping, other aesthetic settings,
        ''' position, stat, na.rm, show.legend, inherit.aes. Every piece is written with a trailing
        ''' ", " so that any piece can be skipped without special cases, and only the last separator
        ''' is removed at the end.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' The string is rebuilt on every read from the current property values, so RCode
                ' reflects the settings at the moment it is read, not at construction.
                Dim str As String = ""
                str = str & "geom_rect("
                ' The test uses aes.Data but the written value is aes.DataFinal, so the two must
                ' agree on emptiness; with no data argument, ggplot2 makes the layer use the
                ' plot's data.
                If Not aes.Data = "" Then
                    str = str & "data=" & aes.DataFinal & ", "
                End If
                ' aes(...) is written without a name; because data= is named, R binds it to the
                ' geom's next formal argument, mapping.
                Dim aesstr As String = aes.GetAESProperties
                If Not aesstr = "" Then
                    str = str & "aes(" & aesstr
                    ' This trim runs on the whole accumulated string, so it removes a separator
                    ' that the mapping text ends with, e.g. "x=a, y=b, " becomes "aes(x=a, y=b),
                    ' ".
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If
                    str = str & "), "
                End If
                ' No separator is added after this text, so the next argument follows directly
                ' after whatever the helper's text ends with.
                Dim nostr As String = aes.GetNonAESProperties
                If Not nostr = "" Then
                    str = str & nostr
                End If
                ' The position text is appended as is, with nothing added before or after it.
                str = str & position.RCode
                ' stat is wrapped in double quotes as an R string, e.g. stat="identity"; an empty
                ' stat drops the argument entirely.
                If Not stat = "" Then
                    str = str & "stat=""" & stat & """, "
                End If
                ' The Boolean flags are always written, even at their defaults, so the call never
                ' depends on the geom's own default for them.
                If na_rm Then
                    str = str & "na.rm=TRUE, "
                Else
                    str = str & "na.rm=FALSE, "
                End If
                ' show.legend is written unquoted, so its value must be R text such as TRUE, FALSE
                ' or NA; an empty value leaves the argument out.
                If Not show_legend = "" Then
                    str = str & "show.legend=" & show_legend & ", "
                End If
                ' inherit.aes is always written as TRUE or FALSE; with FALSE, ggplot2 ignores the
                ' plot-level mapping for this layer.
                If inherit_aes Then
                    str = str & "inherit.aes=TRUE, "
                Else
                    str = str & "inherit.aes=FALSE, "
                End If
                ' Drops the separator left by the last argument, e.g. "geom_rect(na.rm=FALSE,
                ' inherit.aes=TRUE, " becomes "geom_rect(na.rm=FALSE, inherit.aes=TRUE". Because
                ' na.rm and inherit.aes are always written, a separator is always present here.
                If str.EndsWith(", ") Then
                    str = str.Substring(0, str.Length - 2)
                End If
                ' The closing ") + " leaves the R expression open, so another ggplot2 term has to
                ' follow this one when the pieces are joined.
                str = str & ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Serializable marks the class for formatter-based serialization, which walks every field,
    ''' including parent and m_aes, so the objects they reference are serialized with it.
    ''' </summary>
    <Serializable()>
    Public Class geom_tile
        ''' <summary>
        ''' Owning plot, stored by the constructor.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' The aesthetic helper is given the kind name "tile" and a reference back to this layer.
        ''' </summary>
        Sub New(par As Plot)
            parent = par
            aes = New geom_aes("tile", Me)
        End Sub

        ''' <summary>
        ''' Display name; it matches the R function name that RCode writes.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "geom_tile"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                ' A component resource path to the icon shown for this layer; it takes no part in
                ' the generated R code.
                Return "/Norvetix;component/Images/geom_tile.png"
            End Get
        End Property

        ''' <summary>
        ''' Defaults to True; RCode does not read it, so a disabled layer still produces its code
        ''' here.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property

        ''' <summary>
        ''' Help text for display only.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Tile plane with rectangles."
            End Get
        End Property

        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Default position; its own RCode supplies the position argument text.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Written quoted, so the default yields stat="identity"; set it to an empty string to omit
        ''' the argument.
        ''' </summary>
        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' Empty means show.legend is left out of the call; any other text is written unquoted.
        ''' </summary>
        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Default True, matching ggplot2's own default.
        ''' </summary>
        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Produces the geom_tile call with the same argument order and separator handling as
        ''' geom_rect. With empty data, mapping and other aesthetic text, the call ends with
        ''' stat="identity", na.rm=FALSE, inherit.aes=TRUE after the position text.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "geom_tile("
                If Not aes.Data = "" Then
                    str = str & "data=" & aes.DataFinal & ", "
                End If
                Dim aesstr As String = aes.GetAESProperties
                If Not aesstr = "" Then
                    str = str & "aes(" & aesstr
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If
                    str = str & "), "
                End If
                Dim nostr As String = aes.GetNonAESProperties
                If Not nostr = "" Then
                    str = str & nostr
                End If
                str = str & position.RCode
                If Not stat = "" Then
                    str = str & "stat=""" & stat & """, "
                End If
                If na_rm Then
                    str = str & "na.rm=TRUE, "
                Else
                    str = str & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    str = str & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    str = str & "inherit.aes=TRUE, "
                Else
                    str = str & "inherit.aes=FALSE, "
                End If
                ' Removes the last ", " before closing the call.
                If str.EndsWith(", ") Then
                    str = str.Substring(0, str.Length - 2)
                End If
                str = str & ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class geom_rug
        Public parent As Plot

        ''' <summary>
        ''' The aesthetic helper is given the kind name "rug" and this layer as its owner.
        ''' </summary>
        Sub New(par As Plot)
            parent = par
            aes = New geom_aes("rug", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                ' Display name, matching the R function name written by RCode.
                Return "geom_rug"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_rug.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Marginal rug plots."
            End Get
        End Property

        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' The four Side_ flags choose which plot edges get a rug; by default only bottom and left
        ''' are on.
        ''' </summary>
        Private m_Side_T As Boolean = False
        Public Property Side_T As Boolean
            Get
                Return m_Side_T
            End Get
            Set(value As Boolean)
                m_Side_T = value
            End Set
        End Property
        Private m_Side_R As Boolean = False
        Public Property Side_R As Boolean
            Get
                Return m_Side_R
            End Get
            Set(value As Boolean)
                m_Side_R = value
            End Set
        End Property
        Private m_Side_B As Boolean = True
        Public Property Side_B As Boolean
            Get
                Return m_Side_B
            End Get
            Set(value As Boolean)
                m_Side_B = value
            End Set
        End Property
        Private m_Side_L As Boolean = True
        Public Property Side_L As Boolean
            Get
                Return m_Side_L
            End Get
            Set(value As Boolean)
                m_Side_L = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as the other layers, with a sides argument between stat and na.rm.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "geom_rug("
                If Not aes.Data = "" Then
                    str = str & "data=" & aes.DataFinal & ", "
                End If
                Dim aesstr As String = aes.GetAESProperties
                If Not aesstr = "" Then
                    str = str & "aes(" & aesstr
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If
                    str = str & "), "
                End If
                Dim nostr As String = aes.GetNonAESProperties
                If Not nostr = "" Then
                    str = str & nostr
                End If
                str = str & position.RCode
                If Not stat = "" Then
                    str = str & "stat=""" & stat & """, "
                End If
                ' Letters are joined in the fixed order t, r, b, l whatever order the flags were
                ' set in; the defaults give "bl", written as sides="bl", and all four on gives
                ' "trbl".
                Dim sides As String = ""
                If m_Side_T Then sides += "t"
                If m_Side_R Then sides += "r"
                If m_Side_B Then sides += "b"
                If m_Side_L Then sides += "l"
                ' With all four flags off, the sides argument is dropped rather than written as an
                ' empty string, so ggplot2's default for sides applies.
                If Not sides = "" Then
                    str = str & "sides=""" & sides & """, "
                End If
                If na_rm Then
                    str = str & "na.rm=TRUE, "
                Else
                    str = str & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    str = str & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    str = str & "inherit.aes=TRUE, "
                Else
                    str = str & "inherit.aes=FALSE, "
                End If
                ' Removes the last ", " before closing the call.
                If str.EndsWith(", ") Then
                    str = str.Substring(0, str.Length - 2)
                End If
                str = str & ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class geom_smooth
        Public parent As Plot

        ''' <summary>
        ''' The aesthetic helper is given the kind name "smooth" and this layer as its owner.
        ''' </summary>
        Sub New(par As Plot)
            parent = par
            aes = New geom_aes("smooth", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_smooth"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_smooth.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Add a smoothed conditional mean."
            End Get
        End Property

        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to "smooth" rather than "identity", so ggplot2 computes the fitted curve from
        ''' the raw data.
        ''' </summary>
        Private m_stat As String = "smooth"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Empty leaves method out of the call, so ggplot2 picks a smoother itself.
        ''' </summary>
        Private m_method As String = ""
        Public Property method As String
            Get
                Return m_method
            End Get
            Set(value As String)
                m_method = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted, so it has to be valid R formula text; the default gives formula=y ~ x.
        ''' </summary>
        Private m_formula As String = "y ~ x"
        Public Property formula As String
            Get
                Return m_formula
            End Get
            Set(value As String)
                m_formula = value
            End Set
        End Property

        ''' <summary>
        ''' Controls the confidence band around the curve; always written as se=TRUE or se=FALSE.
        ''' </summary>
        Private m_se As Boolean = True
        Public Property se As Boolean
            Get
                Return m_se
            End Get
            Set(value As Boolean)
                m_se = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Adds method, formula and se after stat. With defaults and empty aesthetic text, the call
        ''' ends with stat="smooth", formula=y ~ x, se=TRUE, na.rm=FALSE, inherit.aes=TRUE.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "geom_smooth("
                If Not aes.Data = "" Then
                    str = str & "data=" & aes.DataFinal & ", "
                End If
                Dim aesstr As String = aes.GetAESProperties
                If Not aesstr = "" Then
                    str = str & "aes(" & aesstr
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If
                    str = str & "), "
                End If
                Dim nostr As String = aes.GetNonAESProperties
                If Not nostr = "" Then
                    str = str & nostr
                End If
                str = str & position.RCode
                If Not stat = "" Then
                    str = str & "stat=""" & stat & """, "
                End If
                ' Methods from other packages are namespace-qualified so R finds them without the
                ' package being attached: "gam" becomes method=mgcv::gam and "rlm" becomes
                ' method=MASS::rlm. Any other name, such as lm or loess, is written bare.
                If Not method = "" Then
                    If method = "gam" Then
                        str = str & "method=mgcv::" & method & ", "
                    ElseIf method = "rlm" Then
                        str = str & "method=MASS::" & method & ", "
                    Else
                        str = str & "method=" & method & ", "
                    End If
                End If
                ' The formula goes in without quotes, so a value such as y ~ poly(x, 2) reaches R
                ' as an expression.
                If Not formula = "" Then
                    str = str & "formula=" & formula & ", "
                End If
                If se Then
                    str = str & "se=TRUE, "
                Else
                    str = str & "se=FALSE, "
                End If
                If na_rm Then
                    str = str & "na.rm=TRUE, "
                Else
                    str = str & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    str = str & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    str = str & "inherit.aes=TRUE, "
                Else
                    str = str & "inherit.aes=FALSE, "
                End If
                ' Removes the last ", " before closing the call.
                If str.EndsWith(", ") Then
                    str = str.Substring(0, str.Length - 2)
                End If
                str = str & ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class geom_violin
        Public parent As Plot

        ''' <summary>
        ''' The aesthetic helper is given the kind name "violin" and this layer as its owner.
        ''' </summary>
        Sub New(par As Plot)
            parent = par
            aes = New geom_aes("violin", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_violin"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_violin.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Violin plot."
            End Get
        End Property

        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Violins default to dodge positioning, unlike the identity default of the other layers
        ''' here.
        ''' </summary>
        Private m_position As New ggPosition("dodge")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' ydensity is the density statistic the violin outline is drawn from.
        ''' </summary>
        Private m_stat As String = "ydensity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R text such as c(0.25, 0.5, 0.75); empty omits draw_quantiles.
        ''' </summary>
        Private m_draw_quantiles As String = ""
        Public Property draw_quantiles As String
            Get
                Return m_draw_quantiles
            End Get
            Set(value As String)
                m_draw_quantiles = value
            End Set
        End Property

        ''' <summary>
        ''' Always written as trim=TRUE or trim=FALSE.
        ''' </summary>
        Private m_trim As Boolean = True
        Public Property trim As Boolean
            Get
                Return m_trim
            End Get
            Set(value As Boolean)
                m_trim = value
            End Set
        End Property

        ''' <summary>
        ''' Written quoted, e.g. scale="area"; ggplot2 accepts area, count or width here.
        ''' </summary>
        Private m_scale As String = "area"
        Public Property scale As String
            Get
                Return m_scale
            End Get
            Set(value As String)
                m_scale = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text and written unquoted, so the default produces adjust=1.
        ''' </summary>
        Private m_adjust As String = "1"
        Public Property adjust As String
            Get
                Return m_adjust
            End Get
            Set(value As String)
                m_adjust = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Adds draw_quantiles, trim, scale and adjust after stat; the defaults give trim=TRUE,
        ''' scale="area", adjust=1 and no draw_quantiles.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "geom_violin("
                If Not aes.Data = "" Then
                    str = str & "data=" & aes.DataFinal & ", "
                End If
                Dim aesstr As String = aes.GetAESProperties
                If Not aesstr = "" Then
                    str = str & "aes(" & aesstr
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If
                    str = str & "), "
                End If
                Dim nostr As String = aes.GetNonAESProperties
                If Not nostr = "" Then
                    str = str & nostr
                End If
                str = str & position.RCode
                If Not stat = "" Then
                    str = str & "stat=""" & stat & """, "
                End If
                If Not draw_quantiles = "" Then
                    str = str & "draw_quantiles=" & draw_quantiles & ", "
                End If
                If trim Then
                    str = str & "trim=TRUE, "
                Else
                    str = str & "trim=FALSE, "
                End If
                ' scale is quoted because R expects a keyword string, while adjust is written bare
                ' because it is a number.
                If Not scale = "" Then
                    str = str & "scale=""" & scale & """, "
                End If
                If Not adjust = "" Then
                    str = str & "adjust=" & adjust & ", "
                End If
                If na_rm Then
                    str = str & "na.rm=TRUE, "
                Else
                    str = str & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    str = str & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    str = str & "inherit.aes=TRUE, "
                Else
                    str = str & "inherit.aes=FALSE, "
                End If
                ' Removes the last ", " before closing the call.
                If str.EndsWith(", ") Then
                    str = str.Substring(0, str.Length - 2)
                End If
                str = str & ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class geom_spoke
        Public parent As Plot

        ''' <summary>
        ''' The aesthetic helper is given the kind name "spoke" and this layer as its owner.
        ''' </summary>
        Sub New(par As Plot)
            parent = par
            aes = New geom_aes("spoke", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_spoke"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_spoke.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "A line segment parameterised by location, direction and distance."
            End Get
        End Property

        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the literal R text NULL, so by default the call carries arrow=NULL; an empty
        ''' string drops the argument instead.
        ''' </summary>
        Private m_arrow As String = "NULL"
        Public Property arrow As String
            Get
                Return m_arrow
            End Get
            Set(value As String)
                m_arrow = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as the other layers, with an arrow argument after stat.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "geom_spoke("
                If Not aes.Data = "" Then
                    str = str & "data=" & aes.DataFinal & ", "
                End If
                Dim aesstr As String = aes.GetAESProperties
                If Not aesstr = "" Then
                    str = str & "aes(" & aesstr
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If
                    str = str & "), "
                End If
                Dim nostr As String = aes.GetNonAESProperties
                If Not nostr = "" Then
                    str = str & nostr
                End If
                str = str & position.RCode
                If Not stat = "" Then
                    str = str & "stat=""" & stat & """, "
                End If
                ' arrow is written unquoted, so it can hold an R call such as grid's arrow(...).
                If Not arrow = "" Then
                    str = str & "arrow=" & arrow & ", "
                End If
                If na_rm Then
                    str = str & "na.rm=TRUE, "
                Else
                    str = str & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    str = str & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    str = str & "inherit.aes=TRUE, "
                Else
                    str = str & "inherit.aes=FALSE, "
                End If
                ' Removes the last ", " before closing the call.
                If str.EndsWith(", ") Then
                    str = str.Substring(0, str.Length - 2)
                End If
                str = str & ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class geom_text_repel
        Public parent As Plot

        Sub New(par As Plot)
            parent = par
            ' The aesthetic helper is given the kind name "text_repel" and this layer as its
            ' owner.
            aes = New geom_aes("text_repel", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_text_repel"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_text_repel.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "geom_text_repel adds text directly to the plot. The text labels repel away from each other and away from the data points."
            End Get
        End Property

        Private m_aes As geom_aes
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Private m_position As New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' When True, the emitted parse=TRUE makes the label text be parsed as R expressions.
        ''' </summary>
        Private m_parse As Boolean = False
        Public Property parse As Boolean
            Get
                Return m_parse
            End Get
            Set(value As Boolean)
                m_parse = value
            End Set
        End Property

        ''' <summary>
        ''' The padding values are R expressions built with grid's unit(); the doubled quotes in the
        ''' literal become single quotes, giving unit(0.25, "lines").
        ''' </summary>
        Private m_box_padding As String = "unit(0.25, ""lines"")"
        Public Property box_padding As String
            Get
                Return m_box_padding
            End Get
            Set(value As String)
                m_box_padding = value
            End Set
        End Property
        ''' <summary>
        ''' The default unit(1e-06, "lines") is written into the call as given.
        ''' </summary>
        Private m_point_padding As String = "unit(1e-06, ""lines"")"
        Public Property point_padding As String
            Get
                Return m_point_padding
            End Get
            Set(value As String)
                m_point_padding = value
            End Set
        End Property
        ''' <summary>
        ''' Empty segment_colour and segment_alpha leave those arguments out; other values are
        ''' written unquoted, so a colour name needs its own quotes in the value.
        ''' </summary>
        Private m_segment_colour As String = ""
        Public Property segment_colour As String
            Get
                Return m_segment_colour
            End Get
            Set(value As String)
                m_segment_colour = value
            End Set
        End Property
        ''' <summary>
        ''' The default gives segment.size=0.5.
        ''' </summary>
        Private m_segment_size As String = "0.5"
        Public Property segment_size As String
            Get
                Return m_segment_size
            End Get
            Set(value As String)
                m_segment_size = value
            End Set
        End Property
        Private m_segment_alpha As String = ""
        Public Property segment_alpha As String
            Get
                Return m_segment_alpha
            End Get
            Set(value As String)
                m_segment_alpha = value
            End Set
        End Property
        ''' <summary>
        ''' The default text starts with a space, which is carried into the call as
        ''' min.segment.length= unit(0.5, "lines"); R ignores the space.
        ''' </summary>
        Private m_min_segment_length As String = " unit(0.5, ""lines"")"
        Public Property min_segment_length As String
            Get
                Return m_min_segment_length
            End Get
            Set(value As String)
                m_min_segment_length = value
            End Set
        End Property
        ''' <summary>
        ''' Empty by default, so no arrow argument is written unless one is set.
        ''' </summary>
        Private m_arrow As String = ""
        Public Property arrow As String
            Get
                Return m_arrow
            End Get
            Set(value As String)
                m_arrow = value
            End Set
        End Property

        ''' <summary>
        ''' The integer literal is converted to the string "1" on assignment; in the same way
        ''' max_iter, nudge_x and nudge_y start as "2000", "0" and "0".
        ''' </summary>
        Private m_force As String = 1
        Public Property force As String
            Get
                Return m_force
            End Get
            Set(value As String)
                m_force = value
            End Set
        End Property
        Private m_max_iter As String = 2000
        Public Property max_iter As String
            Get
                Return m_max_iter
            End Get
            Set(value As String)
                m_max_iter = value
            End Set
        End Property
        ''' <summary>
        ''' The nudges are kept as text, so they can carry any R expression, not only a number.
        ''' </summary>
        Private m_nudge_x As String = 0
        Public Property nudge_x As String
            Get
                Return m_nudge_x
            End Get
            Set(value As String)
                m_nudge_x = value
            End Set
        End Property
        Private m_nudge_y As String = 0
        Public Property nudge_y As String
            Get
                Return m_nudge_y
            End Get
            Set(value As String)
                m_nudge_y = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the longest call here: after stat come parse and the repel settings in a fixed
        ''' order, then the three common flags.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                ' The ggrepel:: prefix makes the call resolve without the package being attached.
                str = str & "ggrepel::geom_text_repel("
                If Not aes.Data = "" Then
                    str = str & "data=" & aes.DataFinal & ", "
                End If
                Dim aesstr As String = aes.GetAESProperties
                If Not aesstr = "" Then
                    str = str & "aes(" & aesstr
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If
                    str = str & "), "
                End If
                Dim nostr As String = aes.GetNonAESProperties
                If Not nostr = "" Then
                    str = str & nostr
                End If
                If Not stat = "" Then
                    str = str & "stat=""" & stat & """, "
                End If
                If parse Then
                    str = str & "parse=TRUE, "
                Else
                    str = str & "parse=FALSE, "
                End If
                ' Each repel setting is dropped only when its text is empty, so clearing a
                ' property is the way to fall back to the ggrepel default.
                If Not box_padding = "" Then
                    str = str & "box.padding=" & box_padding & ", "
                End If
                If Not point_padding = "" Then
                    str = str & "point.padding=" & point_padding & ", "
                End If
                If Not segment_colour = "" Then
                    str = str & "segment.colour=" & segment_colour & ", "
                End If
                If Not segment_size = "" Then
                    str = str & "segment.size=" & segment_size & ", "
                End If
                If Not segment_alpha = "" Then
                    str = str & "segment.alpha=" & segment_alpha & ", "
                End If
                If Not min_segment_length = "" Then
                    str = str & "min.segment.length=" & min_segment_length & ", "
                End If
                If Not arrow = "" Then
                    str = str & "arrow=" & arrow & ", "
                End If
                ' force, max_iter and the nudges are non-empty by default, so they are always
                ' written unless cleared, e.g. force=1, max.iter=2000, nudge_x=0, nudge_y=0.
                If Not force = "" Then
                    str = str & "force=" & force & ", "
                End If
                If Not max_iter = "" Then
                    str = str & "max.iter=" & max_iter & ", "
                End If
                If Not nudge_x = "" Then
                    str = str & "nudge_x=" & nudge_x & ", "
                End If
                If Not nudge_y = "" Then
                    str = str & "nudge_y=" & nudge_y & ", "
                End If
                If na_rm Then
                    str = str & "na.rm=TRUE, "
                Else
                    str = str & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    str = str & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    str = str & "inherit.aes=TRUE, "
                Else
                    str = str & "inherit.aes=FALSE, "
                End If
                ' Removes the last ", " before closing the call.
                If str.EndsWith(", ") Then
                    str = str.Substring(0, str.Length - 2)
                End If
                str = str & ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    <Serializable()>
    Partial Public Class geom_label_repel
        ''' <summary>
        ''' Owning plot, as in the other layer classes.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Backing field for the layer's aesthetic helper.
        ''' </summary>
        Private m_aes As geom_aes

    End Class

#End Region

    
End Class
