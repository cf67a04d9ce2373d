' Holds four serializable option classes nested in DataClass: a text paragraph, a grid
' arrangement, a figure annotation and a GGally pairs plot. Each one turns its options into one R
' assignment through a read-only RCode property. Options are kept as raw R text and pasted
' unquoted unless the code adds quotes. An empty string means the argument is left out. The grid
' and annotation classes look names up in My.Application.lst_Plot and read each match's Text tag
' to choose how to reference it. Every RCode appends "arg, " pieces and then cuts the last ", "
' before closing the call.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class DataClass

    ' === TextParagraph
    <Serializable()> _
    Public Class _TextParagraph
        ''' <summary>
        ''' Pasted unquoted on the left of the "&lt;-" in RCode, so it must be a valid R variable
        ''' name. The grid and annotation lookups compare lst_Plot entries' Name against the names
        ''' the user typed.
        ''' </summary>
        Private m_Name As String
        ''' <summary>
        ''' Each option starts as "", which RCode treats as "not set". Values are pasted verbatim as
        ''' R expressions, so literal text in Content needs its own R quotes.
        ''' </summary>
        Private m_content As String = ""
        Private m_color As String = ""
        Private m_size As String = ""
        Private m_face As String = ""
        Private m_family As String = ""
        Private m_lineheight As String = ""

        Public Sub New(Name As String)
            m_Name = Name
        End Sub

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed type tag. _grid_layout and _Annotation select on these exact strings to decide how
        ''' a referenced element is emitted.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "TextParagraph"
            End Get
        End Property

        ''' <summary>
        ''' Pack URI of the element's icon resource; it is not used by RCode.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Controls/images/text_16.png"
            End Get
        End Property

        Public Property Content As String
            Get
                Return m_content
            End Get
            Set(value As String)
                m_content = value
            End Set
        End Property

        Public Property color As String
            Get
                Return m_color
            End Get
            Set(value As String)
                m_color = value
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


        Public Property face As String
            Get
                Return m_face
            End Get
            Set(value As String)
                m_face = value
            End Set
        End Property


        Public Property family As String
            Get
                Return m_family
            End Get
            Set(value As String)
                m_family = value
            End Set
        End Property


        Public Property lineheight As String
            Get
                Return m_lineheight
            End Get
            Set(value As String)
                m_lineheight = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the package load line, an optional font registration line, then
        ''' "Name&lt;-ggparagraph(args) ". Example: Name "p1", Content ""Hi"", size "12" gives
        ''' "suppressMessages(require(ggpubr))", a line break, then "p1&lt;-ggparagraph("Hi",
        ''' size=12) ".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R_Code As String = ""

                R_Code = "suppressMessages(require(ggpubr))" & vbCrLf

                ' Only font names other than the three R generic families are registered with
                ' windowsFonts, so the family argument written below resolves to a Windows font.
                ' serif, sans and mono need no registration.
                If family <> "" And family <> "serif" And family <> "sans" And family <> "mono" Then
                    R_Code &= "windowsFonts(""" & family & """=windowsFont(""" & family & """)) " & vbCrLf
                End If
                ' Name is inserted as-is on the left of the assignment.
                R_Code &= Name & "<-ggparagraph("

                If Content <> "" Then R_Code &= Content & ", "
                If color <> "" Then R_Code &= "color=" & color & ", "
                If size <> "" Then R_Code &= "size=" & size & ", "
                ' family is the only option wrapped in quotes here, because it is a font name
                ' rather than an R expression. color, size, face and lineheight go in raw.
                If family <> "" Then R_Code &= "family=""" & family & """, "
                If face <> "" Then R_Code &= "face=" & face & ", "
                If lineheight <> "" Then R_Code &= "lineheight=" & lineheight & ", "

                ' Every argument ends with ", ", and only the last one is cut. When no option is
                ' set, the text ends in "ggparagraph(", nothing is cut, and the call closes empty.
                If R_Code.EndsWith(", ") Then R_Code = R_Code.Substring(0, R_Code.Length - 2)
                R_Code &= ") "


                Return R_Code
            End Get
        End Property
    End Class


    ' === Grid_layout
    <Serializable()> _
    Public Class _grid_layout
        Private m_Name As String
        ''' <summary>
        ''' Comma-separated names of the elements to arrange, as typed by the user; RCode resolves
        ''' each name separately.
        ''' </summary>
        Private m_Plots As String = ""
        Private m_ncol As String = ""
        Private m_nrow As String = ""
        Private m_labels As String = ""
        ''' <summary>
        ''' align, widths, heights and legend start non-empty, so RCode emits them unless they are
        ''' cleared. ncol, nrow and labels start empty and are omitted by default.
        ''' </summary>
        Private m_align As String = "none"
        Private m_widths As String = "1"
        Private m_heights As String = "1"
        Private m_legend As String = "none"
        ''' <summary>
        ''' Unlike the string options, this flag is written in both states, as TRUE or FALSE.
        ''' </summary>
        Private m_common_legend As Boolean = False

        Public Sub New(Name As String)
            m_Name = Name
        End Sub

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        ''' <summary>
        ''' The lookups pass an element tagged "GridPanel" by name, so one grid can be nested in
        ''' another grid or in an annotation.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "GridPanel"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Controls/images/grid_layout_16.png"
            End Get
        End Property

        Public Property Plots As String
            Get
                Return m_Plots
            End Get
            Set(value As String)
                m_Plots = value
            End Set
        End Property

        Public Property ncol As String
            Get
                Return m_ncol
            End Get
            Set(value As String)
                m_ncol = value
            End Set
        End Property

        Public Property nrow As String
            Get
                Return m_nrow
            End Get
            Set(value As String)
                m_nrow = value
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property

        Public Property align As String
            Get
                Return m_align
            End Get
            Set(value As String)
                m_align = value
            End Set
        End Property

        Public Property widths As String
            Get
                Return m_widths
            End Get
            Set(value As String)
                m_widths = value
            End Set
        End Property

        Public Property heights As String
            Get
                Return m_heights
            End Get
            Set(value As String)
                m_heights = value
            End Set
        End Property

        Public Property legend As String
            Get
                Return m_legend
            End Get
            Set(value As String)
                m_legend = value
            End Set
        End Property

        Public Property common_legend As Boolean
            Get
                Return m_common_legend
            End Get
            Set(value As Boolean)
                m_common_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Builds "Name&lt;-ggarrange(plots, options) ". Example: Plots "a, t", where lst_Plot
        ''' holds "a" tagged Plot and "t" tagged Table, with default options, gives
        ''' "g&lt;-ggarrange(a, as_ggplot(t), align="none", widths=1, heights=1, legend="none",
        ''' common.legend=FALSE) ".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R_Code As String = ""

                R_Code = "suppressMessages(require(ggpubr))" & vbCrLf

                R_Code &= Name & "<-ggarrange("

                ' treat plots
                If Plots <> "" Then
                    Dim Arg_str As String = ""
                    ' The split is on commas only, so each piece is taken as one name. An R
                    ' expression that contains commas would be cut into several pieces.
                    Dim plots_splitted As String() = Me.m_Plots.Split(","c)

                    For x = 0 To plots_splitted.Length - 1
                        ' All spaces are removed, including inner ones. Pieces that end up empty,
                        ' such as those from ",," or a trailing comma, are skipped entirely.
                        Dim p As String = plots_splitted(x).Replace(" ", "") ' clear string
                        If p <> "" Then
                            Dim find As Boolean = False
                            ' Linear scan of lst_Plot. The first entry whose Name equals the piece
                            ' decides its form, and the loop exits there.
                            For y = 0 To My.Application.lst_Plot.Count - 1
                                If My.Application.lst_Plot(y).Name = p Then
                                    Dim class_type As String = My.Application.lst_Plot(y).Text
                                    Dim call_name As String = ""

                                    ' Table, Image and Text elements are wrapped in as_ggplot so
                                    ' that ggarrange gets plot objects. A Pairs element is printed
                                    ' inside grid::grid.grabExpr so its drawing is captured before
                                    ' wrapping. Plot, TextParagraph, GridPanel and Annotation
                                    ' elements are passed by name. Any other tag leaves call_name
                                    ' empty.
                                    Select Case class_type
                                        Case "Plot"
                                            call_name = p
                                        Case "Table"
                                            call_name = "as_ggplot(" & p & ")"
                                        Case "Image"
                                            call_name = "as_ggplot(" & p & ")"
                                        Case "Text"
                                            call_name = "as_ggplot(" & p & ")"
                                        Case "Pairs"
                                            call_name = "as_ggplot(grid::grid.grabExpr(print(" & p & ")))"
                                        Case "TextParagraph"
                                            call_name = p
                                        Case "GridPanel"
                                            call_name = p
                                        Case "Annotation"
                                            call_name = p
                                    End Select

                                    ' With an unknown tag, find stays False, and the branch below
                                    ' appends the bare name. The result is the same as a
                                    ' pass-by-name match.
                                    If call_name <> "" Then
                                        If Arg_str = "" Then
                                            Arg_str = call_name
                                        Else
                                            Arg_str &= ", " & call_name
                                        End If
                                        find = True
                                    End If

                                    Exit For
                                End If
                            Next
                            ' A name with no lst_Plot entry is passed through unchanged, so a
                            ' plain R object in the session can still be arranged.
                            If find = False Then
                                If Arg_str = "" Then
                                    Arg_str = p
                                Else
                                    Arg_str &= ", " & p
                                End If
                            End If
                        End If
                    Next
                    ' Arg_str is empty only when every piece was blank, as with Plots " , ". In
                    ' that case the raw Plots text is pasted as typed.
                    If Arg_str <> "" Then 'new formed string
                        R_Code &= Arg_str & ", "
                    Else ' initial string
                        R_Code &= Plots & ", "
                    End If

                End If


                ' arguments
                If ncol <> "" Then R_Code &= "ncol=" & ncol & ", "
                ' nrow, labels, widths and heights go in raw, so vectors such as c(1,2) or
                ' c("A","B") are written exactly as entered.
                If nrow <> "" Then R_Code &= "nrow=" & nrow & ", "
                If labels <> "" Then R_Code &= "labels=" & labels & ", "
                ' align and legend are quoted as R strings, so only the bare word is stored, e.g.
                ' none or bottom.
                If align <> "" Then R_Code &= "align=""" & align & """, "
                If widths <> "" Then R_Code &= "widths=" & widths & ", "
                If heights <> "" Then R_Code &= "heights=" & heights & ", "
                If legend <> "" Then R_Code &= "legend=""" & legend & """, "
                ' Because common.legend is always the last argument, the argument list is never
                ' empty.
                If common_legend = True Then
                    R_Code &= "common.legend=TRUE, "
                Else
                    R_Code &= "common.legend=FALSE, "
                End If

                ' Since common.legend always comes last, this cut always removes its trailing ",
                ' ".
                If R_Code.EndsWith(", ") Then R_Code = R_Code.Substring(0, R_Code.Length - 2)
                R_Code &= ") "


                Return R_Code
            End Get
        End Property
    End Class

    ' === Annotation
    <Serializable()> _
    Public Class _Annotation
        ''' <summary>
        ''' These fields have no initializer and start as Nothing. In VB, Nothing compares equal to
        ''' "", so the "&lt;&gt; """ checks in RCode treat unset options exactly like empty ones.
        ''' </summary>
        Private m_Name As String
        Private m_Visual As String
        Private m_fig_lab As String
        ''' <summary>
        ''' The only preset option. RCode emits fig.lab.pos=c("top.left") even when no fig_lab is
        ''' set, unless this value is cleared.
        ''' </summary>
        Private m_fig_lab_pos As String = "top.left"
        Private m_fig_lab_size As String
        Private m_fig_lab_face As String
        Private m_top As String
        Private m_bottom As String
        Private m_left As String
        Private m_right As String

        Public Sub New(Name As String)
            m_Name = Name
        End Sub

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "Annotation"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Controls/images/annotation_16.png"
            End Get
        End Property

        ''' <summary>
        ''' Name of the single element to annotate. RCode resolves it the same way the grid resolves
        ''' each of its plots.
        ''' </summary>
        Public Property Visual As String
            Get
                Return m_Visual
            End Get
            Set(value As String)
                m_Visual = value
            End Set
        End Property

        Public Property fig_lab As String
            Get
                Return m_fig_lab
            End Get
            Set(value As String)
                m_fig_lab = value
            End Set
        End Property


        Public Property fig_lab_pos As String
            Get
                Return m_fig_lab_pos
            End Get
            Set(value As String)
                m_fig_lab_pos = value
            End Set
        End Property


        Public Property fig_lab_size As String
            Get
                Return m_fig_lab_size
            End Get
            Set(value As String)
                m_fig_lab_size = value
            End Set
        End Property


        Public Property fig_lab_face As String
            Get
                Return m_fig_lab_face
            End Get
            Set(value As String)
                m_fig_lab_face = value
            End Set
        End Property

        Public Property top As String
            Get
                Return m_top
            End Get
            Set(value As String)
                m_top = value
            End Set
        End Property


        Public Property bottom As String
            Get
                Return m_bottom
            End Get
            Set(value As String)
                m_bottom = value
            End Set
        End Property


        Public Property left As String
            Get
                Return m_left
            End Get
            Set(value As String)
                m_left = value
            End Set
        End Property

        Public Property right As String
            Get
                Return m_right
            End Get
            Set(value As String)
                m_right = value
            End Set
        End Property

        ''' <summary>
        ''' Builds "Name&lt;-annotate_figure(visual, options) ". Example: Visual "pr", tagged Pairs
        ''' in lst_Plot, and top ""T"" give
        ''' "x&lt;-annotate_figure(as_ggplot(grid::grid.grabExpr(print(pr))), top="T",
        ''' fig.lab.pos=c("top.left")) ".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim R_Code As String = ""

                R_Code = "suppressMessages(require(ggpubr))" & vbCrLf
                R_Code &= Name & "<-annotate_figure("


                ' Visual
                If Visual <> "" Then
                    ' As in the grid layout, spaces are removed before the name is looked up
                    ' and emitted.
                    Dim arg_str As String = Visual.Replace(" ", "")
                    ' found marks whether lst_Plot had an entry for the name. call_name holds the
                    ' form chosen from that entry's tag.
                    Dim found As Boolean = False
                    Dim call_name As String = ""
                    ' The first entry with a matching Name wins. An unknown tag falls back to the
                    ' bare name at the "If call_name = """ line, so a match always yields a
                    ' non-empty call_name.
                    For y = 0 To My.Application.lst_Plot.Count - 1
                        If My.Application.lst_Plot(y).Name = arg_str Then
                            Dim class_type As String = My.Application.lst_Plot(y).Text

                            Select Case class_type
                                Case "Plot"
                                    call_name = arg_str
                                Case "Table"
                                    call_name = "as_ggplot(" & arg_str & ")"
                                Case "Image"
                                    call_name = "as_ggplot(" & arg_str & ")"
                                Case "Text"
                                    call_name = "as_ggplot(" & arg_str & ")"
                                Case "Pairs"
                                    call_name = "as_ggplot(grid::grid.grabExpr(print(" & arg_str & ")))"
                                Case "TextParagraph"
                                    call_name = arg_str
                                Case "GridPanel"
                                    call_name = arg_str
                                Case "Annotation"
                                    call_name = arg_str
                            End Select

                            If call_name = "" Then call_name = arg_str
                            found = True
                            Exit For

                        End If
                    Next
                    ' A name missing from lst_Plot is emitted as typed, with its spaces already
                    ' removed.
                    If found = True Then
                        R_Code &= call_name & ", "
                    Else
                        R_Code &= arg_str & ", "
                    End If
                End If

                ' arguments
                If top <> "" Then R_Code &= "top=" & top & ", "
                ' top, bottom, left, right, fig_lab, fig_lab_size and fig_lab_face are pasted raw,
                ' so text labels must be written as R expressions, such as quoted strings.
                If bottom <> "" Then R_Code &= "bottom=" & bottom & ", "
                If left <> "" Then R_Code &= "left=" & left & ", "
                If right <> "" Then R_Code &= "right=" & right & ", "
                If fig_lab <> "" Then R_Code &= "fig.lab=" & fig_lab & ", "
                ' Only the position is quoted and wrapped in c(...), so the stored value is a bare
                ' word such as top.left.
                If fig_lab_pos <> "" Then R_Code &= "fig.lab.pos=c(""" & fig_lab_pos & """), "
                If fig_lab_size <> "" Then R_Code &= "fig.lab.size=" & fig_lab_size & ", "
                If fig_lab_face <> "" Then R_Code &= "fig.lab.face=" & fig_lab_face & ", "

                ' If Visual is empty and every option is unset, including fig_lab_pos, the text
                ' ends in "annotate_figure(" and nothing is cut.
                If R_Code.EndsWith(", ") Then R_Code = R_Code.Substring(0, R_Code.Length - 2)
                R_Code &= ") "
                Return R_Code
            End Get
        End Property
    End Class

    ' === Pairs
    <Serializable()> _
    Partial Public Class _Pairs
        ''' <summary>
        ''' Pasted on the left of " &lt;- " in RCode, and the name the grid and annotation lookups
        ''' find in lst_Plot.
        ''' </summary>
        Private m_Name As String

        ' general
        Private m_DataFilter As String = ""
        ''' <summary>
        ''' Data is the R data frame expression. DataFilter, when set, turns it into a subset call
        ''' through DataFinal.
        ''' </summary>
        Private m_Data As String = ""
        Private m_columns As String = ""
        Private m_Alpha As String = ""
        Private m_Colour As String = ""
        Private m_Fill As String = ""
        Private m_Size As String = ""
        Private m_Group As String = ""
        Private m_IsSized As Boolean = False
        Private m_SizeUnit As String = "px" '  "mm", "cm", "in", "px",
        Private m_Size_Witdh As Double
        Private m_Size_Heigth As Double

        Private m_title As String = ""
        Private m_xlab As String = ""
        Private m_ylab As String = ""
        ''' <summary>
        ''' These defaults are already R text: quoted strings or NULL. RCode pastes them unchanged
        ''' and emits them unless they are cleared to "".
        ''' </summary>
        Private m_axisLabels As String = """show"""
        Private m_columnLabels As String = ""
        Private m_labeller As String = """label_value"""
        Private m_switch As String = "NULL"
        Private m_showStrips As String = "NULL"
        Private m_legend As String = "NULL"
        ''' <summary>
        ''' Initialised from the number 15, which VB converts to the string "15".
        ''' </summary>
        Private m_cardinality_threshold As String = 15
        Private m_IsThemeApplied As Boolean = False
        ''' <summary>
        ''' Its RCode is appended after the ggpairs call only when IsThemeApplied is True.
        ''' </summary>
        Private m_Theme As New CustomTheme

        ' plot settings
        Public m_IsLower_Continuous As Boolean = False
        ''' <summary>
        ''' Each m_Is flag pairs with the _Mode and _Plot fields of the same name to form one panel
        ''' part for PanelArg. Only parts whose flag is set appear in the upper, lower or diag list.
        ''' The diagonal has no combo part.
        ''' </summary>
        Public m_IsLower_Combo As Boolean = False
        Public m_IsLower_Discrete As Boolean = False
        Public m_IsLower_NA As Boolean = False
        Public m_IsUpper_Continuous As Boolean = False
        Public m_IsUpper_Combo As Boolean = False
        Public m_IsUpper_Discrete As Boolean = False
        Public m_IsUpper_NA As Boolean = False
        Public m_IsDiag_Continuous As Boolean = False
        Public m_IsDiag_Discrete As Boolean = False
        Public m_IsDiag_NA As Boolean = False

        ' arguments
        Public m_IsLower_Continuous_Mode As String = "points"
        ''' <summary>
        ''' Modes are written as quoted strings, e.g. combo="facethist". The mode "Custom Plot"
        ''' instead builds a function from the matching _Plot field.
        ''' </summary>
        Public m_IsLower_Combo_Mode As String = "facethist"
        Public m_IsLower_Discrete_Mode As String = "facetbar"
        Public m_IsLower_NA_Mode As String = "na"
        Public m_IsUpper_Continuous_Mode As String = "cor"
        Public m_IsUpper_Combo_Mode As String = "box_no_facet"
        Public m_IsUpper_Discrete_Mode As String = "facetbar"
        Public m_IsUpper_NA_Mode As String = "na"
        Public m_IsDiag_Continuous_Mode As String = "densityDiag"
        Public m_IsDiag_Discrete_Mode As String = "barDiag"
        Public m_IsDiag_NA_Mode As String = "naDiag"

        ' get stored_code
        Public m_IsLower_Continuous_Plot As New Plot("pairs_panel")
        ''' <summary>
        ''' Every part owns its own Plot instance, and all are constructed with "pairs_panel". RCode
        ''' reads their Objects only when the part's mode is "Custom Plot".
        ''' </summary>
        Public m_IsLower_Combo_Plot As New Plot("pairs_panel")
        Public m_IsLower_Discrete_Plot As New Plot("pairs_panel")
        Public m_IsLower_NA_Plot As New Plot("pairs_panel")
        Public m_IsUpper_Continuous_Plot As New Plot("pairs_panel")
        Public m_IsUpper_Combo_Plot As New Plot("pairs_panel")
        Public m_IsUpper_Discrete_Plot As New Plot("pairs_panel")
        Public m_IsUpper_NA_Plot As New Plot("pairs_panel")
        Public m_IsDiag_Continuous_Plot As New Plot("pairs_panel")
        Public m_IsDiag_Discrete_Plot As New Plot("pairs_panel")
        Public m_IsDiag_NA_Plot As New Plot("pairs_panel")


        Public Sub New(Name As String)
            m_Name = Name
        End Sub

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                ' The lookups in _grid_layout and _Annotation wrap an element with this tag in
                ' grid::grid.grabExpr(print(...)) before as_ggplot.
                Return "Pairs"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Controls/images/pairs_16.png"
            End Get
        End Property

        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Inserts the filter as the second argument of subset and replaces CRLF line breaks with
        ''' spaces so the call stays on one line. Example: Data "df" and DataFilter "x &gt; 1" CRLF
        ''' "&amp; y &lt; 2" give "subset(df, x &gt; 1 &amp; y &lt; 2)". Bare LF breaks are not
        ''' replaced.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
            End Get
        End Property


        Public Property columns As String
            Get
                Return m_columns
            End Get
            Set(value As String)
                m_columns = value
            End Set
        End Property

        Public Property Alpha As String
            Get
                Return m_Alpha
            End Get
            Set(value As String)
                m_Alpha = value
            End Set
        End Property

        Public Property Colour As String
            Get
                Return m_Colour
            End Get
            Set(value As String)
                m_Colour = value
            End Set
        End Property

        Public Property Fill As String
            Get
                Return m_Fill
            End Get
            Set(value As String)
                m_Fill = value
            End Set
        End Property

        Public Property Size As String
            Get
                Return m_Size
            End Get
            Set(value As String)
                m_Size = value
            End Set
        End Property

        Public Property Group As String
            Get
                Return m_Group
            End Get
            Set(value As String)
                m_Group = value
            End Set
        End Property


        Public Property IsSized As Boolean
            Get
                Return m_IsSized
            End Get
            Set(value As Boolean)
                m_IsSized = value
            End Set
        End Property

        Public Property SizeUnit As String
            Get
                Return m_SizeUnit
            End Get
            Set(value As String)
                m_SizeUnit = value
            End Set
        End Property

        Public Property Size_Width As Double
            Get
                Return m_Size_Witdh
            End Get
            Set(value As Double)
                m_Size_Witdh = value
            End Set
        End Property

        Public Property Size_Heigth As Double
            Get
                Return m_Size_Heigth
            End Get
            Set(value As Double)
                m_Size_Heigth = value
            End Set
        End Property


        Public Property title As String
            Get
                Return m_title
            End Get
            Set(value As String)
                m_title = value
            End Set
        End Property

        Public Property xlab As String
            Get
                Return m_xlab
            End Get
            Set(value As String)
                m_xlab = value
            End Set
        End Property

        Public Property ylab As String
            Get
                Return m_ylab
            End Get
            Set(value As String)
                m_ylab = value
            End Set
        End Property

        Public Property axisLabels As String
            Get
                Return m_axisLabels
            End Get
            Set(value As String)
                m_axisLabels = value
            End Set
        End Property

        Public Property columnLabels As String
            Get
                Return m_columnLabels
            End Get
            Set(value As String)
                m_columnLabels = value
            End Set
        End Property

        Public Property labeller As String
            Get
                Return m_labeller
            End Get
            Set(value As String)
                m_labeller = value
            End Set
        End Property

        Public Property switch As String
            Get
                Return m_switch
            End Get
            Set(value As String)
                m_switch = value
            End Set
        End Property

        Public Property showStrips As String
            Get
                Return m_showStrips
            End Get
            Set(value As String)
                m_showStrips = value
            End Set
        End Property

        Public Property legend As String
            Get
                Return m_legend
            End Get
            Set(value As String)
                m_legend = value
            End Set
        End Property

        Public Property cardinality_threshold As String
            Get
                Return m_cardinality_threshold
            End Get
            Set(value As String)
                m_cardinality_threshold = value
            End Set
        End Property

        Public Property IsThemeApplied As Boolean
            Get
                Return m_IsThemeApplied
            End Get
            Set(value As Boolean)
                m_IsThemeApplied = value
            End Set
        End Property
        Public Property Theme As CustomTheme
            Get
                Return m_Theme
            End Get
            Set(value As CustomTheme)
                m_Theme = value
            End Set
        End Property

        ''' <summary>
        ''' Assigns the pairs plot to Name: Name &lt;- GGally::ggpairs(...), plus the theme when
        ''' IsThemeApplied. The settings are pasted raw (the defaults above already are R text),
        ''' and empty ones are left out. upper, lower and diag list only the parts whose m_Is flag
        ''' is set. Nothing is printed; RenderPlot writes Name on its own line for that.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim c As String = Name & " <- GGally::ggpairs("
                ' With Data empty, no data argument is written at all, not even a bare "data=".
                If Data <> "" Then c &= "data=" & DataFinal & ", "

                ' Aesthetics are gathered in the order colour, fill, alpha, size, group, then
                ' wrapped in aes. Example: Colour "grp" and Alpha "0.5" give
                ' "mapping=aes(colour=grp, alpha=0.5), ". When no aesthetic is set, mapping is
                ' omitted.
                Dim m As String = ""
                If Colour <> "" Then m &= "colour=" & Colour & ", "
                If Fill <> "" Then m &= "fill=" & Fill & ", "
                If Alpha <> "" Then m &= "alpha=" & Alpha & ", "
                If Size <> "" Then m &= "size=" & Size & ", "
                If Group <> "" Then m &= "group=" & Group & ", "
                If m <> "" Then c &= "mapping=aes(" & m.Substring(0, m.Length - 2) & "), "

                If columns <> "" Then c &= "columns=" & columns & ", "
                If title <> "" Then c &= "title=" & title & ", "

                ' Each PanelArg result ends in ", ", so the Substring removes the final separator
                ' only. Example: only m_IsUpper_Continuous set, with its default mode, gives
                ' "upper=list(continuous="cor"), ".
                Dim upper As String = PanelArg("continuous", m_IsUpper_Continuous, m_IsUpper_Continuous_Mode, m_IsUpper_Continuous_Plot) &
                    PanelArg("combo", m_IsUpper_Combo, m_IsUpper_Combo_Mode, m_IsUpper_Combo_Plot) &
                    PanelArg("discrete", m_IsUpper_Discrete, m_IsUpper_Discrete_Mode, m_IsUpper_Discrete_Plot) &
                    PanelArg("na", m_IsUpper_NA, m_IsUpper_NA_Mode, m_IsUpper_NA_Plot)
                If upper <> "" Then c &= "upper=list(" & upper.Substring(0, upper.Length - 2) & "), "
                Dim lower As String = PanelArg("continuous", m_IsLower_Continuous, m_IsLower_Continuous_Mode, m_IsLower_Continuous_Plot) &
                    PanelArg("combo", m_IsLower_Combo, m_IsLower_Combo_Mode, m_IsLower_Combo_Plot) &
                    PanelArg("discrete", m_IsLower_Discrete, m_IsLower_Discrete_Mode, m_IsLower_Discrete_Plot) &
                    PanelArg("na", m_IsLower_NA, m_IsLower_NA_Mode, m_IsLower_NA_Plot)
                If lower <> "" Then c &= "lower=list(" & lower.Substring(0, lower.Length - 2) & "), "
                ' The diagonal list takes only continuous, discrete and na entries, matching the
                ' flags that exist for it.
                Dim diag As String = PanelArg("continuous", m_IsDiag_Continuous, m_IsDiag_Continuous_Mode, m_IsDiag_Continuous_Plot) &
                    PanelArg("discrete", m_IsDiag_Discrete, m_IsDiag_Discrete_Mode, m_IsDiag_Discrete_Plot) &
                    PanelArg("na", m_IsDiag_NA, m_IsDiag_NA_Mode, m_IsDiag_NA_Plot)
                If diag <> "" Then c &= "diag=list(" & diag.Substring(0, diag.Length - 2) & "), "

                ' With the defaults, axisLabels through cardinality_threshold are all non-empty
                ' and are emitted. So c normally ends in ", " here, and the cut below applies.
                If xlab <> "" Then c &= "xlab=" & xlab & ", "
                If ylab <> "" Then c &= "ylab=" & ylab & ", "
                If axisLabels <> "" Then c &= "axisLabels=" & axisLabels & ", "
                If columnLabels <> "" Then c &= "columnLabels=" & columnLabels & ", "
                If labeller <> "" Then c &= "labeller=" & labeller & ", "
                If switch <> "" Then c &= "switch=" & switch & ", "
                If showStrips <> "" Then c &= "showStrips=" & showStrips & ", "
                If legend <> "" Then c &= "legend=" & legend & ", "
                If cardinality_threshold <> "" Then c &= "cardinality_threshold=" & cardinality_threshold & ", "
                If c.EndsWith(", ") Then c = c.Substring(0, c.Length - 2)
                c &= ")"

                ' CustomTheme.RCode ends in " + " and a line break, which is cut again.
                If IsThemeApplied Then c &= " + " & Theme.RCode
                ' Without a theme, c ends in ")", and neither the trim nor the "+" check changes
                ' it.
                c = c.TrimEnd()
                If c.EndsWith("+") Then c = c.Substring(0, c.Length - 1).TrimEnd()
                Return c
            End Get
        End Property

        ''' <summary>
        ''' One entry of an upper, lower or diag list, "kind=value, ", or "" when the part is not
        ''' set. The value is the quoted mode, e.g. continuous="points", or for "Custom Plot" a
        ''' function drawing the enabled layers of the part's plot on the panel's data and
        ''' mapping.
        ''' </summary>
        Private Function PanelArg(kind As String, isSet As Boolean, mode As String, panel As Plot) As String
            ' An unset part contributes nothing, so it does not appear in its list.
            If Not isSet Then Return ""
            ' Any mode other than the exact text "Custom Plot" is quoted as a GGally panel name.
            ' Example: ("continuous", True, "points", …) gives continuous="points", .
            If mode <> "Custom Plot" Then Return kind & "=""" & mode & """, "
            ' The function header ends in " + " and a line break. Each enabled layer's RCode is
            ' appended after it, and disabled objects are skipped.
            Dim f As String = "function(data, mapping, ...) ggplot(data=data, mapping=mapping) + " & vbCrLf
            For Each obj In panel.Objects
                If obj.IsEnabled Then f &= obj.RCode
            Next
            ' The trailing "+" and whitespace after the last layer are removed. If no object is
            ' enabled, the header's own "+" is cut, leaving "function(data, mapping, ...)
            ' ggplot(data=data, mapping=mapping)".
            f = f.TrimEnd()
            If f.EndsWith("+") Then f = f.Substring(0, f.Length - 1).TrimEnd()
            Return kind & "=" & f & ", "
        End Function

    End Class

End Class
