Imports Norvetix.Stats
Imports GMap.NET
Imports GMap.NET.WindowsPresentation
Imports GMap.NET.MapProviders
Imports System.Windows.Shapes
Imports System.Windows
Imports System.Math
Imports System.Windows.Controls
Imports System.Windows.Input


Partial Public Class DataClass


#Region "Themes"
    Partial Public Class theme_minimal

        ''' <summary>
        ''' Builds the theme call as R text. Example: base_size "12" and base_family "" give
        ''' "theme_minimal(base_size=12) + " followed by a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Code As String = ""
                Code = Code & "theme_minimal("
                ' base_size is pasted without quotes, so it must already read as an R number.
                ' base_family is wrapped in double quotes because R expects a font family name as
                ' a string.
                If base_size <> "" Then Code = Code & "base_size=" & base_size & ", "
                If base_family <> "" Then Code = Code & "base_family=""" & base_family & """, "

                ' Every argument ends in ", ", so the last one is cut off before the closing
                ' parenthesis. If both settings are empty, the text still ends in "(" and the
                ' result is theme_minimal().
                If Code.EndsWith(", ") Then
                    Code = Code.Substring(0, Code.Length - 2)
                End If

                ' The trailing " + " and line break let another ggplot term follow. On its own
                ' this fragment is not complete R code.
                Code = Code & ") + " & vbNewLine
                Return Code
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Preset theme. Text gives the same R function name that RCode writes.
    ''' </summary>
    <Serializable()>
    Public Class theme_classic
        Sub New()
        End Sub
        Public parent As Plot
        ReadOnly Property Text As String
            Get
                Return "theme_classic"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property
        Property IsEnabled As Boolean = True
        ReadOnly Property ToolTip As String
            Get
                Return "A classic-looking theme, With x And y axis lines And no gridlines."
            End Get
        End Property

        ''' <summary>
        ''' base_size starts as "12", so an untouched object produces theme_classic(base_size=12).
        ''' Setting it to "" leaves the argument out.
        ''' </summary>
        Property base_size As String = "12"
        Property base_family As String = ""

        ''' <summary>
        ''' Same layout as theme_minimal.RCode: empty settings are skipped, the last ", " is
        ''' trimmed, and the call ends with " + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Code As String = ""
                Code = Code & "theme_classic("
                If base_size <> "" Then Code = Code & "base_size=" & base_size & ", "
                If base_family <> "" Then Code = Code & "base_family=""" & base_family & """, "

                If Code.EndsWith(", ") Then
                    Code = Code.Substring(0, Code.Length - 2)
                End If

                Code = Code & ") + " & vbNewLine
                Return Code
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class theme_dark
        Sub New()
        End Sub
        Public parent As Plot
        ReadOnly Property Text As String
            Get
                Return "theme_dark"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property
        Property IsEnabled As Boolean = True
        ReadOnly Property ToolTip As String
            Get
                Return "The dark cousin Of theme_light, With similar line sizes but a dark background. Useful To make thin coloured lines pop out."
            End Get
        End Property

        ''' <summary>
        ''' Defaults as in theme_classic, so the untouched call is theme_dark(base_size=12).
        ''' </summary>
        Property base_size As String = "12"
        Property base_family As String = ""

        Public ReadOnly Property RCode As String
            Get
                Dim Code As String = ""
                Code = Code & "theme_dark("
                If base_size <> "" Then Code = Code & "base_size=" & base_size & ", "
                If base_family <> "" Then Code = Code & "base_family=""" & base_family & """, "

                If Code.EndsWith(", ") Then
                    Code = Code.Substring(0, Code.Length - 2)
                End If

                Code = Code & ") + " & vbNewLine
                Return Code
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class theme_void
        Sub New()
        End Sub
        Public parent As Plot
        ReadOnly Property Text As String
            Get
                Return "theme_void"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/themes.png"
            End Get
        End Property
        Property IsEnabled As Boolean = True
        ReadOnly Property ToolTip As String
            Get
                Return "A completely empty theme."
            End Get
        End Property

        ''' <summary>
        ''' Defaults as in theme_classic, so the untouched call is theme_void(base_size=12).
        ''' </summary>
        Property base_size As String = "12"
        Property base_family As String = ""

        Public ReadOnly Property RCode As String
            Get
                Dim Code As String = ""
                Code = Code & "theme_void("
                If base_size <> "" Then Code = Code & "base_size=" & base_size & ", "
                If base_family <> "" Then Code = Code & "base_family=""" & base_family & """, "

                If Code.EndsWith(", ") Then
                    Code = Code.Substring(0, Code.Length - 2)
                End If

                Code = Code & ") + " & vbNewLine
                Return Code
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Line style for one theme element. A property holding "" is treated as not set and is left
    ''' out of the generated call.
    ''' </summary>
    <Serializable()>
    Public Class ggLine
        Sub New()
        End Sub
        Property IsBlank As Boolean = False
        Property colour As String = ""
        Property size As String = ""
        Property linetype As String = ""
        Property lineend As String = ""
        Property arrow As String = ""
        Property inherit_blank As String = ""

        ''' <summary>
        ''' True when the line is blanked or when any of colour, size, lineend or linetype is set.
        ''' arrow and inherit_blank do not count, so a line with only an arrow reports False even
        ''' though RCode still writes it. Not binds tighter than And, so only IsBlank is negated.
        ''' </summary>
        ReadOnly property IsDefined As Boolean
            get
                Dim bisdef As Boolean
                If Not IsBlank And
                    colour = "" And
                    size = "" And
                    lineend = "" And
                    linetype = "" Then
                    bisdef = False
                Else
                    bisdef = True
                End If
                Return bisdef
            End get

        End Property
        ''' <summary>
        ''' Produces element_blank() or element_line(...). Example: colour set to "red" with its
        ''' quotes and size "0.5" give element_line(colour="red", size=0.5).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Code As String = ""

                ' A blanked line ignores every other property.
                If IsBlank = True Then
                    Code = Code & "element_blank("
                Else
                    Code = Code & "element_line("

                    ' Only lineend is quoted here. colour, size, linetype and arrow are pasted as
                    ' they are, so each must already be a valid R expression, for example a colour
                    ' written with its own quotes.
                    If colour <> "" Then Code = Code & "colour=" & colour & ", "
                    If size <> "" Then Code = Code & "size=" & size & ", "
                    If lineend <> "" Then Code = Code & "lineend=""" & lineend & """, "
                    If linetype <> "" Then Code = Code & "linetype=" & linetype & ", "
                    If arrow <> "" Then Code = Code & "arrow=" & arrow & ", "
                    If inherit_blank <> "" Then Code = Code & "inherit.blank=" & inherit_blank & ", "

                End If

                ' If no argument was added, the text ends in "(" and nothing is trimmed, giving
                ' element_line().
                If Code.EndsWith(", ") Then
                    Code = Code.Substring(0, Code.Length - 2)
                End If
                Code = Code & ")"

                Return Code

            End Get
        End Property

    End Class


    ''' <summary>
    ''' Rectangle style used for backgrounds, borders and legend keys. As with ggLine, "" means not
    ''' set.
    ''' </summary>
    <Serializable()>
    Public Class ggRect
        Sub New()
        End Sub
        Property IsBlank As Boolean = False
        Property fill As String = ""
        Property colour As String = ""
        Property size As String = ""
        Property linetype As String = ""
        ''' <summary>
        ''' Unlike ggLine and ggText, inherit_blank starts as "FALSE". An untouched rect therefore
        ''' produces element_rect(inherit.blank=FALSE) rather than element_rect().
        ''' </summary>
        Property inherit_blank As String = "FALSE"
        ''' <summary>
        ''' inherit_blank is not checked, so its "FALSE" default does not make a rect count as
        ''' defined. Only IsBlank, fill, colour, size or linetype do.
        ''' </summary>
        ReadOnly property IsDefined As Boolean
            get
                Dim bisdef As Boolean
                If Not IsBlank and
                    colour = "" And
                    size = "" And
                    fill = "" And
                    linetype = "" Then
                    bisdef = False
                Else
                    bisdef = True
                End If
                Return bisdef
            End get
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim Code As String = ""
                ' A blanked rect gives element_blank() and drops fill and all other settings.
                If IsBlank = True Then
                    Code = Code & "element_blank("
                Else
                    Code = Code & "element_rect("

                    ' None of these values are quoted. fill and colour must carry their own quotes
                    ' when they are colour names.
                    If colour <> "" Then Code = Code & "colour=" & colour & ", "
                    If size <> "" Then Code = Code & "size=" & size & ", "
                    If fill <> "" Then Code = Code & "fill=" & fill & ", "
                    If linetype <> "" Then Code = Code & "linetype=" & linetype & ", "
                    If inherit_blank <> "" Then Code = Code & "inherit.blank=" & inherit_blank & ", "

                End If

                If Code.EndsWith(", ") Then
                    Code = Code.Substring(0, Code.Length - 2)
                End If
                Code = Code & ")"

                Return Code

            End Get
        End Property
    End Class

    ''' <summary>
    ''' Text style for titles, axis labels and legend text. As with ggLine, "" means not set.
    ''' </summary>
    <Serializable()>
    Public Class ggText
        Sub New()
        End Sub
        Property IsBlank As Boolean = False
        Property family As String = ""
        Property face As String = ""
        Property colour As String = ""
        Property size As String = ""
        Property hjust As String = ""
        Property vjust As String = ""
        Property angle As String = ""
        Property lineheight As String = ""
        Property margin As String = ""
        Property debug As String = ""
        Property inherit_blank As String = ""

        ''' <summary>
        ''' Every property except inherit_blank makes the text count as defined.
        ''' </summary>
        ReadOnly property IsDefined As Boolean
            get
                Dim bisdef As Boolean
                If Not IsBlank and
                    family = "" And
                    face = "" And
                    colour = "" And
                    size = "" And
                    hjust = "" And
                    vjust = "" And
                    angle = "" And
                    lineheight = "" And
                    margin = "" And
                    debug = "" Then
                    bisdef = False
                Else
                    bisdef = True
                End If
                Return bisdef
            End get

        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim Code As String = ""
                ' A blanked text element gives element_blank() and ignores all other settings.
                If IsBlank = True Then
                    Code = Code & "element_blank("
                Else
                    Code = Code & "element_text("

                    ' family is the only argument quoted here. face, colour and margin are pasted
                    ' raw, so a value such as a face name must include its own quotes, and margin
                    ' must be a complete R expression.
                    If family <> "" Then Code = Code & "family=""" & family & """, "
                    If face <> "" Then Code = Code & "face=" & face & ", "
                    If colour <> "" Then Code = Code & "colour=" & colour & ", "
                    If size <> "" Then Code = Code & "size=" & size & ", "

                    If hjust <> "" Then Code = Code & "hjust=" & hjust & ", "

                    If vjust <> "" Then Code = Code & "vjust=" & vjust & ", "
                    If angle <> "" Then Code = Code & "angle=" & angle & ", "
                    If lineheight <> "" Then Code = Code & "lineheight=" & lineheight & ", "
                    If margin <> "" Then Code = Code & "margin=" & margin & ", "
                    If debug <> "" Then Code = Code & "debug=" & debug & ", "
                    If inherit_blank <> "" Then Code = Code & "inherit.blank=" & inherit_blank & ", "

                End If

                If Code.EndsWith(", ") Then
                    Code = Code.Substring(0, Code.Length - 2)
                End If
                Code = Code & ")"

                Return Code

            End Get
        End Property
    End Class

    <Serializable()>
    Partial Public Class CustomTheme
        ''' <summary>
        ''' Settings of the user-edited theme. Every element property starts as its own new
        ''' instance, so none is Nothing unless it is replaced.
        ''' </summary>
        Sub New()
        End Sub
        Public parent As Plot
        ReadOnly Property Text As String
            Get
                ' "theme" is the R function name, in the same way that each preset's Text is its
                ' own function name.
                Return "theme"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/theme_edit.png"
            End Get
        End Property
        Property IsEnabled As Boolean = True
        ReadOnly Property ToolTip As String
            Get
                Return "Set theme elements"
            End Get
        End Property
        ''' <summary>
        ''' Style shared by line elements.
        ''' </summary>
        Property Line As ggLine = New ggLine

        Property rect As ggRect = New ggRect
        ''' <summary>
        ''' Visual Basic names are not case-sensitive, so a property called text would clash with
        ''' Text above. The leading underscore avoids that.
        ''' </summary>
        Property _text As ggText = New ggText
        ' Text candidates   
        Property title As ggText = New ggText

        ''' <summary>
        ''' Held as text like the other plain settings. An empty string is the starting value.
        ''' </summary>
        Property aspect_ratio As String = ""

        'Text candidates
        Property axis_title As ggText = New ggText


        'Text candidates
        Property axis_title_x As ggText = New ggText

        'Text candidates
        Property axis_title_x_top As ggText = New ggText


        'Text candidates
        Property axis_title_y As ggText = New ggText


        'Text candidates
        Property axis_title_y_right As ggText = New ggText


        'Text candidates
        Property axis_text As ggText = New ggText


        'Text candidates
        Property axis_text_x As ggText = New ggText


        'Text candidates
        Property axis_text_y As ggText = New ggText


        'Text candidates
        Property axis_text_x_top As ggText = New ggText


        'Text candidates
        Property axis_text_y_right As ggText = New ggText


        'Line candidates
        Property axis_ticks As ggLine = New ggLine


        'Line candidates
        Property axis_ticks_x As ggLine = New ggLine


        'Line candidates
        Property axis_ticks_y As ggLine = New ggLine


        'Line candidates
        Property axis_ticks_x_top As ggLine = New ggLine


        'Line candidates
        Property axis_ticks_y_right As ggLine = New ggLine


        ''' <summary>
        ''' Held as R text, like the other unit settings below.
        ''' </summary>
        Property axis_ticks_length As String = "" 'unit


        'Line candidates
        Property axis_line As ggLine = New ggLine


        'Line candidates
        Property axis_line_x As ggLine = New ggLine


        'Line candidates
        Property axis_line_y As ggLine = New ggLine


        'Rect candidates
        Property legend_background As ggRect = New ggRect

        'see legend-spacing
        Property legend_margin As String = ""
        'unit (e.g.,unit(0.5,"cm")). The amount of space between the legends.
        'but see legend.box.spacing.   
        Property legend_spacing As String = ""
        'The spacing between the plotting area and the legend. unit (e.g., unit(0.5,"cm")).
        Property legend_spacing_x As String = ""
        'Horizontal spacing between legends when legend.position="top" or "bottom".
        'See legend.spacing.y For up-down spacing. unit (e.g., unit(0.5,"cm")).   
        Property legend_spacing_y As String = ""
        'Vertical spacing between legends when legend.position="left" or "right".
        'See legend.spacing.x For left-right spacing. unit (e.g., unit(0.5,"cm")).

        'Rect candidates
        Property legend_key As ggRect = New ggRect


        ' (deprecated) Use defaults size for legend keys.
        Property legend_key_size As String = ""
        'unit (e.g., unit(1.2,"lines")). Use legend.key.width And legend.key.height.

        'see legend.key.size
        Property legend_key_height As String = ""
        'unit (e.g., unit(1.2,"lines")). Use legend.key.width And legend.key.height.

        'see legend.key.size
        Property legend_key_width As String = ""
        'unit (e.g., unit(1.2,"lines")). Use legend.key.width And legend.key.height.

        'Text candidates
        Property legend_text As ggText = New ggText


        Property legend_text_align As String = ""
        'NULL For automatic, 0 For left-aligned, and 1 for right-aligned. May also
        'specify numeric vector (to repeat)-useful in conjunction with guide_legend().

        'Text candidates
        Property legend_title As ggText = New ggText


        Property legend_title_align As String = ""
        'Same As "Text legend.text_align"
        Property legend_position As String = ""
        'mungeable-sting different options depending on location data hence
        '"mungeable". See also "Mungeable attributes" for relative positioning.
        '(e.g.,"none", "left", "right", "bottom", "top", Or Two-element numeric
        'vector) the default Is "right". Use a two-element vector To place inside
        'the plot panel. The major purpose of the legend.position option is to
        'generate values For the legend.justification and legend.box.just
        'properties but either can also be set explicitly to override these
        'settings. "none" implies that a legend With the requested title may be
        'displayed without the legend text, keys, And background To show which
        'variable the legend refers to.

        Property legend_direction As String = ""
        '"The layout of items in legends("horizontal"Or"vertical")
        Property legend_justification As String = ""
        ' "anchor point for positioning legend inside plot(" center" or two-element
        'numeric vector) or the position of Using the corresponding legend.position
        'To place the legend inside the plot panel. "center" Is the same as
        'c(0.5,0.5). If legend.position And legend.justification are the same, the
        'legend Is placed inside the plot panel at the specified position; "default"
        'means the same As "center". This justification Is also used For the default
        'legend.box.just setting. The result Of specifying the location Of the legend
        'using these two arguments may vary depending on other aspects of the theme.
        'Each can also be specified as part of the box.justification property but
        'these settings Override the box's setting.

        Property legend_box As String = ""
        '"arrangement Of multiple legends("horizontal" Or "vertical")"
        Property legend_box_just As String = ""
        '"justification Of each legend within the overall bounding
        'box, when there Is more than one legend(
        '"top", "bottom", "left", or "right")"
        Property legend_box_margin As String = ""
        ''unit (e.g., unit(1,"cm")). The margin around entire legend(s)."

        'Rect candidates
        Property legend_box_background As ggRect = New ggRect

        Property legend_box_spacing As String = ""
        'unit (e.g., unit(1,"cm")). The spacing between the plotting area And the
        'legend box.

        'Rect candidates
        Property panel_background As ggRect = New ggRect


        'Rect candidates
        Property panel_border As ggRect = New ggRect

        'see panel.spacing
        Property panel_spacing As String = ""
        'unit (e.g., unit(0.25,"npc")). If Not set, 5.5 points.
        Property panel_spacing_x As String = ""
        'unit (e.g., unit(0.5,"cm")). If Not set, 5.5 points.
        Property panel_spacing_y As String = ""
        'unit (e.g., unit(0.5,"cm")). If Not set, 5.5 points.

        'Line candidates
        Property panel_grid As ggLine = New ggLine


        'Line candidates
        Property panel_grid_major As ggLine = New ggLine


        'Line candidates
        Property panel_grid_minor As ggLine = New ggLine


        'Line candidates
        Property panel_grid_major_x As ggLine = New ggLine

        'Line candidates
        Property panel_grid_major_y As ggLine = New ggLine

        'Line candidates
        Property panel_grid_minor_x As ggLine = New ggLine

        'Line candidates
        Property panel_grid_minor_y As ggLine = New ggLine

        Property panel_ontop As String = ""
        'Option To place the panel in front of the data. Setting this To True
        'requires that the panel.background have a fill with some alpha less than
        'one Or a complete transparent fill. Ignored wf the panel was drawn before
        'the first shape.

        'Rect candidates
        Property plot_background As ggRect = New ggRect
    End Class

#End Region

End Class
