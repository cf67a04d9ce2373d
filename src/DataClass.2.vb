' Three serializable classes nested in DataClass hold the settings for a table, an image and a
' text object, and turn them into R source text through a read-only RCode property. Table builds a
' gridExtra-style tableGrob call whose theme argument nests bg_params, fg_params and padding lists
' for the core, colhead and rowhead parts. _Image reads a PNG from a file or URL and wraps it in a
' grid rasterGrob, and _Text builds a grid textGrob with an optional gpar. Most settings are
' strings pasted into the R text as they are, and an empty string means the argument is left out.
' RCode is rebuilt on every read and changes no state.
Imports System
Imports System.XML
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls

Partial Public Class DataClass

    ''' <summary>
    ''' Holds the R expression for the data, an optional filter, row and column labels, a theme
    ''' constructor name and public theme fields that RCode assembles into one assignment.
    ''' </summary>
    <Serializable> Public Class Table
        Private m_Name As String
        ''' <summary>
        ''' Only the name is set here. The other fields keep their initializers, so m_rows and
        ''' m_cols start as Nothing, and VB string comparison treats Nothing as "".
        ''' </summary>
        Sub New(ByVal Name As String)
            m_Name = Name
        End Sub

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        ''' <summary>
        ''' A fixed label for this object kind, the same for every instance.
        ''' </summary>
        ReadOnly Property Text As String
            Get
                Return "Table"
            End Get
        End Property
        ''' <summary>
        ''' A resource path to a 16-pixel icon shown for this object kind.
        ''' </summary>
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Controls/images/Table-icon_16.png"
            End Get
        End Property

        ''' <summary>
        ''' An R condition for subset(). An empty string means the data is used unfiltered.
        ''' </summary>
        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property
        ''' <summary>
        ''' An R expression for the data, placed unquoted as the first argument of tableGrob.
        ''' </summary>
        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Example: Data "df" and a DataFilter of "x &gt; 1 &amp;" plus a line break plus "y &lt;
        ''' 2" give "subset(df, x &gt; 1 &amp; y &lt; 2)". Line breaks become spaces, so the filter
        ''' stays on one line of R. This property does not check Data, and RCode reads it only when
        ''' Data is not empty.
        ''' </summary>
        ReadOnly Property DataFinal As String
            Get
                Dim str As String
                If DataFilter = "" Then
                    str = m_Data
                Else
                    str = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return str
            End Get
        End Property


        ''' <summary>
        ''' An R expression passed as rows=. When it is unset or empty, RCode leaves the argument
        ''' out because Nothing compares equal to "".
        ''' </summary>
        Private m_rows As String
        Property rows As String
            Get
                Return m_rows
            End Get
            Set(ByVal value As String)
                m_rows = value
            End Set
        End Property
        ''' <summary>
        ''' An R expression passed as cols=, with the same rule as rows for unset or empty values.
        ''' </summary>
        Private m_cols As String
        Property cols As String
            Get
                Return m_cols
            End Get
            Set(ByVal value As String)
                m_cols = value
            End Set
        End Property
        ''' <summary>
        ''' The name of the R function called to build the theme, as in theme=ttheme_default(...).
        ''' </summary>
        Private m_theme As String = "ttheme_default"
        Property theme As String
            Get
                Return m_theme
            End Get
            Set(ByVal value As String)
                m_theme = value
            End Set
        End Property


        ''' <summary>
        ''' Top-level theme arguments. Each string is inserted as an R expression and left out when
        ''' empty, except base_family, which gets quoted. The parse flag is written as TRUE or FALSE
        ''' in every case.
        ''' </summary>
        Public m_theme__base_size As String = ""
        Public m_theme__base_colour As String = ""
        Public m_theme__base_family As String = ""
        Public m_theme__parse As Boolean = False
        Public m_theme__padding As String = ""

        ''' <summary>
        ''' Fields for the core = list(bg_params = list(...), fg_params = list(...), padding=...)
        ''' part of the theme. Only the fontfamily value is wrapped in quotes.
        ''' </summary>
        Public m_theme_core_padding As String = ""
        Public m_theme_core_bg_params_col As String = ""
        Public m_theme_core_bg_params_fill As String = ""
        Public m_theme_core_bg_params_alpha As String = ""
        Public m_theme_core_bg_params_lty As String = ""
        Public m_theme_core_bg_params_lwd As String = ""
        Public m_theme_core_fg_params_parse As Boolean = False
        Public m_theme_core_fg_params_col As String = ""
        Public m_theme_core_fg_params_fontsize As String = ""
        Public m_theme_core_fg_params_fontfamily As String = ""
        Public m_theme_core_fg_params_fontface As String = ""
        Public m_theme_core_fg_params_rot As String = ""
        Public m_theme_core_fg_params_hjust As String = ""
        Public m_theme_core_fg_params_x As String = ""
        Public m_theme_core_fg_params_vjust As String = ""
        Public m_theme_core_fg_params_y As String = ""
        Public m_theme_core_fg_params_alpha As String = ""
        Public m_theme_core_fg_params_lineheight As String = ""

        ''' <summary>
        ''' Fields for the colhead list, laid out the same way as the core fields.
        ''' </summary>
        Public m_theme_colhead_padding As String = ""
        Public m_theme_colhead_bg_params_col As String = ""
        Public m_theme_colhead_bg_params_fill As String = ""
        Public m_theme_colhead_bg_params_alpha As String = ""
        Public m_theme_colhead_bg_params_lty As String = ""
        Public m_theme_colhead_bg_params_lwd As String = ""
        Public m_theme_colhead_fg_params_parse As Boolean = False
        Public m_theme_colhead_fg_params_col As String = ""
        Public m_theme_colhead_fg_params_fontsize As String = ""
        Public m_theme_colhead_fg_params_fontfamily As String = ""
        Public m_theme_colhead_fg_params_fontface As String = ""
        Public m_theme_colhead_fg_params_rot As String = ""
        Public m_theme_colhead_fg_params_hjust As String = ""
        Public m_theme_colhead_fg_params_x As String = ""
        Public m_theme_colhead_fg_params_vjust As String = ""
        Public m_theme_colhead_fg_params_y As String = ""
        Public m_theme_colhead_fg_params_alpha As String = ""
        Public m_theme_colhead_fg_params_lineheight As String = ""

        ''' <summary>
        ''' Fields for the rowhead list, laid out the same way as the core fields.
        ''' </summary>
        Public m_theme_rowhead_padding As String = ""
        Public m_theme_rowhead_bg_params_col As String = ""
        Public m_theme_rowhead_bg_params_fill As String = ""
        Public m_theme_rowhead_bg_params_alpha As String = ""
        Public m_theme_rowhead_bg_params_lty As String = ""
        Public m_theme_rowhead_bg_params_lwd As String = ""
        Public m_theme_rowhead_fg_params_parse As Boolean = False
        Public m_theme_rowhead_fg_params_col As String = ""
        Public m_theme_rowhead_fg_params_fontsize As String = ""
        Public m_theme_rowhead_fg_params_fontfamily As String = ""
        Public m_theme_rowhead_fg_params_fontface As String = ""
        Public m_theme_rowhead_fg_params_rot As String = ""
        Public m_theme_rowhead_fg_params_hjust As String = ""
        Public m_theme_rowhead_fg_params_x As String = ""
        Public m_theme_rowhead_fg_params_vjust As String = ""
        Public m_theme_rowhead_fg_params_y As String = ""
        Public m_theme_rowhead_fg_params_alpha As String = ""
        Public m_theme_rowhead_fg_params_lineheight As String = ""


        ''' <summary>
        ''' Output starts with optional font registration lines, followed by one "Name&lt;-
        ''' tableGrob(...)" assignment with no trailing newline. Every argument is appended with a
        ''' trailing ", ", and each list's last separator is trimmed before its closing parenthesis.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim code As String = ""


                'Setting font
                If m_theme__base_family <> "" And m_theme__base_family <> "serif" And m_theme__base_family <> "sans" And m_theme__base_family <> "mono" Then
                    ' A family gets a windowsFonts mapping line when it is not empty and not one
                    ' of R's generic serif, sans or mono. A family named in several fields gets
                    ' one line per field. The lines go before the grob line so the names are
                    ' mapped before the theme uses them.
                    code &= "windowsFonts(""" & m_theme__base_family & """=windowsFont(""" & m_theme__base_family & """)) " & vbNewLine
                End If
                If m_theme_colhead_fg_params_fontfamily <> "" And m_theme_colhead_fg_params_fontfamily <> "serif" And m_theme_colhead_fg_params_fontfamily <> "sans" And m_theme_colhead_fg_params_fontfamily <> "mono" Then
                    code &= "windowsFonts(""" & m_theme_colhead_fg_params_fontfamily & """=windowsFont(""" & m_theme_colhead_fg_params_fontfamily & """)) " & vbNewLine
                End If
                If m_theme_core_fg_params_fontfamily <> "" And m_theme_core_fg_params_fontfamily <> "serif" And m_theme_core_fg_params_fontfamily <> "sans" And m_theme_core_fg_params_fontfamily <> "mono" Then
                    code &= "windowsFonts(""" & m_theme_core_fg_params_fontfamily & """=windowsFont(""" & m_theme_core_fg_params_fontfamily & """)) " & vbNewLine
                End If
                If m_theme_rowhead_fg_params_fontfamily <> "" And m_theme_rowhead_fg_params_fontfamily <> "serif" And m_theme_rowhead_fg_params_fontfamily <> "sans" And m_theme_rowhead_fg_params_fontfamily <> "mono" Then
                    code &= "windowsFonts(""" & m_theme_rowhead_fg_params_fontfamily & """=windowsFont(""" & m_theme_rowhead_fg_params_fontfamily & """)) " & vbNewLine
                End If

                ' Name is pasted unquoted as the assignment target.
                code &= Name & "<- tableGrob("
                ' The data, with any subset applied, becomes the first, positional argument.
                If Data <> "" Then code &= DataFinal & ", "
                If rows <> "" Then code &= "rows=" & rows & ", "
                If cols <> "" Then code &= "cols=" & cols & ", "

                'Theme
                Dim strTheme As String = ""
                ' strTheme is built separately and then added to code as a single argument.
                strTheme = "theme=" & theme & "("
                If m_theme__base_size <> "" Then strTheme &= "base_size=" & m_theme__base_size & ", "
                If m_theme__base_colour <> "" Then strTheme &= "base_colour=" & m_theme__base_colour & ", "
                If m_theme__base_family <> "" Then strTheme &= "base_family=""" & m_theme__base_family & """, "
                ' parse is written whether true or false, so the top-level theme arguments are
                ' never empty.
                If m_theme__parse = True Then
                    strTheme &= "parse=TRUE, "
                Else
                    strTheme &= "parse=FALSE, "
                End If
                If m_theme__padding <> "" Then strTheme &= "padding=" & m_theme__padding & ", "


                ' Example: with only the fill field set to "grey90" in quotes, this gives
                ' bg_params = list(fill="grey90"). With no fields set, the string ends in "list("
                ' and not ", ", so nothing is trimmed and list() is produced.
                strTheme &= "core = list(bg_params = list("
                If m_theme_core_bg_params_col <> "" Then strTheme &= "col=" & m_theme_core_bg_params_col & ", "
                If m_theme_core_bg_params_fill <> "" Then strTheme &= "fill=" & m_theme_core_bg_params_fill & ", "
                If m_theme_core_bg_params_alpha <> "" Then strTheme &= "alpha=" & m_theme_core_bg_params_alpha & ", "
                If m_theme_core_bg_params_lty <> "" Then strTheme &= "lty=" & m_theme_core_bg_params_lty & ", "
                If m_theme_core_bg_params_lwd <> "" Then strTheme &= "lwd=" & m_theme_core_bg_params_lwd & ", "
                ' Removes only the separator after the last bg_params item before the list is
                ' closed.
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                strTheme &= "), "

                strTheme &= "fg_params = list("
                ' parse is always present, so fg_params never comes out empty and the trim below
                ' always removes a real separator.
                If m_theme_core_fg_params_parse = True Then
                    strTheme &= "parse=TRUE, "
                Else
                    strTheme &= "parse=FALSE, "
                End If
                If m_theme_core_fg_params_col <> "" Then strTheme &= "col=" & m_theme_core_fg_params_col & ", "
                If m_theme_core_fg_params_fontsize <> "" Then strTheme &= "fontsize=" & m_theme_core_fg_params_fontsize & ", "
                ' fontfamily is the only fg_params value wrapped in quotes. The other values must
                ' already be valid R expressions.
                If m_theme_core_fg_params_fontfamily <> "" Then strTheme &= "fontfamily=""" & m_theme_core_fg_params_fontfamily & """, "
                If m_theme_core_fg_params_fontface <> "" Then strTheme &= "fontface=" & m_theme_core_fg_params_fontface & ", "
                If m_theme_core_fg_params_rot <> "" Then strTheme &= "rot=" & m_theme_core_fg_params_rot & ", "
                If m_theme_core_fg_params_hjust <> "" Then strTheme &= "hjust=" & m_theme_core_fg_params_hjust & ", "
                If m_theme_core_fg_params_x <> "" Then strTheme &= "x=" & m_theme_core_fg_params_x & ", "
                If m_theme_core_fg_params_vjust <> "" Then strTheme &= "vjust=" & m_theme_core_fg_params_vjust & ", "
                If m_theme_core_fg_params_y <> "" Then strTheme &= "y=" & m_theme_core_fg_params_y & ", "
                If m_theme_core_fg_params_alpha <> "" Then strTheme &= "alpha=" & m_theme_core_fg_params_alpha & ", "
                If m_theme_core_fg_params_lineheight <> "" Then strTheme &= "lineheight=" & m_theme_core_fg_params_lineheight & ", "
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                strTheme &= "), "

                ' Core padding comes after the two nested lists. If it is empty, the trim on the
                ' next line removes the ", " left after fg_params.
                If m_theme_core_padding <> "" Then strTheme &= "padding=" & m_theme_core_padding & ", "
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                ' Closes core = list( and leaves ", " before colhead.
                strTheme &= "), "

                ' Same structure as core: bg_params, then fg_params, then optional padding.
                strTheme &= "colhead = list(bg_params = list("
                If m_theme_colhead_bg_params_col <> "" Then strTheme &= "col=" & m_theme_colhead_bg_params_col & ", "
                If m_theme_colhead_bg_params_fill <> "" Then strTheme &= "fill=" & m_theme_colhead_bg_params_fill & ", "
                If m_theme_colhead_bg_params_alpha <> "" Then strTheme &= "alpha=" & m_theme_colhead_bg_params_alpha & ", "
                If m_theme_colhead_bg_params_lty <> "" Then strTheme &= "lty=" & m_theme_colhead_bg_params_lty & ", "
                If m_theme_colhead_bg_params_lwd <> "" Then strTheme &= "lwd=" & m_theme_colhead_bg_params_lwd & ", "
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                strTheme &= "), "
                strTheme &= "fg_params = list("
                ' parse is written as TRUE or FALSE in every case, as in core.
                If m_theme_colhead_fg_params_parse = True Then
                    strTheme &= "parse=TRUE, "
                Else
                    strTheme &= "parse=FALSE, "
                End If
                If m_theme_colhead_fg_params_col <> "" Then strTheme &= "col=" & m_theme_colhead_fg_params_col & ", "
                If m_theme_colhead_fg_params_fontsize <> "" Then strTheme &= "fontsize=" & m_theme_colhead_fg_params_fontsize & ", "
                ' Only the family is quoted, matching the core handling.
                If m_theme_colhead_fg_params_fontfamily <> "" Then strTheme &= "fontfamily=""" & m_theme_colhead_fg_params_fontfamily & """, "
                If m_theme_colhead_fg_params_fontface <> "" Then strTheme &= "fontface=" & m_theme_colhead_fg_params_fontface & ", "
                If m_theme_colhead_fg_params_rot <> "" Then strTheme &= "rot=" & m_theme_colhead_fg_params_rot & ", "
                If m_theme_colhead_fg_params_hjust <> "" Then strTheme &= "hjust=" & m_theme_colhead_fg_params_hjust & ", "
                If m_theme_colhead_fg_params_x <> "" Then strTheme &= "x=" & m_theme_colhead_fg_params_x & ", "
                If m_theme_colhead_fg_params_vjust <> "" Then strTheme &= "vjust=" & m_theme_colhead_fg_params_vjust & ", "
                If m_theme_colhead_fg_params_y <> "" Then strTheme &= "y=" & m_theme_colhead_fg_params_y & ", "
                If m_theme_colhead_fg_params_alpha <> "" Then strTheme &= "alpha=" & m_theme_colhead_fg_params_alpha & ", "
                If m_theme_colhead_fg_params_lineheight <> "" Then strTheme &= "lineheight=" & m_theme_colhead_fg_params_lineheight & ", "
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                strTheme &= "), "
                If m_theme_colhead_padding <> "" Then strTheme &= "padding=" & m_theme_colhead_padding & ", "
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                ' Closes colhead = list( and leaves ", " before rowhead.
                strTheme &= "), "

                ' Same structure as core, but it is the last list in the theme.
                strTheme &= "rowhead = list(bg_params = list("
                If m_theme_rowhead_bg_params_col <> "" Then strTheme &= "col=" & m_theme_rowhead_bg_params_col & ", "
                If m_theme_rowhead_bg_params_fill <> "" Then strTheme &= "fill=" & m_theme_rowhead_bg_params_fill & ", "
                If m_theme_rowhead_bg_params_alpha <> "" Then strTheme &= "alpha=" & m_theme_rowhead_bg_params_alpha & ", "
                If m_theme_rowhead_bg_params_lty <> "" Then strTheme &= "lty=" & m_theme_rowhead_bg_params_lty & ", "
                If m_theme_rowhead_bg_params_lwd <> "" Then strTheme &= "lwd=" & m_theme_rowhead_bg_params_lwd & ", "
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                strTheme &= "), "
                strTheme &= "fg_params = list("
                If m_theme_rowhead_fg_params_parse = True Then
                    strTheme &= "parse=TRUE, "
                Else
                    strTheme &= "parse=FALSE, "
                End If
                If m_theme_rowhead_fg_params_col <> "" Then strTheme &= "col=" & m_theme_rowhead_fg_params_col & ", "
                If m_theme_rowhead_fg_params_fontsize <> "" Then strTheme &= "fontsize=" & m_theme_rowhead_fg_params_fontsize & ", "
                ' Only the family is quoted, matching the core handling.
                If m_theme_rowhead_fg_params_fontfamily <> "" Then strTheme &= "fontfamily=""" & m_theme_rowhead_fg_params_fontfamily & """, "
                If m_theme_rowhead_fg_params_fontface <> "" Then strTheme &= "fontface=" & m_theme_rowhead_fg_params_fontface & ", "
                If m_theme_rowhead_fg_params_rot <> "" Then strTheme &= "rot=" & m_theme_rowhead_fg_params_rot & ", "
                If m_theme_rowhead_fg_params_hjust <> "" Then strTheme &= "hjust=" & m_theme_rowhead_fg_params_hjust & ", "
                If m_theme_rowhead_fg_params_x <> "" Then strTheme &= "x=" & m_theme_rowhead_fg_params_x & ", "
                If m_theme_rowhead_fg_params_vjust <> "" Then strTheme &= "vjust=" & m_theme_rowhead_fg_params_vjust & ", "
                If m_theme_rowhead_fg_params_y <> "" Then strTheme &= "y=" & m_theme_rowhead_fg_params_y & ", "
                If m_theme_rowhead_fg_params_alpha <> "" Then strTheme &= "alpha=" & m_theme_rowhead_fg_params_alpha & ", "
                If m_theme_rowhead_fg_params_lineheight <> "" Then strTheme &= "lineheight=" & m_theme_rowhead_fg_params_lineheight & ", "
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                strTheme &= "), "
                If m_theme_rowhead_padding <> "" Then strTheme &= "padding=" & m_theme_rowhead_padding & ", "
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)
                ' Two parentheses here: one closes rowhead = list( and the other closes the theme
                ' constructor call.
                strTheme &= ")), "


                ' Example with no fields set: strTheme now ends "rowhead = list(bg_params =
                ' list(), fg_params = list(parse=FALSE)))".
                If strTheme.EndsWith(", ") Then strTheme = strTheme.Substring(0, strTheme.Length - 2)


                code &= strTheme & ", "
                ' The ", " added on the line above is trimmed straight away, so the theme is the
                ' last argument. Example: "t1<- tableGrob(df, theme=ttheme_default(parse=FALSE,
                ' core = ...)))) ".
                If code.EndsWith(", ") Then code = code.Substring(0, code.Length - 2)
                code &= ") "
                Return code
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Produces three R lines: load grid, read the PNG into a variable named Name, then replace
    ''' that variable with a rasterGrob wrapping the pixel array. Name is therefore reused for both
    ''' values.
    ''' </summary>
    <Serializable> Public Class _Image
        Private m_Name As String
        Sub New(ByVal Name As String)
            m_Name = Name
        End Sub

        ''' <summary>
        ''' The name is used unquoted as the R variable name for both the pixel array and the grob.
        ''' </summary>
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "Image"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Controls/images/image_16.png"
            End Get
        End Property

        ''' <summary>
        ''' A file path or URL, inserted between R double quotes as a string literal.
        ''' </summary>
        Private m_FileName As String = ""
        Public Property FileName As String
            Get
                Return m_FileName
            End Get
            Set(ByVal value As String)
                m_FileName = value
            End Set
        End Property

        ''' <summary>
        ''' Chooses whether FileName is fetched with RCurl::getURLContent or read directly as a
        ''' local path by png::readPNG.
        ''' </summary>
        Private m_isURL As Boolean = False
        Public Property isURL As Boolean
            Get
                Return m_isURL
            End Get
            Set(ByVal value As Boolean)
                m_isURL = value
            End Set
        End Property

        ReadOnly Property RCode As String
            Get
                Dim code As String = ""
                ' Requiring grid inside suppressMessages loads the package that provides
                ' rasterGrob without printing startup messages.
                code = "suppressMessages(require(grid))" & vbNewLine
                If isURL Then
                    code &= Name & "<-png::readPNG(RCurl::getURLContent(""" & FileName & """))" & vbNewLine
                Else
                    code &= Name & "<-png::readPNG(""" & FileName & """) " & vbNewLine
                End If

                ' Overwrites the array variable with the grob. Unlike Table, this output ends with
                ' a newline.
                code &= Name & "<-rasterGrob(" & Name & ", interpolate=TRUE) " & vbNewLine
                Return code
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Holds a label expression, positioning fields and font fields, and RCode turns them into a
    ''' grid textGrob assignment with an optional gp=gpar(...) argument.
    ''' </summary>
    <Serializable> Public Class _Text
        Private m_Name As String
        Sub New(ByVal Name As String)
            m_Name = Name
        End Sub

        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "Text"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Controls/images/label_16.png"
            End Get
        End Property

        ''' <summary>
        ''' Inserted unquoted as an R expression, so literal text needs its own quotes. The field
        ''' starts as Nothing, which compares equal to "", so the label= argument is left out until
        ''' it is set.
        ''' </summary>
        Private m_Label As String
        Public Property Label As String
            Get
                Return m_Label
            End Get
            Set(ByVal value As String)
                m_Label = value
            End Set
        End Property

        ''' <summary>
        ''' Public fields holding R expressions. An empty string leaves the argument out, and only
        ''' fontfamily is quoted in the output.
        ''' </summary>
        Public x As String = ""
        Public y As String = ""
        Public hjust As String = ""
        Public vjust As String = ""
        Public rot As String = ""
        ''' <summary>
        ''' Written as check.overlap=TRUE or FALSE in every case, so the argument list is never
        ''' empty.
        ''' </summary>
        Public check_overlap As Boolean = False
        Public col As String = ""
        Public alpha As String = ""
        Public fontsize As String = ""
        Public fontfamily As String = ""
        Public fontface As String = ""
        Public lineheight As String = ""


        ReadOnly Property RCode As String
            Get
                Dim code As String = ""

                ' Output begins with loading grid, then an optional font mapping, then the
                ' textGrob assignment, which ends with no newline.
                code = "suppressMessages(require(grid))" & vbNewLine
                ' Same rule as Table: only non-generic family names get a windowsFonts mapping.
                If fontfamily <> "" And fontfamily <> "serif" And fontfamily <> "sans" And fontfamily <> "mono" Then
                    code &= "windowsFonts(""" & fontfamily & """=windowsFont(""" & fontfamily & """)) " & vbNewLine
                End If
                code &= Name & "<-textGrob("
                If Label <> "" Then code &= "label=" & Label & ", "
                If x <> "" Then code &= "x=" & x & ", "
                If y <> "" Then code &= "y=" & y & ", "
                If hjust <> "" Then code &= "hjust=" & hjust & ", "
                If vjust <> "" Then code &= "vjust=" & vjust & ", "
                If rot <> "" Then code &= "rot=" & rot & ", "
                If check_overlap = True Then
                    code &= "check.overlap=TRUE, "
                Else
                    code &= "check.overlap=FALSE, "
                End If

                ' The graphical parameters are collected in their own gpar() string. Example: col
                ' set to "red" in quotes and fontsize set to 12 give gp=gpar(col="red",
                ' fontsize=12).
                Dim gp As String = "gpar("
                If col <> "" Then gp &= "col=" & col & ", "
                If alpha <> "" Then gp &= "alpha=" & alpha & ", "
                If fontsize <> "" Then gp &= "fontsize=" & fontsize & ", "
                If fontfamily <> "" Then gp &= "fontfamily=""" & fontfamily & """, "
                If fontface <> "" Then gp &= "fontface=" & fontface & ", "
                If lineheight <> "" Then gp &= "lineheight=" & lineheight & ", "
                If gp.EndsWith(", ") Then gp = gp.Substring(0, gp.Length - 2)
                gp &= ") "
                ' The comparison with the exact text "gpar() " leaves gp out when no graphical
                ' field is set.
                If gp <> "gpar() " Then code &= "gp=" & gp & ", "

                ' Removes the separator after the last argument, which is at least check.overlap,
                ' before the call is closed.
                If code.EndsWith(", ") Then code = code.Substring(0, code.Length - 2)
                code &= ") "

                Return code
            End Get
        End Property

    End Class

End Class
