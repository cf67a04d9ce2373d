' Builds ggplot2 theme calls as R source text for a plot. CustomTheme keeps theme elements (text,
' rect and line objects, each asked IsDefined) and string options. Its RCode adds one named
' argument for each set element or non-empty option and finishes with complete=TRUE or FALSE. It
' then trims the trailing comma and folds the call onto one line. Each preset class wraps one
' ggthemes function. Text names that function, and RCode writes the function call with base_size,
' base_family and any flags. Every generated call ends in " + " and a line break, so another
' ggplot term can follow it in the same expression.
Partial Public Class DataClass

    Partial Public Class CustomTheme
        ' Custom GG Theme for Plot object

        ' Backing fields of the properties below. OptionalField lets a theme saved without them
        ' load (they are then Nothing); in a new theme the element objects start as New because
        ' RCode reads IsDefined on them.
        <System.Runtime.Serialization.OptionalField> Private m_plot_title As New ggText
        <System.Runtime.Serialization.OptionalField> Private m_plot_subtitle As New ggText
        <System.Runtime.Serialization.OptionalField> Private m_plot_caption As New ggText
        ''' <summary>
        ''' The string options start empty because RCode treats "" as not set and writes nothing for
        ''' them, so a new theme emits none of these arguments.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField> Private m_plot_margin As String = ""
        <System.Runtime.Serialization.OptionalField> Private m_strip_background As New ggRect
        <System.Runtime.Serialization.OptionalField> Private m_strip_placement As String = ""
        <System.Runtime.Serialization.OptionalField> Private m_strip_text As New ggText
        <System.Runtime.Serialization.OptionalField> Private m_strip_text_x As New ggText
        <System.Runtime.Serialization.OptionalField> Private m_strip_text_y As New ggText
        <System.Runtime.Serialization.OptionalField> Private m_strip_switch_pad_grid As String = ""
        <System.Runtime.Serialization.OptionalField> Private m_strip_switch_pad_wrap As String = ""
        ''' <summary>
        ''' Starting False means a new theme always emits complete=FALSE. RCode writes this argument
        ''' on every call, unlike the other options.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField> Private m_complete As Boolean = False

        ''' <summary>
        ''' These properties just pass values through to the fields. RCode reads the element
        ''' properties through IsDefined, so assigning a new element object replaces what the theme
        ''' will emit for that argument.
        ''' </summary>
        Public Property plot_title As ggText
            Get
                Return m_plot_title
            End Get
            Set(ByVal value As ggText)
                m_plot_title = value
            End Set
        End Property
        Public Property plot_subtitle As ggText
            Get
                Return m_plot_subtitle
            End Get
            Set(ByVal value As ggText)
                m_plot_subtitle = value
            End Set
        End Property
        Public Property plot_caption As ggText
            Get
                Return m_plot_caption
            End Get
            Set(ByVal value As ggText)
                m_plot_caption = value
            End Set
        End Property
        ''' <summary>
        ''' RCode inserts the margin text without quoting, so the value must already be a valid R
        ''' expression rather than a bare word.
        ''' </summary>
        Public Property plot_margin As String
            Get
                Return m_plot_margin
            End Get
            Set(ByVal value As String)
                m_plot_margin = value
            End Set
        End Property
        ''' <summary>
        ''' The strip properties map to the strip.* arguments of theme(). For example, strip_text_x
        ''' becomes strip.text.x when its element is defined.
        ''' </summary>
        Public Property strip_background As DataClass.ggRect
            Get
                Return m_strip_background
            End Get
            Set(value As DataClass.ggRect)
                m_strip_background = value
            End Set
        End Property
        ''' <summary>
        ''' Store the bare word here, because RCode wraps strip_placement in double quotes itself. A
        ''' value that already carries quotes would be quoted twice.
        ''' </summary>
        Public Property strip_placement As String
            Get
                Return m_strip_placement
            End Get
            Set(value As String)
                m_strip_placement = value
            End Set
        End Property
        Public Property strip_text As DataClass.ggText
            Get
                Return m_strip_text
            End Get
            Set(value As DataClass.ggText)
                m_strip_text = value
            End Set
        End Property
        Public Property strip_text_x As DataClass.ggText
            Get
                Return m_strip_text_x
            End Get
            Set(value As DataClass.ggText)
                m_strip_text_x = value
            End Set
        End Property
        Public Property strip_text_y As DataClass.ggText
            Get
                Return m_strip_text_y
            End Get
            Set(value As DataClass.ggText)
                m_strip_text_y = value
            End Set
        End Property
        ''' <summary>
        ''' Both pad values are pasted into the call unquoted, like plot_margin, and are skipped
        ''' when empty.
        ''' </summary>
        Public Property strip_switch_pad_grid As String
            Get
                Return m_strip_switch_pad_grid
            End Get
            Set(value As String)
                m_strip_switch_pad_grid = value
            End Set
        End Property
        Public Property strip_switch_pad_wrap As String
            Get
                Return m_strip_switch_pad_wrap
            End Get
            Set(value As String)
                m_strip_switch_pad_wrap = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the other options, complete is never left out. RCode writes TRUE or FALSE on
        ''' every call, which also guarantees the output has at least one argument.
        ''' </summary>
        Public Property complete As Boolean
            Get
                Return m_complete
            End Get
            Set(ByVal value As Boolean)
                m_complete = value
            End Set
        End Property

        ''' <summary>
        ''' Accumulates "name=value, " pieces, each followed by a line break, in a fixed order. It
        ''' then removes the final separator and joins everything onto one line. The argument order
        ''' in the output follows the order of the If lines below.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' Starts empty and grows by concatenation. Every piece appended after the opening
                ' "theme(" ends with a comma, a space and vbCrLf, and the trimming at the end
                ' depends on that shape.
                Dim c As String = ""

                c += "theme("

                ' Element arguments are written as name=element.RCode, so the element object
                ' supplies the whole R expression, such as an element_line call. Nothing is
                ' emitted when IsDefined is False.
                If Line.IsDefined Then c += "line=" & Line.RCode & ", " & vbCrLf
                If rect.IsDefined Then c += "rect=" & rect.RCode & ", " & vbCrLf
                If _text.IsDefined Then c += "text=" & _text.RCode & ", " & vbCrLf
                If title.IsDefined Then c += "title=" & title.RCode & ", " & vbCrLf
                ' Plain string options such as aspect_ratio are tested only for emptiness and
                ' inserted verbatim. A value like 1 or 0.5 passes straight through.
                If aspect_ratio <> "" Then c += "aspect.ratio=" & aspect_ratio & ", " & vbCrLf


                If axis_title.IsDefined Then c += "axis.title=" & axis_title.RCode & ", " & vbCrLf
                If axis_title_x.IsDefined Then c += "axis.title.x=" & axis_title_x.RCode & ", " & vbCrLf
                If axis_title_x_top.IsDefined Then c += "axis.title.x.top=" & axis_title_x_top.RCode & ", " & vbCrLf
                If axis_title_y.IsDefined Then c += "axis.title.y=" & axis_title_y.RCode & ", " & vbCrLf
                If axis_title_y_right.IsDefined Then c += "axis.title.y.right=" & axis_title_y_right.RCode & ", " & vbCrLf

                If axis_text.IsDefined Then c += "axis.text=" & axis_text.RCode & ", " & vbCrLf
                If axis_text_x.IsDefined Then c += "axis.text.x=" & axis_text_x.RCode & ", " & vbCrLf
                If axis_text_x_top.IsDefined Then c += "axis.text.x.top=" & axis_text_x_top.RCode & ", " & vbCrLf
                If axis_text_y.IsDefined Then c += "axis.text.y=" & axis_text_y.RCode & ", " & vbCrLf
                If axis_text_y_right.IsDefined Then c += "axis.text.y.right=" & axis_text_y_right.RCode & ", " & vbCrLf

                If axis_ticks.IsDefined Then c += "axis.ticks=" & axis_ticks.RCode & ", " & vbCrLf
                If axis_ticks_x.IsDefined Then c += "axis.ticks.x=" & axis_ticks_x.RCode & ", " & vbCrLf
                If axis_ticks_y.IsDefined Then c += "axis.ticks.y=" & axis_ticks_y.RCode & ", " & vbCrLf
                ' axis_ticks_length is pasted raw like the other sizes, so it must hold a full R
                ' expression for a length.
                If axis_ticks_length <> "" Then c += "axis.ticks.length=" & axis_ticks_length & ", " & vbCrLf

                If axis_line.IsDefined Then c += "axis.line=" & axis_line.RCode & ", " & vbCrLf
                If axis_line_x.IsDefined Then c += "axis.line.x=" & axis_line_x.RCode & ", " & vbCrLf
                If axis_line_y.IsDefined Then c += "axis.line.y=" & axis_line_y.RCode & ", " & vbCrLf

                If legend_background.IsDefined Then c += "legend.background=" & legend_background.RCode & ", " & vbCrLf
                ' Margin and spacing options in this block follow the same raw-insertion rule: an
                ' empty string means the argument is left out.
                If legend_margin <> "" Then c += "legend.margin=" & legend_margin & ", " & vbCrLf

                If legend_spacing <> "" Then c += "legend.spacing=" & legend_spacing & ", " & vbCrLf
                If legend_spacing_x <> "" Then c += "legend.spacing.x=" & legend_spacing_x & ", " & vbCrLf
                If legend_spacing_y <> "" Then c += "legend.spacing.y=" & legend_spacing_y & ", " & vbCrLf

                If legend_key.IsDefined Then c += "legend.key=" & legend_key.RCode & ", " & vbCrLf
                If legend_key_size <> "" Then c += "legend.key.size=" & legend_key_size & ", " & vbCrLf
                If legend_key_height <> "" Then c += "legend.key.height=" & legend_key_height & ", " & vbCrLf
                If legend_key_width <> "" Then c += "legend.key.width=" & legend_key_width & ", " & vbCrLf

                If legend_text.IsDefined Then c += "legend.text=" & legend_text.RCode & ", " & vbCrLf
                If legend_text_align <> "" Then c += "legend.text.align=" & legend_text_align & ", " & vbCrLf

                If legend_title.IsDefined Then c += "legend.title=" & legend_title.RCode & ", " & vbCrLf
                If legend_title_align <> "" Then c += "legend.title.align=" & legend_title_align & ", " & vbCrLf

                ' legend_position is inserted unquoted, so it can hold either a quoted keyword or
                ' a numeric R vector. legend_direction on the next line is quoted by RCode
                ' instead.
                If legend_position <> "" Then c += "legend.position=" & legend_position & ", " & vbCrLf
                ' Chr(34) adds double quotes around the value. A stored value of horizontal
                ' becomes legend.direction="horizontal". The same holds for legend_box and
                ' legend_box_just.
                If legend_direction <> "" Then c += "legend.direction=" & Chr(34) & legend_direction & Chr(34) & ", " & vbCrLf
                If legend_justification <> "" Then c += "legend.justification=" & legend_justification & ", " & vbCrLf
                If legend_box <> "" Then c += "legend.box=" & Chr(34) & legend_box & Chr(34) & ", " & vbCrLf
                If legend_box_just <> "" Then c += "legend.box.just=" & Chr(34) & legend_box_just & Chr(34) & ", " & vbCrLf
                ' legend_box_margin is not quoted, unlike legend_box and legend_box_just above. It
                ' goes in as an R expression.
                If legend_box_margin <> "" Then c += "legend.box.margin=" & legend_box_margin & ", " & vbCrLf
                If legend_box_background.IsDefined Then c += "legend.box.background=" & legend_box_background.RCode & ", " & vbCrLf
                If legend_box_spacing <> "" Then c += "legend.box.spacing=" & legend_box_spacing & ", " & vbCrLf


                ' The panel elements and the panel spacing strings follow the same two patterns:
                ' elements are checked with IsDefined, strings are checked for non-empty.
                If panel_background.IsDefined Then c += "panel.background=" & panel_background.RCode & ", " & vbCrLf
                If panel_border.IsDefined Then c += "panel.border=" & panel_border.RCode & ", " & vbCrLf

                If panel_spacing <> "" Then c += "panel.spacing=" & panel_spacing & ", " & vbCrLf
                If panel_spacing_x <> "" Then c += "panel.spacing.x=" & panel_spacing_x & ", " & vbCrLf
                If panel_spacing_y <> "" Then c += "panel.spacing.y=" & panel_spacing_y & ", " & vbCrLf

                If panel_grid.IsDefined Then c += "panel.grid=" & panel_grid.RCode & ", " & vbCrLf

                If panel_grid_major.IsDefined Then c += "panel.grid.major=" & panel_grid_major.RCode & ", " & vbCrLf
                If panel_grid_minor.IsDefined Then c += "panel.grid.minor=" & panel_grid_minor.RCode & ", " & vbCrLf

                If panel_grid_major_x.IsDefined Then c += "panel.grid.major.x=" & panel_grid_major_x.RCode & ", " & vbCrLf
                If panel_grid_major_y.IsDefined Then c += "panel.grid.major.y=" & panel_grid_major_y.RCode & ", " & vbCrLf

                If panel_grid_minor_x.IsDefined Then c += "panel.grid.minor.x=" & panel_grid_minor_x.RCode & ", " & vbCrLf
                If panel_grid_minor_y.IsDefined Then c += "panel.grid.minor.y=" & panel_grid_minor_y.RCode & ", " & vbCrLf

                ' panel_ontop goes in as written, so it needs R logical text such as TRUE or
                ' FALSE. It is left out when the string is empty.
                If panel_ontop <> "" Then c += "panel.ontop=" & panel_ontop & ", " & vbCrLf

                If plot_background.IsDefined Then c += "plot.background=" & plot_background.RCode & ", " & vbCrLf
                If plot_title.IsDefined Then c += "plot.title=" & plot_title.RCode & ", " & vbCrLf
                If plot_subtitle.IsDefined Then c += "plot.subtitle=" & plot_subtitle.RCode & ", " & vbCrLf
                If plot_caption.IsDefined Then c += "plot.caption=" & plot_caption.RCode & ", " & vbCrLf
                If plot_margin <> "" Then c += "plot.margin=" & plot_margin & ", " & vbCrLf

                If strip_background.IsDefined Then c += "strip.background=" & strip_background.RCode & ", " & vbCrLf
                ' strip_placement is one of the few string options quoted here, so its stored
                ' value must not carry its own quotes.
                If strip_placement <> "" Then c += "strip.placement=" & Chr(34) & strip_placement & Chr(34) & ", " & vbCrLf
                If strip_text.IsDefined Then c += "strip.text=" & strip_text.RCode & ", " & vbCrLf
                If strip_text_x.IsDefined Then c += "strip.text.x=" & strip_text_x.RCode & ", " & vbCrLf
                If strip_text_y.IsDefined Then c += "strip.text.y=" & strip_text_y.RCode & ", " & vbCrLf

                ' These two lines read the backing fields rather than the properties. Since the
                ' properties only pass through, the result is the same.
                If m_strip_switch_pad_grid <> "" Then c += "strip.switch.pad.grid=" & m_strip_switch_pad_grid & ", " & vbCrLf
                If m_strip_switch_pad_wrap <> "" Then c += "strip.switch.pad.wrap=" & m_strip_switch_pad_wrap & ", " & vbCrLf

                ' Because this argument is always appended, the string always contains at least
                ' one comma and one vbCrLf by this point. That is what lets the LastIndexOf trims
                ' below find their targets.
                If complete Then c += "complete=TRUE, " & vbCrLf Else c += "complete=FALSE, " & vbCrLf

                ' Removes the final line break, then cuts at the last comma, which always belongs
                ' to the complete argument. With nothing else set, "theme(complete=FALSE, " +
                ' vbCrLf becomes "theme(complete=FALSE, " and then "theme(complete=FALSE".
                c = c.Substring(0, c.LastIndexOf(vbCrLf))
                c = c.Substring(0, c.LastIndexOf(","))
                ' The remaining line breaks inside the call become spaces, so each ", " + vbCrLf
                ' separator turns into a comma followed by two spaces and the call sits on a
                ' single line.
                c = c.Replace(vbCrLf, " ")

                ' The closing parenthesis is followed by " + " and a line break. The minimal
                ' result is "theme(complete=FALSE) + " with a trailing line break.
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    '############################################################################# GGTHEMES (R)
    <Serializable()> _
    Public Class theme_base
        ' A theme similar to the default settings of the base R graphics.

        Public parent As Plot

        ''' <summary>
        ''' Text matches the ggthemes function name that RCode calls, here theme_base. The same
        ''' pairing holds in every preset class below.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "theme_base"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' WPF resource path to an image inside the Norvetix assembly; every theme class
                ' here returns the same one.
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        ''' <summary>
        ''' Auto-property that starts True. Nothing in these classes reads it.
        ''' </summary>
        Public Property IsEnabled As Boolean = True

        ''' <summary>
        ''' Fixed description string for this preset. The preset classes below each return their own
        ''' text.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Theme similar to the default settings of the 'base' R graphics."
            End Get
        End Property

        ''' <summary>
        ''' Kept as a string and inserted unquoted into the call, so it must be numeric text. An
        ''' empty string drops the argument and leaves the function default.
        ''' </summary>
        Public Property base_size As String = "16"
        ''' <summary>
        ''' Empty by default, so base_family is not passed unless the caller sets a font family.
        ''' </summary>
        Public Property base_family As String = ""

        ''' <summary>
        ''' Appends each set argument followed by ", ", trims the last ", " if any, then closes the
        ''' call. With defaults this gives ggthemes::theme_base(base_size=16) + and a line break.
        ''' With both fields empty it gives ggthemes::theme_base() + because nothing was appended to
        ''' trim.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_base("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                ' The family name is wrapped in double quotes here, so store it without quotes,
                ' for example serif rather than "serif".
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                ' EndsWith guards the case where no argument was added. Otherwise the opening "("
                ' would be cut by two characters.
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same pattern as theme_base with different defaults. Since base_family defaults to "sans",
    ''' the default output is ggthemes::theme_calc(base_size=10, base_family="sans") + with a
    ''' trailing line break.
    ''' </summary>
    <Serializable()> _
    Public Class theme_calc
        ' A theme similar to the default settings of LibreOffice Calc charts.

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_calc"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Theme similar to the default settings of LibreOffice Calc charts."
            End Get
        End Property

        ''' <summary>
        ''' Defaults here differ from theme_base: size 10 and family sans.
        ''' </summary>
        Public Property base_size As String = "10"
        Public Property base_family As String = "sans"

        ''' <summary>
        ''' Builds the call the same way as theme_base.RCode, trimming the trailing ", " before
        ''' adding ") + ".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_calc("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    <Serializable()> _
    Public Class theme_economist
        ' A theme based on the plots in the The Economist magazine

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_economist"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Style plots similar to those in The Economist."
            End Get
        End Property

        ''' <summary>
        ''' horizontal, dkpanel and stata are Booleans, so the UI cannot leave them unset the way it
        ''' can with the string fields.
        ''' </summary>
        Public Property base_size As String = "10"
        Public Property base_family As String = "sans"
        Public Property horizontal As Boolean = True
        ''' <summary>
        ''' Like horizontal, this is always written as TRUE or FALSE, never left out.
        ''' </summary>
        Public Property dkpanel As Boolean = False 'alternative style
        ''' <summary>
        ''' Defaults to False, so the stata argument is absent from the generated call unless it is
        ''' switched on.
        ''' </summary>
        Public Property stata As Boolean = False

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_economist("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                ' Because the flags are always written, the list always ends in ", " and the trim
                ' below always runs. Defaults give ggthemes::theme_economist(base_size=10,
                ' base_family="sans", horizontal=TRUE, dkpanel=FALSE) + ; stata is written only when
                ' set, since ggthemes 4 dropped the argument.
                If horizontal Then c += "horizontal=TRUE, " Else c += "horizontal=FALSE, "
                If dkpanel Then c += "dkpanel=TRUE, " Else c += "dkpanel=FALSE, "
                If stata Then c += "stata=TRUE, "

                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same shape as theme_economist but with a gray_bg flag instead of dkpanel and stata. Both
    ''' flags are always written.
    ''' </summary>
    <Serializable()> _
    Public Class theme_economist_white
        ' A more style-consistent version of the the_economist theme

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_economist_white"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Style plots similar to those in The Economist."
            End Get
        End Property

        Public Property base_size As String = "11"
        Public Property base_family As String = "sans"
        Public Property horizontal As Boolean = True
        ''' <summary>
        ''' Always emitted as gray_bg=TRUE or gray_bg=FALSE, never skipped.
        ''' </summary>
        Public Property gray_bg As Boolean = True

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_economist_white("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                If horizontal Then c += "horizontal=TRUE, " Else c += "horizontal=FALSE, "
                If gray_bg Then c += "gray_bg=TRUE, " Else c += "gray_bg=FALSE, "

                ' The flags always leave a trailing ", ", so this trim always runs. Defaults give
                ' ggthemes::theme_economist_white(base_size=11, base_family="sans",
                ' horizontal=TRUE, gray_bg=TRUE) + followed by a line break.
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps ggthemes::theme_excel with base_size, an optional base_family and an always-written
    ''' horizontal flag.
    ''' </summary>
    <Serializable()> _
    Public Class theme_excel
        ' A theme based on Excel plots

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_excel"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Theme based on old Excel plots"
            End Get
        End Property

        Public Property base_size As String = "12"
        Public Property base_family As String = ""
        ''' <summary>
        ''' Always written, so the default call passes horizontal=TRUE. base_family is skipped
        ''' because it defaults to empty.
        ''' </summary>
        Public Property horizontal As Boolean = True

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_excel("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                ' With defaults, the result is ggthemes::theme_excel(base_size=12,
                ' horizontal=TRUE) + and a line break.
                If horizontal Then c += "horizontal=TRUE, " Else c += "horizontal=FALSE, "

                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps ggthemes::theme_few with only base_size and base_family. The default call has just
    ''' base_size=12.
    ''' </summary>
    <Serializable()> _
    Public Class theme_few
        ' A theme based on Practical Rules For Using Color In Charts.

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_few"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Theme based on Few's 'Practical Rules For Using Color In Charts'"
            End Get
        End Property

        Public Property base_size As String = "12"
        Public Property base_family As String = ""

        ''' <summary>
        ''' Skips empty fields and trims the trailing separator, the same as the other two-argument
        ''' presets.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_few("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps ggthemes::theme_fivethirtyeight. Its defaults pass base_size=12 and
    ''' base_family="sans".
    ''' </summary>
    <Serializable()> _
    Public Class theme_fivethirtyeight
        ' A theme based on the plots at FiveThirtyEight.com.

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_fivethirtyeight"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "FiveThirtyEight Theme"
            End Get
        End Property


        ''' <summary>
        ''' Both defaults are non-empty, so the default call passes both arguments.
        ''' </summary>
        Public Property base_size As String = "12"
        Public Property base_family As String = "sans"

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_fivethirtyeight("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps ggthemes::theme_foundation. base_family defaults to empty, so only base_size=12 is
    ''' passed unless a family is set.
    ''' </summary>
    <Serializable()> _
    Public Class theme_foundation
        ' A theme base on Foundation by Zurb.

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_foundation"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Foundation Theme"
            End Get
        End Property


        Public Property base_size As String = "12"
        Public Property base_family As String = ""

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_foundation("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps ggthemes::theme_gdocs, with defaults of size 12 and family sans.
    ''' </summary>
    <Serializable()> _
    Public Class theme_gdocs
        ' A theme with the default styling from Google Docs Charts.

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_gdocs"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Theme with Google Docs Chart defaults"
            End Get
        End Property

        Public Property base_size As String = "12"
        Public Property base_family As String = "sans"

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_gdocs("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps ggthemes::theme_hc, adding a bgcolor argument to the usual size and family.
    ''' </summary>
    <Serializable()> _
    Public Class theme_hc
        ' A theme based on Highcharts JS.

        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "theme_hc"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Highcharts JS theme"
            End Get
        End Property

        Public Property base_size As String = "12"
        Public Property base_family As String = "sans"
        ''' <summary>
        ''' Unlike base_family, bgcolor is inserted unquoted, so the stored value carries its own
        ''' quotes. The default therefore emits bgcolor="default".
        ''' </summary>
        Public Property bgcolor As String = Chr(34) & "default" & Chr(34)

        Public ReadOnly Property RCode As String
            Get
                Dim c As String = ""
                c += "ggthemes::theme_hc("
                If base_size <> "" Then c += "base_size=" & base_size & ", "
                If base_family <> "" Then c += "base_family=" & Chr(34) & base_family & Chr(34) & ", "
                ' An empty bgcolor leaves the argument out. Defaults give
                ' ggthemes::theme_hc(base_size=12, base_family="sans", bgcolor="default") + and a
                ' line break.
                If bgcolor <> "" Then c += "bgcolor=" & bgcolor & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c += ") + " & vbCrLf

                Return c
            End Get
        End Property

    End Class

    <Serializable()> _
    Partial Public Class theme_igray
        ' Inverse gray theme

        Public parent As Plot

        ''' <summary>
        ''' Text names the ggthemes function theme_igray. This class declares no RCode of its own in
        ''' this file.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "theme_igray"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property

        ''' <summary>
        ''' Starts True like the other presets.
        ''' </summary>
        Public Property IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip As String
            Get
                Return "Inverse gray theme"
            End Get
        End Property

        ''' <summary>
        ''' Same defaults as theme_foundation: size 12 and no family.
        ''' </summary>
        Public Property base_size As String = "12"
        Public Property base_family As String = ""
    End Class

End Class
