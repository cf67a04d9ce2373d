Partial Public Class DataClass

    Partial Public Class theme_igray

        ''' <summary>
        ''' Builds the ggthemes call from the current settings. An empty string leaves that argument
        ''' out so the R default applies. Nothing counts as empty too, because VB compares it equal
        ''' to "".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' c collects the R call by plain concatenation. Each argument that is present adds
                ' itself followed by ", ", so any combination of settings can be appended without
                ' tracking which argument came first.
                Dim c As String = ""
                c = c & "ggthemes::theme_igray("
                ' base_size goes in unquoted and unchecked, so it must already be valid R numeric
                ' text such as 12.
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                ' base_family gets R double quotes here, so the property holds the bare family
                ' name. With base_size 12 and base_family serif the output is
                ' ggthemes::theme_igray(base_size=12, base_family="serif") followed by " + " and a
                ' line break.
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' Every argument is written with a trailing ", ", so the last separator is trimmed
                ' here, before the closing parenthesis is added. When every setting is empty
                ' nothing is trimmed, and the result is ggthemes::theme_igray().
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                ' The fragment ends with " + " and a line break, so it can never be the last term
                ' of an R expression; another term must follow it.
                c = c & ") + " & vbNewLine

                ' The string is rebuilt from the current property values on every read and nothing
                ' is cached, so a changed setting shows up the next time RCode is read.
                Return c
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Holds the settings for one ggthemes::theme_map call and turns them into an R fragment
    ''' through RCode. Text, Image and ToolTip return fixed strings, and IsEnabled is a stored flag.
    ''' The two font settings are plain text that RCode writes only when non-empty.
    ''' </summary>
    <Serializable()> _
    Public Class theme_map

        ''' <summary>
        ''' This field is serialized along with the object because it is not marked NonSerialized,
        ''' so Plot must itself be serializable for this class to serialize.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Text returns the same function name that RCode writes after the ggthemes:: prefix.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "theme_map"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                ' Resource path into the Norvetix assembly; every theme class returns this same
                ' icon.
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        ''' <summary>
        ''' IsEnabled starts as True and is not read by RCode, so disabling an entry does not change
        ''' the code it produces.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Clean theme for maps"
            End Get
        End Property

        ''' <summary>
        ''' The default "9" is written out as base_size=9 unless the user clears it.
        ''' </summary>
        Private m_base_size As String = "9"
        ''' <summary>
        ''' The setter stores any text without validation. RCode writes it unquoted, so a value such
        ''' as 9.5 reaches R as a number, while a word would be read as an R variable name.
        ''' </summary>
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        ''' <summary>
        ''' base_family defaults to empty, so theme_map leaves the font family to the R default
        ''' unless one is entered.
        ''' </summary>
        Private m_base_family As String = ""
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property


        ''' <summary>
        ''' With the defaults, base_size is 9 and base_family is empty, so only one argument is
        ''' written. The result is ggthemes::theme_map(base_size=9) followed by " + " and a line
        ''' break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                ' The ggthemes:: prefix lets the call resolve even when ggthemes is installed but
                ' not attached.
                c = c & "ggthemes::theme_map("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' Substring(0, Length - 2) drops exactly the two characters of the last separator.
                ' "ggthemes::theme_map(base_size=9, " becomes "ggthemes::theme_map(base_size=9"
                ' before the closing parenthesis is added.
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the settings for one ggthemes::theme_pander call. Font size and family are optional
    ''' text. Five Boolean switches are always written as TRUE or FALSE. Several text options are
    ''' pasted verbatim as complete R literals. RCode joins them all, in a fixed order, into one
    ''' fragment.
    ''' </summary>
    <Serializable()> _
    Public Class theme_pander

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_pander"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "A ggplot theme originated from the pander package"
            End Get
        End Property

        ''' <summary>
        ''' base_size defaults to 12 and is written unquoted as base_size=12.
        ''' </summary>
        Private m_base_size As String = "12"
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        ''' <summary>
        ''' The default sans is stored without quotes because RCode adds them. The colour, line and
        ''' position settings below are different: their defaults carry their own quotes.
        ''' </summary>
        Private m_base_family As String = "sans"
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property

        ''' <summary>
        ''' nomargin defaults to True. RCode writes it in both states, so clearing the box gives
        ''' nomargin=FALSE instead of omitting the argument.
        ''' </summary>
        Private m_nomargin As Boolean = True
        Public Property nomargin() As Boolean
            Get
                Return m_nomargin
            End Get
            Set(ByVal value As Boolean)
                m_nomargin = value
            End Set
        End Property

        ''' <summary>
        ''' Clearing fc to an empty string drops the fc argument so the R default applies. The
        ''' Boolean options, by contrast, can never be left out.
        ''' </summary>
        Private m_fc As String = """black"""
        Public Property fc() As String
            Get
                Return m_fc
            End Get
            Set(ByVal value As String)
                m_fc = value
            End Set
        End Property

        ''' <summary>
        ''' gM_ and gm both default to True, so the default output contains gM=TRUE and gm=TRUE.
        ''' </summary>
        Private m_gM_ As Boolean = True
        Public Property gM_() As Boolean
            Get
                Return m_gM_
            End Get
            Set(ByVal value As Boolean)
                m_gM_ = value
            End Set
        End Property

        Private m_gm As Boolean = True
        Public Property gm() As Boolean
            Get
                Return m_gm
            End Get
            Set(ByVal value As Boolean)
                m_gm = value
            End Set
        End Property


        ''' <summary>
        ''' The stored value already includes its R quotes, so the default is written as gc="grey".
        ''' </summary>
        Private m_gc As String = """grey"""
        Public Property gc() As String
            Get
                Return m_gc
            End Get
            Set(ByVal value As String)
                m_gc = value
            End Set
        End Property

        Private m_gl As String = """dashed"""
        Public Property gl() As String
            Get
                Return m_gl
            End Get
            Set(ByVal value As String)
                m_gl = value
            End Set
        End Property

        ''' <summary>
        ''' boxes defaults to False, and the default output carries boxes=FALSE rather than omitting
        ''' the argument.
        ''' </summary>
        Private m_boxes As Boolean = False
        Public Property boxes() As Boolean
            Get
                Return m_boxes
            End Get
            Set(ByVal value As Boolean)
                m_boxes = value
            End Set
        End Property

        Private m_bc As String = """white"""
        Public Property bc() As String
            Get
                Return m_bc
            End Get
            Set(ByVal value As String)
                m_bc = value
            End Set
        End Property

        ''' <summary>
        ''' The default keeps its quotes and is written as pc="transparent". An empty string removes
        ''' the argument altogether.
        ''' </summary>
        Private m_pc As String = """transparent"""
        Public Property pc() As String
            Get
                Return m_pc
            End Get
            Set(ByVal value As String)
                m_pc = value
            End Set
        End Property


        Private m_lp As String = """right"""
        Public Property lp() As String
            Get
                Return m_lp
            End Get
            Set(ByVal value As String)
                m_lp = value
            End Set
        End Property

        ''' <summary>
        ''' axis is numeric text written without quotes, so the default "1" becomes axis=1 in the
        ''' call.
        ''' </summary>
        Private m_axis As String = "1"
        Public Property axis() As String
            Get
                Return m_axis
            End Get
            Set(ByVal value As String)
                m_axis = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "ggthemes::theme_pander("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                ' base_family gets its quotes here, so the property must hold the bare family
                ' name. A value typed with quotes would end up double-quoted.
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' Each Boolean becomes either TRUE or FALSE in R syntax. No third state exists, so
                ' these arguments are present in every output of this property.
                If nomargin Then c = c & "nomargin=TRUE, " Else c = c & "nomargin=FALSE, "
                ' fc, gc, gl, bc, pc and lp are pasted without added quotes, so each must hold a
                ' complete R literal with its own quotes, as the defaults do. """black""" is the
                ' text "black" including the quotes. A bare black would reach R as a variable
                ' name.
                If fc <> "" Then c = c & "fc=" & fc & ", "
                ' The property is gM_ but the R argument written is gM. Boolean options are always
                ' emitted as TRUE or FALSE, so this call never has an empty argument list.
                If gM_ Then c = c & "gM=TRUE, " Else c = c & "gM=FALSE, "
                If gm Then c = c & "gm=TRUE, " Else c = c & "gm=FALSE, "
                ' gc, gl, bc, pc, lp and axis are each left out when empty. Clearing all of them
                ' still leaves the four Boolean arguments, for example
                ' ggthemes::theme_pander(nomargin=TRUE, gM=TRUE, gm=TRUE, boxes=FALSE) when the
                ' font settings are also empty.
                If gc <> "" Then c = c & "gc=" & gc & ", "
                If gl <> "" Then c = c & "gl=" & gl & ", "
                If boxes Then c = c & "boxes=TRUE, " Else c = c & "boxes=FALSE, "
                If bc <> "" Then c = c & "bc=" & bc & ", "
                If pc <> "" Then c = c & "pc=" & pc & ", "
                If lp <> "" Then c = c & "lp=" & lp & ", "
                If axis <> "" Then c = c & "axis=" & axis & ", "
                ' With the defaults this yields ggthemes::theme_pander(base_size=12,
                ' base_family="sans", nomargin=TRUE, fc="black", gM=TRUE, gm=TRUE, gc="grey",
                ' gl="dashed", boxes=FALSE, bc="white", pc="transparent", lp="right", axis=1)
                ' followed by " + " and a line break.
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Holds the two optional font settings for a ggthemes::theme_par call. RCode writes only the
    ''' settings that are non-empty and closes the call.
    ''' </summary>
    <Serializable()> _
    Public Class theme_par

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_par"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Theme which takes its values from the current 'base' graphics parameter values in 'par'."
            End Get
        End Property

        ''' <summary>
        ''' Both settings default to empty, so the default output is ggthemes::theme_par() with no
        ''' arguments.
        ''' </summary>
        Private m_base_size As String = ""
        ''' <summary>
        ''' Setting this to 10 while base_family stays empty gives
        ''' ggthemes::theme_par(base_size=10).
        ''' </summary>
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        Private m_base_family As String = ""
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "ggthemes::theme_par("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' When both settings are empty, c is still "ggthemes::theme_par(", which does not
                ' end with ", ". The test fails, and the opening parenthesis is never cut.
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Holds the settings for a ggthemes::theme_solarized call: optional font size and family, plus
    ''' a light switch that RCode always writes as TRUE or FALSE.
    ''' </summary>
    <Serializable()> _
    Public Class theme_solarized

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_solarized"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Color themes based on the Solarized palette"
            End Get
        End Property

        Private m_base_size As String = "12"
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        Private m_base_family As String = ""
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property

        ''' <summary>
        ''' light defaults to True. It is a Boolean, so it cannot be left out of the call the way
        ''' the text settings can.
        ''' </summary>
        Private m_light As Boolean = True
        Public Property light() As Boolean
            Get
                Return m_light
            End Get
            Set(ByVal value As Boolean)
                m_light = value
            End Set
        End Property

        ''' <summary>
        ''' Setting light to False and base_family to serif gives
        ''' ggthemes::theme_solarized(base_size=12, base_family="serif", light=FALSE) followed by "
        ''' + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "ggthemes::theme_solarized("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' light is always written, so the default output is
                ' ggthemes::theme_solarized(base_size=12, light=TRUE).
                If light Then c = c & "light=TRUE, " Else c = c & "light=FALSE, "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the same settings, with the same defaults and tooltip, as theme_solarized. The only
    ''' difference in its output is the R function name.
    ''' </summary>
    <Serializable()> _
    Public Class theme_solarized_2

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_solarized_2"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Color themes based on the Solarized palette"
            End Get
        End Property

        Private m_base_size As String = "12"
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        Private m_base_family As String = ""
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property

        Private m_light As Boolean = True
        Public Property light() As Boolean
            Get
                Return m_light
            End Get
            Set(ByVal value As Boolean)
                m_light = value
            End Set
        End Property

        ''' <summary>
        ''' With the defaults the output is ggthemes::theme_solarized_2(base_size=12, light=TRUE)
        ''' followed by " + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "ggthemes::theme_solarized_2("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' As in theme_solarized, light is always present, so the trailing-separator trim
                ' below always acts.
                If light Then c = c & "light=TRUE, " Else c = c & "light=FALSE, "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the settings for a ggthemes::theme_solid call: optional font size and family, and an
    ''' optional fill that RCode pastes verbatim.
    ''' </summary>
    <Serializable()> _
    Public Class theme_solid

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_solid"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Theme with nothing other than a background color"
            End Get
        End Property

        Private m_base_size As String = "12"
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        Private m_base_family As String = ""
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property

        Private m_fill As String = ""
        Public Property fill() As String
            Get
                Return m_fill
            End Get
            Set(ByVal value As String)
                m_fill = value
            End Set
        End Property

        ''' <summary>
        ''' With the defaults only base_size is non-empty, so the output is
        ''' ggthemes::theme_solid(base_size=12). Entering "red" with its quotes as fill extends this
        ''' to ggthemes::theme_solid(base_size=12, fill="red").
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "ggthemes::theme_solid("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' fill is pasted as-is and defaults to empty. A colour must therefore be entered
                ' with its own R quotes, for example "red" including the quotes.
                If fill <> "" Then c = c & "fill=" & fill & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the settings for a ggthemes::theme_stata call: font size, font family and a scheme.
    ''' RCode writes each one only when it is non-empty.
    ''' </summary>
    <Serializable()> _
    Public Class theme_stata

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_stata"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Themes based on Stata graph schemes"
            End Get
        End Property

        Private m_base_size As String = "11"
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        Private m_base_family As String = "sans"
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property

        ''' <summary>
        ''' scheme is pasted unquoted by RCode, so the stored value keeps its quotes, as this
        ''' default does.
        ''' </summary>
        Private m_scheme As String = """s2color"""
        Public Property scheme() As String
            Get
                Return m_scheme
            End Get
            Set(ByVal value As String)
                m_scheme = value
            End Set
        End Property

        ''' <summary>
        ''' With the defaults all three settings are present, giving
        ''' ggthemes::theme_stata(base_size=11, base_family="sans", scheme="s2color") followed by "
        ''' + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "ggthemes::theme_stata("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' Clearing scheme removes the argument so the R default scheme is used. Entering
                ' s2mono without quotes would reach R as a variable name rather than a string.
                If scheme <> "" Then c = c & "scheme=" & scheme & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the settings for a ggthemes::theme_tufte call: font size and family, which are
    ''' optional, and a ticks switch that RCode always writes.
    ''' </summary>
    <Serializable()> _
    Public Class theme_tufte

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_tufte"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Tufte Maximal Data, Minimal Ink Theme"
            End Get
        End Property

        Private m_base_size As String = "11"
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        Private m_base_family As String = "serif"
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property

        ''' <summary>
        ''' ticks defaults to True and is written as ticks=TRUE or ticks=FALSE, never omitted.
        ''' </summary>
        Private m_ticks As Boolean = True
        Public Property ticks() As Boolean
            Get
                Return m_ticks
            End Get
            Set(ByVal value As Boolean)
                m_ticks = value
            End Set
        End Property

        ''' <summary>
        ''' Clearing base_family and setting ticks to False gives
        ''' ggthemes::theme_tufte(base_size=11, ticks=FALSE), since the empty family is skipped.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "ggthemes::theme_tufte("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' ticks always appears, as TRUE or FALSE, so the defaults give
                ' ggthemes::theme_tufte(base_size=11, base_family="serif", ticks=TRUE).
                If ticks Then c = c & "ticks=TRUE, " Else c = c & "ticks=FALSE, "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the settings for a ggthemes::theme_wsj call: two font families that RCode quotes
    ''' itself, a size written as a number, and a colour pasted verbatim with its own quotes.
    ''' </summary>
    <Serializable()> _
    Public Class theme_wsj

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_wsj"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Wall Street Journal theme"
            End Get
        End Property

        Private m_base_size As String = "12"
        Public Property base_size() As String
            Get
                Return m_base_size
            End Get
            Set(ByVal value As String)
                m_base_size = value
            End Set
        End Property

        Private m_base_family As String = "sans"
        Public Property base_family() As String
            Get
                Return m_base_family
            End Get
            Set(ByVal value As String)
                m_base_family = value
            End Set
        End Property

        ''' <summary>
        ''' title_family holds a bare name. With the default mono, RCode writes title_family="mono".
        ''' </summary>
        Private m_title_family As String = "mono"
        Public Property title_family() As String
            Get
                Return m_title_family
            End Get
            Set(ByVal value As String)
                m_title_family = value
            End Set
        End Property

        ''' <summary>
        ''' color keeps its quotes in the stored value, so the default is written as color="brown".
        ''' An empty value omits the argument.
        ''' </summary>
        Private m_color As String = """brown"""
        Public Property color() As String
            Get
                Return m_color
            End Get
            Set(ByVal value As String)
                m_color = value
            End Set
        End Property
        ''' <summary>
        ''' With the defaults all four arguments appear: ggthemes::theme_wsj(base_size=12,
        ''' base_family="sans", title_family="mono", color="brown") followed by " + " and a line
        ''' break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "ggthemes::theme_wsj("
                If base_size <> "" Then c = c & "base_size=" & base_size & ", "
                If base_family <> "" Then c = c & "base_family=""" & base_family & """, "
                ' title_family is quoted here like base_family, while color on the next line is
                ' pasted verbatim and must carry its own quotes.
                If title_family <> "" Then c = c & "title_family=""" & title_family & """, "
                If color <> "" Then c = c & "color=" & color & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Holds the axis limits and the expand switch for a coord_cartesian call. Each limit setter
    ''' normalises the entered text into R vector form c(...) before storing it, so RCode can write
    ''' a stored limit directly. RCode then adds expand, which is always present, and closes the
    ''' call with " + ".
    ''' </summary>
    <Serializable()> _
    Public Class coord_cartesian

        Public parent As Plot

        ''' <summary>
        ''' Text matches the function RCode writes. Unlike the theme classes, no package prefix is
        ''' added, so coord_cartesian must be found on the R search path when the code runs.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "coord_cartesian"
            End Get
        End Property

        ''' <summary>
        ''' This class returns the geom_blank image path, while each other coordinate class here
        ''' returns an image named after itself.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_blank.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Cartesian coordinates."
            End Get
        End Property

        ''' <summary>
        ''' The initial empty value skips the setter. Every value the setter stores is either empty
        ''' or starts with c( and ends with ), so RCode can paste it unchanged.
        ''' </summary>
        Private m_xlim As String = ""
        Public Property xlim() As String
            Get
                Return m_xlim
            End Get
            Set(ByVal value As String)
                ' The wrapped form is tested first so that a value already reading "c(...)" is
                ' stored unchanged instead of becoming "c(c(...))". For example "0, 10" is stored
                ' as "c(0, 10)", and "c(0, 10)" stays as it is. StartsWith runs before the empty
                ' test, so assigning Nothing throws rather than clearing the limit.
                If value.StartsWith("c(") And value.EndsWith(")") Then m_xlim = value : Exit Property
                ' An empty string clears the limit, and RCode then leaves xlim out of the call
                ' entirely.
                If value = "" Then m_xlim = value : Exit Property
                ' Any other text is wrapped without checking, so "0 10" becomes "c(0 10)" and
                ' fails only when R parses it.
                If value <> "" Then m_xlim = "c(" & value & ")"
            End Set
        End Property

        Private m_ylim As String = ""
        Public Property ylim() As String
            Get
                Return m_ylim
            End Get
            Set(ByVal value As String)
                ' And evaluates both tests without short-circuiting. Text that starts with c( but
                ' lacks the closing parenthesis, such as c(0, 10, fails the first test and is
                ' wrapped, becoming c(c(0, 10).
                If value.StartsWith("c(") And value.EndsWith(")") Then m_ylim = value : Exit Property
                If value = "" Then m_ylim = value : Exit Property
                ' The empty case has already exited, so value is non-empty here and the test
                ' always holds. For example, 5, 20 is stored as c(5, 20).
                If value <> "" Then m_ylim = "c(" & value & ")"
            End Set
        End Property

        ''' <summary>
        ''' expand defaults to True and is written either way, so the R default for expand is never
        ''' relied on.
        ''' </summary>
        Private m_expand As Boolean = True
        Public Property expand() As Boolean
            Get
                Return m_expand
            End Get
            Set(ByVal value As Boolean)
                m_expand = value
            End Set
        End Property

        ''' <summary>
        ''' After xlim is set to 0, 10 and the other settings keep their defaults, the output is
        ''' coord_cartesian(xlim=c(0, 10), expand=TRUE) followed by " + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "coord_cartesian("

                ' xlim already holds the c(...) form produced by its setter, so it is written here
                ' without further wrapping.
                If Me.xlim <> "" Then c = c & "xlim=" & Me.xlim & ", "
                If Me.ylim <> "" Then c = c & "ylim=" & Me.ylim & ", "
                ' expand is always emitted, so the default result is coord_cartesian(expand=TRUE).
                If expand Then c = c & "expand=TRUE, " Else c = c & "expand=FALSE, "

                ' expand always ends with a separator, so in this class the trim always removes
                ' the ", " after the expand argument.
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the aspect ratio, axis limits and expand switch for a coord_fixed call. The limits use
    ''' the same c(...) normalisation in their setters as coord_cartesian. RCode writes ratio first,
    ''' then the limits, then expand.
    ''' </summary>
    <Serializable()> _
    Public Class coord_fixed

        Public parent As Plot

        ''' <summary>
        ''' Text equals the function name RCode writes, again without a package prefix.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "coord_fixed"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/coord_fixed.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Cartesian coordinates With fixed relationship between x And y scales."
            End Get
        End Property

        Private m_xlim As String = ""
        Public Property xlim() As String
            Get
                Return m_xlim
            End Get
            Set(ByVal value As String)
                ' Same rule as coord_cartesian: text already in c(...) form is kept, empty clears
                ' the limit, anything else is wrapped, and Nothing throws.
                If value.StartsWith("c(") And value.EndsWith(")") Then m_xlim = value : Exit Property
                If value = "" Then m_xlim = value : Exit Property
                If value <> "" Then m_xlim = "c(" & value & ")"
            End Set
        End Property

        Private m_ylim As String = ""
        Public Property ylim() As String
            Get
                Return m_ylim
            End Get
            Set(ByVal value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then m_ylim = value : Exit Property
                If value = "" Then m_ylim = value : Exit Property
                If value <> "" Then m_ylim = "c(" & value & ")"
            End Set
        End Property

        Private m_expand As Boolean = True
        Public Property expand() As Boolean
            Get
                Return m_expand
            End Get
            Set(ByVal value As Boolean)
                m_expand = value
            End Set
        End Property

        ''' <summary>
        ''' ratio is stored as text and emitted unquoted, so it must be an R number or expression
        ''' such as 1 or 0.5.
        ''' </summary>
        Private m_ratio As String = "1"
        ''' <summary>
        ''' Clearing ratio drops the argument, which leaves coord_fixed(expand=TRUE) when both
        ''' limits are also empty.
        ''' </summary>
        Public Property ratio() As String
            Get
                Return m_ratio
            End Get
            Set(ByVal value As String)
                m_ratio = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "coord_fixed("

                ' ratio comes first in the argument list. With the defaults the result is
                ' coord_fixed(ratio=1, expand=TRUE).
                If ratio <> "" Then c = c & "ratio=" & ratio & ", "
                ' With ratio 2 and ylim entered as 0, 5, the output is coord_fixed(ratio=2,
                ' ylim=c(0, 5), expand=TRUE) followed by " + " and a line break.
                If Me.xlim <> "" Then c = c & "xlim=" & Me.xlim & ", "
                If Me.ylim <> "" Then c = c & "ylim=" & Me.ylim & ", "
                If expand Then c = c & "expand=TRUE, " Else c = c & "expand=FALSE, "

                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds axis limits and the expand switch for a coord_flip call. Its limit setters wrap plain
    ''' text into c(...). RCode writes the limits only when they are set and writes expand every
    ''' time.
    ''' </summary>
    <Serializable()> _
    Public Class coord_flip

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "coord_flip"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/coord_flip.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Flipped cartesian coordinates."
            End Get
        End Property

        Private m_xlim As String = ""
        Public Property xlim() As String
            Get
                Return m_xlim
            End Get
            Set(ByVal value As String)
                ' Same wrapping rule as the other limit setters, so "1, 5" is stored as "c(1, 5)".
                If value.StartsWith("c(") And value.EndsWith(")") Then m_xlim = value : Exit Property
                If value = "" Then m_xlim = value : Exit Property
                If value <> "" Then m_xlim = "c(" & value & ")"
            End Set
        End Property

        Private m_ylim As String = ""
        Public Property ylim() As String
            Get
                Return m_ylim
            End Get
            Set(ByVal value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then m_ylim = value : Exit Property
                If value = "" Then m_ylim = value : Exit Property
                If value <> "" Then m_ylim = "c(" & value & ")"
            End Set
        End Property

        Private m_expand As Boolean = True
        Public Property expand() As Boolean
            Get
                Return m_expand
            End Get
            Set(ByVal value As Boolean)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "coord_flip("

                ' The limits are written under the names xlim and ylim in this class. Setting xlim
                ' to 1, 5 therefore gives coord_flip(xlim=c(1, 5), expand=TRUE).
                If Me.xlim <> "" Then c = c & "xlim=" & Me.xlim & ", "
                If Me.ylim <> "" Then c = c & "ylim=" & Me.ylim & ", "
                ' expand is always present, so the shortest possible output is
                ' coord_flip(expand=TRUE).
                If expand Then c = c & "expand=TRUE, " Else c = c & "expand=FALSE, "

                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the transformation names and limits for a coord_trans call. The limit setters wrap
    ''' plain text into c(...). x and y are stored exactly as entered, and RCode writes each setting
    ''' only when it is non-empty. There is no expand switch in this class.
    ''' </summary>
    <Serializable()> _
    Public Class coord_trans

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "coord_trans"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/coord_trans.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Transformed cartesian coordinate system."
            End Get
        End Property

        ''' <summary>
        ''' The R argument written for this property is limx, and limy for the next one, not xlim
        ''' and ylim as in the other coordinate classes.
        ''' </summary>
        Private m_limx As String = ""
        Public Property limx() As String
            Get
                Return m_limx
            End Get
            Set(ByVal value As String)
                ' Same wrapping rule as xlim in the other coordinate classes; Nothing throws here
                ' as well.
                If value.StartsWith("c(") And value.EndsWith(")") Then m_limx = value : Exit Property
                If value = "" Then m_limx = value : Exit Property
                If value <> "" Then m_limx = "c(" & value & ")"
            End Set
        End Property

        Private m_limy As String = ""
        Public Property limy() As String
            Get
                Return m_limy
            End Get
            Set(ByVal value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then m_limy = value : Exit Property
                If value = "" Then m_limy = value : Exit Property
                If value <> "" Then m_limy = "c(" & value & ")"
            End Set
        End Property

        ''' <summary>
        ''' x and y are stored as given, without the c(...) wrapping the limits get.
        ''' </summary>
        Private m_x As String = ""
        ''' <summary>
        ''' x and y default to empty, so no transformation argument is written unless one is
        ''' entered.
        ''' </summary>
        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y() As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property


        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "coord_trans("

                ' x and y are pasted verbatim, so a transformation name must include its R quotes,
                ' for example "log10" with the quotes. With every setting empty the result is
                ' coord_trans().
                If x <> "" Then c = c & "x=" & x & ", "
                If y <> "" Then c = c & "y=" & y & ", "
                ' Taken together, x entered as "log10" with its quotes and limx entered as 1, 100
                ' give coord_trans(x="log10", limx=c(1, 100)) followed by " + " and a line break.
                If limx <> "" Then c = c & "limx=" & limx & ", "
                If limy <> "" Then c = c & "limy=" & limy & ", "

                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Holds the theta, start and direction settings for a coord_polar call. RCode quotes theta
    ''' itself and writes start and direction unquoted, each only when non-empty.
    ''' </summary>
    <Serializable()> _
    Public Class coord_polar

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "coord_polar"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/coord_polar.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Polar coordinates."
            End Get
        End Property

        ''' <summary>
        ''' theta holds a bare name; RCode adds the quotes.
        ''' </summary>
        Private m_theta As String = "x"
        Public Property theta() As String
            Get
                Return m_theta
            End Get
            Set(ByVal value As String)
                m_theta = value
            End Set
        End Property

        ''' <summary>
        ''' start is kept as text and defaults to 0. An empty value drops the argument so the R
        ''' default applies.
        ''' </summary>
        Private m_start As String = "0"
        Public Property start() As String
            Get
                Return m_start
            End Get
            Set(ByVal value As String)
                m_start = value
            End Set
        End Property

        ''' <summary>
        ''' direction defaults to 1. Its setter does no checking, so any text entered is stored as
        ''' it is.
        ''' </summary>
        Private m_direction As String = "1"
        Public Property direction() As String
            Get
                Return m_direction
            End Get
            Set(ByVal value As String)
                m_direction = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c = c & "coord_polar("

                ' theta is quoted here, while start and direction go in as unquoted numbers. The
                ' defaults give coord_polar(theta="x", start=0, direction=1).
                If theta <> "" Then c = c & "theta=""" & theta & """, "
                ' start goes into the call unquoted, so an R expression such as pi / 2 is passed
                ' as typed and evaluated by R when the plot code runs.
                If start <> "" Then c = c & "start=" & start & ", "
                ' direction is pasted as typed, so a value such as -1 reaches R unchanged.
                If direction <> "" Then c = c & "direction=" & direction & ", "

                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c = c & ") + " & vbNewLine

                Return c
            End Get
        End Property

    End Class

End Class
