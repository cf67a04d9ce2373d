' Builds fragments of R plotting code from option objects, each exposing a read-only RCode
' property that assembles a call from its string and Boolean properties. Top-level pieces
' (expand_limits, guides and the colour, fill and alpha cyclical scales) end with " + " and a line
' break, so consecutive fragments read as one chained ggplot2 expression. guide_legend,
' guide_colourbar and guide_none instead return a bare call with no trailing " + ", because a
' guides object places one of them inside its own guides(...) call as the value for a named
' aesthetic. The guide and scale classes also expose Text, Image, ToolTip and IsEnabled for
' display, plus a parent Plot reference.
Partial Public Class DataClass

    Partial Public Class expand_limits

        ''' <summary>
        ''' Stored and emitted without quotes, so it must hold a ready R expression; a colour name
        ''' therefore needs its own quotes, such as "red" typed with quote marks.
        ''' </summary>
        Public Property fill As String
            Get
                Return m_fill
            End Get
            Set(value As String)
                m_fill = value
            End Set
        End Property
        Public Property size As String
            Get
                Return m_size
            End Get
            Set(value As String)
                m_size = value
            End Set
        End Property
        Public Property stroke As String
            Get
                Return m_stroke
            End Get
            Set(value As String)
                m_stroke = value
            End Set
        End Property
        ''' <summary>
        ''' Each non-empty value among x, y, alpha, colour, fill, size and stroke is appended as
        ''' name=value with a ", " after it, and the last separator is then removed. For example,
        ''' x="c(0,10)" and fill="" give "expand_limits(x=c(0,10)) + " followed by a line break.
        ''' With every value empty, the result is "expand_limits() + ".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim r As String = ""

                r += "expand_limits("
                If x <> "" Then r += "x=" & x & ", "
                If y <> "" Then r += "y=" & y & ", "
                If alpha <> "" Then r += "alpha=" & alpha & ", "
                If colour <> "" Then r += "colour=" & colour & ", "
                If fill <> "" Then r += "fill=" & fill & ", "
                If size <> "" Then r += "size=" & size & ", "
                If stroke <> "" Then r += "stroke=" & stroke & ", "
                ' Only the final separator is cut. An empty argument list ends in "(", so it is
                ' left unchanged.
                If r.EndsWith(", ") Then r = r.Substring(0, r.Length - 2)
                ' The trailing " + " and line break let the next layer's fragment follow directly
                ' in the same chained expression.
                r += ") + " & vbCrLf

                Return r
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps one guide object for one aesthetic. Its RCode is the top-level layer that carries a
    ''' guide_legend, guide_colourbar or guide_none call into the plot.
    ''' </summary>
    <Serializable()> _
    Public Class guides
        'place holder scale
        Public parent As Plot


        ''' <summary>
        ''' Display name for the item; RCode does not use it.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "guides"
            End Get
        End Property
        ''' <summary>
        ''' Pack URI to an image resource compiled into the Norvetix assembly. All guide classes
        ''' share this icon.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/guides.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Set guides For Each scale."
            End Get
        End Property

        ''' <summary>
        ''' The aesthetic name, such as colour or fill, is written unquoted as the argument name
        ''' before the guide call. It must be non-empty for the guide to be emitted at all.
        ''' </summary>
        Public Property AES As String = ""
        ''' <summary>
        ''' RCode does not read this value.
        ''' </summary>
        Public Property guide_Mode As String = ""
        Public Property guide_obj = Nothing

        '##########PLACE HOLDER
        Public ReadOnly Property RCode As String
            Get
                Dim r As String = ""
                r += "guides("

                ' guide_obj is an untyped field, so RCode is resolved at run time. Any guide class
                ' here works (guide_legend, guide_colourbar, guide_none). With no AES or no guide
                ' the call stays empty, "guides() + ". For example, AES="colour" with a guide_none
                ' gives "guides(colour="none") + ".
                If AES <> "" AndAlso guide_obj IsNot Nothing Then r = r + AES + "=" & guide_obj.RCode
                ' The closing text is added even when no argument was written, so the fragment
                ' always stays a complete call.
                r += ") + " & vbCrLf

                Return r
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class guide_legend
        'place holder scale
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "guide_legend"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/guides.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Legend guide."
            End Get
        End Property

        ''' <summary>
        ''' Emitted inside double quotes, so the caller supplies plain text rather than an R string
        ''' literal.
        ''' </summary>
        Public Property title As String = ""
        Public Property title_position As String = ""
        ''' <summary>
        ''' Written through its own RCode only when its IsDefined reports that something was set;
        ''' otherwise the argument is left out.
        ''' </summary>
        Public Property title_theme As New ggText
        Public Property title_hjust As String = ""
        Public Property title_vjust As String = ""
        ''' <summary>
        ''' A Boolean rather than a string, so it has no "unset" state and always produces either
        ''' label=TRUE or label=FALSE.
        ''' </summary>
        Public Property label As Boolean = True
        Public Property label_position As String = ""
        Public Property label_theme As New ggText
        Public Property label_hjust As String = ""
        Public Property label_vjust As String = ""
        Public Property keywidth As String = ""
        Public Property keyheight As String = ""
        Public Property direction As String = ""
        ''' <summary>
        ''' The default already includes its quote marks and is emitted verbatim, giving
        ''' default.unit="line". Clearing it to "" drops the argument.
        ''' </summary>
        Public Property default_unit As String = """line"""
        ''' <summary>
        ''' Emitted verbatim as an R expression. It defaults to list(), so override.aes=list()
        ''' appears unless the value is cleared.
        ''' </summary>
        Public Property override_aes As String = "list()"
        Public Property nrow As String = ""
        Public Property ncol As String = ""
        Public Property byrow As Boolean = False
        Public Property reverse As Boolean = False
        ''' <summary>
        ''' Passed through unquoted, so it should hold an R number.
        ''' </summary>
        Public Property order As String = ""

        ''' <summary>
        ''' Returns a bare call with no " + " because guides places it after "aes=". Quoted
        ''' arguments (title, positions, direction) get double quotes added here, while
        ''' justifications, key sizes, nrow, ncol and order are inserted exactly as typed.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim r As String = ""
                r += "guide_legend("
                If title <> "" Then r += "title=" & """" & title & """" & ", "
                If title_position <> "" Then r += "title.position=" & """" & title_position & """" & ", "
                If title_theme.IsDefined Then r += "title.theme=" & title_theme.RCode & ", "
                If title_hjust <> "" Then r += "title.hjust=" & title_hjust & ", "
                If title_vjust <> "" Then r += "title.vjust=" & title_vjust & ", "
                ' label, byrow and reverse are always written. The argument list is therefore
                ' never empty, and the trailing ", " is always trimmed. With all defaults this
                ' gives "guide_legend(label=TRUE, default.unit="line", override.aes=list(),
                ' byrow=FALSE, reverse=FALSE)".
                If label = True Then r += "label=TRUE, " Else r += "label=FALSE, "
                If label_position <> "" Then r += "label.position=" & """" & label_position & """" & ", "
                If label_theme.IsDefined Then r += "label.theme=" & label_theme.RCode & ", "
                If label_hjust <> "" Then r += "label.hjust=" & label_hjust & ", "
                If label_vjust <> "" Then r += "label.vjust=" & label_vjust & ", "
                If keywidth <> "" Then r += "keywidth=" & keywidth & ", "
                If keyheight <> "" Then r += "keyheight=" & keyheight & ", "
                If direction <> "" Then r += "direction=" & """" & direction & """" & ", "
                If default_unit <> "" Then r += "default.unit=" & default_unit & ", "
                If override_aes <> "" Then r += "override.aes=" & override_aes & ", "
                If nrow <> "" Then r += "nrow=" & nrow & ", "
                If ncol <> "" Then r += "ncol=" & ncol & ", "
                If byrow = True Then r += "byrow=TRUE, " Else r += "byrow=FALSE, "
                If reverse = True Then r += "reverse=TRUE, " Else r += "reverse=FALSE, "
                If order <> "" Then r += "order=" & order & ", "

                If r.EndsWith(", ") Then r = r.Substring(0, r.Length - 2)
                ' The missing " + " is deliberate, since this text ends up inside guides(...).
                r += ")"
                Return r
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class guide_colourbar
        'place holder scale
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "guide_colourbar"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/guides.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Continuous colour bar guide."
            End Get
        End Property

        Public Property title As String = ""
        Public Property title_position As String = ""
        Public Property title_theme As New ggText
        Public Property title_hjust As String = ""
        Public Property title_vjust As String = ""
        Public Property label As Boolean = True
        Public Property label_position As String = ""
        Public Property label_theme As New ggText
        Public Property label_hjust As String = ""
        Public Property label_vjust As String = ""
        Public Property barwidth As String = ""
        Public Property barheight As String = ""
        ''' <summary>
        ''' Starts at "20", so nbin=20 is always written unless the value is cleared to "".
        ''' </summary>
        Public Property nbin As String = "20"
        ''' <summary>
        ''' Like ticks, draw_ulim and draw_llim, this Boolean is always written as TRUE or FALSE.
        ''' </summary>
        Public Property raster As Boolean = True
        Public Property ticks As Boolean = True
        Public Property draw_ulim As Boolean = True
        Public Property draw_llim As Boolean = True
        Public Property direction As String = ""
        Public Property default_unit As String = """line"""
        Public Property reverse As Boolean = False
        Public Property order As String = ""

        ''' <summary>
        ''' Follows the same scheme as guide_legend. Because of its Boolean and preset defaults, an
        ''' untouched object yields guide_colourbar(label=TRUE, nbin=20, raster=TRUE, ticks=TRUE,
        ''' draw.ulim=TRUE, draw.llim=TRUE, default.unit="line", reverse=FALSE). Like the legend, it
        ''' returns a bare call for use inside guides.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim r As String = ""
                r += "guide_colourbar("
                If title <> "" Then r += "title=" & """" & title & """" & ", "
                If title_position <> "" Then r += "title.position=" & """" & title_position & """" & ", "
                If title_theme.IsDefined Then r += "title.theme=" & title_theme.RCode & ", "
                If title_hjust <> "" Then r += "title.hjust=" & title_hjust & ", "
                If title_vjust <> "" Then r += "title.vjust=" & title_vjust & ", "
                If label = True Then r += "label=TRUE, " Else r += "label=FALSE, "
                If label_position <> "" Then r += "label.position=" & """" & label_position & """" & ", "
                If label_theme.IsDefined Then r += "label.theme=" & label_theme.RCode & ", "
                If label_hjust <> "" Then r += "label.hjust=" & label_hjust & ", "
                If label_vjust <> "" Then r += "label.vjust=" & label_vjust & ", "
                If barwidth <> "" Then r += "barwidth=" & barwidth & ", "
                If barheight <> "" Then r += "barheight=" & barheight & ", "
                If nbin <> "" Then r += "nbin=" & nbin & ", "
                If raster = True Then r += "raster=TRUE, " Else r += "raster=FALSE, "
                If ticks = True Then r += "ticks=TRUE, " Else r += "ticks=FALSE, "
                If draw_ulim = True Then r += "draw.ulim=TRUE, " Else r += "draw.ulim=FALSE, "
                If draw_llim = True Then r += "draw.llim=TRUE, " Else r += "draw.llim=FALSE, "
                If direction <> "" Then r += "direction=" & """" & direction & """" & ", "
                If default_unit <> "" Then r += "default.unit=" & default_unit & ", "
                If reverse = True Then r += "reverse=TRUE, " Else r += "reverse=FALSE, "
                If order <> "" Then r += "order=" & order & ", "

                ' Because label and reverse are always appended, a trailing separator is always
                ' present here and always trimmed.
                If r.EndsWith(", ") Then r = r.Substring(0, r.Length - 2)
                r += ")"

                Return r
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class guide_none
        'place holder scale
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "guide_none"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/guides.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "No guide."
            End Get
        End Property
        Public ReadOnly Property RCode As String
            Get
                ' Returns the R string literal "none" with its quotes, so guides emits aes="none"
                ' rather than a function call.
                Return """none"""
            End Get
        End Property

    End Class

    <Serializable()> _
    Public Class scale_colour_cyclical
        'discrete
        'scale_colour_discrete(...,
        '  values = NULL,
        'na.value = "grey50",
        '  name = waiver(),
        '  breaks = waiver(),
        '  labels = waiver(),
        '  limits = NULL)

        'scale_color_cyclical(values, na.value = "#7F7F7F",
        '  name = waiver(), breaks = waiver(), labels = waiver(),
        '  limits = NULL, expand = waiver())

        'scale_color_hermite(n, ...)

        'scale_fill_cyclical(values, na.value = "#7F7F7F",
        '  name = waiver(), breaks = waiver(), labels = waiver(),
        '  limits = NULL, expand = waiver())

        'scale_fill_hermite(n, ...)

        'scale_alpha_cyclical(values, na.value = "#FF", name = waiver(),
        '  breaks = waiver(), labels = waiver(), limits = NULL, expand = waiver())

        'scale_alpha_hermite(n, ...)

        'Common arguments

        'na.value    - Missing values will be replaced with this value.
        'name    - The name of the scale.
        'breaks    - Either a vector of values to draw breaks for, or a function that takes the limits as input and returns breaks as output (e.g. a function returned by 'scales::extended_breaks()'). Also accepts 'NULL' (no breaks or guide) and 'waiver()' (the default, automatically determines the breaks based on the values present in the plot).
        'labels    - Either a character vector of labels for the breaks, 'NULL' for no labels, or 'waiver()' for the default labels (computed by the transformation object).
        'limits    - One of:
        '          - 'NULL' to use the default scale range.
        '           - A character vector to define the possible range.
        '            - A function that accepts the existing (automatic) limits and returns new limits. Also accepts 'NULL' which indicates that the default scale range should be used.
        'expand    - Not supported. Included for compatibility with 'ggplot2'.
        'Arguments

        'values    - A set of values that the variable is expected to take.
        'n    - The number of distinct colours or gradients to produce. Defaults to a reasonable number for the scale.

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_cyclical"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Discrete scale that cycles between values."
            End Get
        End Property

        ''' <summary>
        ''' Inserted unquoted, so it must be a complete R vector expression, for example
        ''' c("red","blue").
        ''' </summary>
        Public Property values As String = ""
        ''' <summary>
        ''' Also emitted verbatim. A colour such as grey50 needs its own quotes to become a string
        ''' in R.
        ''' </summary>
        Public Property na_value As String = ""
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property labels As String = ""
        Public Property limits As String = ""
        Public Property expand As String = ""

        ''' <summary>
        ''' The call is qualified with the ggridges:: prefix, so the package does not need to be
        ''' attached. Only name gets quotes added. For example, values=c("red","blue") and
        ''' name=Group produce ggridges::scale_colour_cyclical(values=c("red","blue"), name="Group")
        ''' + followed by a line break. An object with nothing set gives
        ''' ggridges::scale_colour_cyclical() + .
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim r As String = ""
                r += "ggridges::scale_colour_cyclical("
                If values <> "" Then r += "values=" & values & ", "
                If na_value <> "" Then r += "na.value=" & na_value & ", "
                ' The scale title is wrapped in double quotes, unlike every other argument here.
                If name <> "" Then r += "name=" & """" & name & """" & ", "
                If breaks <> "" Then r += "breaks=" & breaks & ", "
                If labels <> "" Then r += "labels=" & labels & ", "
                If limits <> "" Then r += "limits=" & limits & ", "
                If expand <> "" Then r += "expand=" & expand & ", "

                ' Removes only the separator after the last argument that was written. When
                ' nothing was written, the text ends in "(" and stays as it is.
                If r.EndsWith(", ") Then r = r.Substring(0, r.Length - 2)
                r += ") + " & vbCrLf

                Return r
            End Get
        End Property
    End Class


    <Serializable()> _
    Public Class scale_fill_cyclical
        'discrete

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_cyclical"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Discrete scale that cycles between values."
            End Get
        End Property

        Public Property values As String = ""
        Public Property na_value As String = ""
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property labels As String = ""
        Public Property limits As String = ""
        Public Property expand As String = ""

        ''' <summary>
        ''' Same construction as the colour version, but it emits ggridges::scale_fill_cyclical.
        ''' values, na_value, breaks, labels, limits and expand are inserted as raw R code, and only
        ''' name is quoted.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim r As String = ""
                r += "ggridges::scale_fill_cyclical("
                If values <> "" Then r += "values=" & values & ", "
                If na_value <> "" Then r += "na.value=" & na_value & ", "
                If name <> "" Then r += "name=" & """" & name & """" & ", "
                If breaks <> "" Then r += "breaks=" & breaks & ", "
                If labels <> "" Then r += "labels=" & labels & ", "
                If limits <> "" Then r += "limits=" & limits & ", "
                If expand <> "" Then r += "expand=" & expand & ", "

                If r.EndsWith(", ") Then r = r.Substring(0, r.Length - 2)
                ' The trailing " + " and line break chain this scale onto whatever fragment
                ' follows.
                r += ") + " & vbCrLf

                Return r
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class scale_alpha_cyclical
        'discrete

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_alpha_cyclical"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_alpha.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Discrete scale that cycles between values."
            End Get
        End Property

        Public Property values As String = ""
        Public Property na_value As String = ""
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property labels As String = ""
        Public Property limits As String = ""
        Public Property expand As String = ""

        ''' <summary>
        ''' Same construction as the colour and fill versions, emitting
        ''' ggridges::scale_alpha_cyclical. Here values would normally be an R vector of alpha
        ''' levels, supplied as raw code.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim r As String = ""
                r += "ggridges::scale_alpha_cyclical("
                If values <> "" Then r += "values=" & values & ", "
                If na_value <> "" Then r += "na.value=" & na_value & ", "
                If name <> "" Then r += "name=" & """" & name & """" & ", "
                If breaks <> "" Then r += "breaks=" & breaks & ", "
                If labels <> "" Then r += "labels=" & labels & ", "
                If limits <> "" Then r += "limits=" & limits & ", "
                If expand <> "" Then r += "expand=" & expand & ", "

                If r.EndsWith(", ") Then r = r.Substring(0, r.Length - 2)
                r += ") + " & vbCrLf

                Return r
            End Get
        End Property
    End Class

    <Serializable()> _
    Partial Public Class scale_linetype_cyclical
        'discrete

        Public parent As Plot

        ''' <summary>
        ''' Display name shown for this scale item.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_linetype_cyclical"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_linetype.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Discrete scale that cycles between values."
            End Get
        End Property

        ''' <summary>
        ''' These properties use the same names and empty-string defaults as the other cyclical
        ''' scales, where an empty string means the argument is left out.
        ''' </summary>
        Public Property values As String = ""
        Public Property na_value As String = ""
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property labels As String = ""
        Public Property limits As String = ""
        Public Property expand As String = ""

    End Class

End Class
