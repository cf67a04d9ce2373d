Imports System.Xml.Serialization
Imports System.Windows
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class DataClass


    Partial Public Class geom_label_repel
        '  adaption of geom_text to avoid overlapping text
        ''' <summary>
        ''' IsEnabled is only stored. RCode writes the full call whatever its value, so a caller
        ''' that wants to skip a disabled layer must check this itself.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' This is stored bare because RCode adds the quotes. An empty string drops the stat
        ''' argument.
        ''' </summary>
        Private m_stat As String = "identity"
        Private m_parse As Boolean = False
        '  If TRUE, the labels will be parsed into expressions and displayed as described in ?plotmath
        '  parse	If TRUE, the labels will be parsed into expressions and displayed as described in ?plotmath
        Private m_box_padding As String = ""
        '  Amount of padding around label. Defaults to 0.25.
        Private m_label_padding As String = ""
        '  Amount of padding around label. Defaults to 0.25.
        Private m_point_padding As String = ""
        '  Amount of padding around points. Defaults to 0.
        Private m_label_r As String = ""
        '  Radius of rounded corners. Defaults to 0.15.
        Private m_label_size As String = "0.25"
        '  Size of label border, in mm.
        Private m_segment_colour As String = ""
        '  Colour of label bounding box background. Defaults to white.
        Private m_segment_size As String = "0.5"
        '  Size of label border, in mm.
        Private m_segment_alpha As String = ""
        '  Alpha of label border, in mm.
        Private m_min_segment_length As String = ""
        '  Lines shorter than this are not drawn.
        Private m_arrow As String = ""
        '  If specified, adds an arrow to the bounding box. To specify arrows, use grid::arrow.	specification(arrow = arrow(length = unit(0.03, "npc")))
        Private m_force As String = 1
        '  Force of repulsion between overlapping text labels. Defaults to 1.
        Private m_max_iter As String = 2000
        '  Maximum number of iterations to try to resolve overlaps. Defaults to 2000.
        Private m_nudge_x As String = 0
        '  Horizontal nudge. hjust argument to ggplot::geom_text.
        Private m_nudge_y As String = 0
        '  Vertical nudge. vjust argument to ggplot::geom_text.
        Private m_na_rm As Boolean = False
        '  If FALSE (the default), removes missing values with a warning. If TRUE removes missing values silently.
        Private m_show_legend As String = ""
        '  include dropdown     To date, overlapping TRUE FALSE NA
        '  logical. Should this layer be included in the legends? NA, the default, includes if any aesthetics are mapped. FALSE never includes, and TRUE always includes. It can also be a named logical vector to finely select the aesthetics to display.
        Private m_inherit_aes As Boolean = True
        '  If FALSE, overrides the default aesthetics, rather than combining with them. This is most useful for helper functions that define both data and aesthetics and shouldn’t inherit behaviour from the default plot specification, e.g. annotation_borders.


        Public Sub New(ByVal par As Plot)
            ' parent is set before aes is built, so the layer passed to geom_aes already holds its
            ' plot.
            parent = par
            ' The string is the key geom_aes receives for this layer type. It is not the R
            ' function name.
            aes = New geom_aes("label_repel", Me)
        End Sub
        ''' <summary>
        ''' Display name only. RCode writes its own function name and does not read this.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return "geom_label_repel"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                ' This is a WPF pack path to an image built as a resource into the Norvetix
                ' assembly. Renaming or moving the file breaks the icon at run time without a
                ' compile error.
                Return "/Norvetix;component/Images/geom_label_repel.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip() As String
            Get
                Return "geom_label_repel draws a rectangle underneath the text, making it easier to read. The text labels repel away from each other and away from the data points."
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
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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
        Public Property parse() As Boolean
            Get
                Return m_parse
            End Get
            Set(ByVal value As Boolean)
                m_parse = value
            End Set
        End Property
        Public Property box_padding() As String
            Get
                Return m_box_padding
            End Get
            Set(ByVal value As String)
                m_box_padding = value
            End Set
        End Property
        Public Property label_padding() As String
            Get
                Return m_label_padding
            End Get
            Set(ByVal value As String)
                m_label_padding = value
            End Set
        End Property
        Public Property point_padding() As String
            Get
                Return m_point_padding
            End Get
            Set(ByVal value As String)
                m_point_padding = value
            End Set
        End Property
        Public Property label_r() As String
            Get
                Return m_label_r
            End Get
            Set(ByVal value As String)
                m_label_r = value
            End Set
        End Property
        Public Property label_size() As String
            Get
                Return m_label_size
            End Get
            Set(ByVal value As String)
                m_label_size = value
            End Set
        End Property
        Public Property segment_colour() As String
            Get
                Return m_segment_colour
            End Get
            Set(ByVal value As String)
                m_segment_colour = value
            End Set
        End Property
        Public Property segment_size() As String
            Get
                Return m_segment_size
            End Get
            Set(ByVal value As String)
                m_segment_size = value
            End Set
        End Property
        Public Property segment_alpha() As String
            Get
                Return m_segment_alpha
            End Get
            Set(ByVal value As String)
                m_segment_alpha = value
            End Set
        End Property
        Public Property min_segment_length() As String
            Get
                Return m_min_segment_length
            End Get
            Set(ByVal value As String)
                m_min_segment_length = value
            End Set
        End Property
        Public Property arrow() As String
            Get
                Return m_arrow
            End Get
            Set(ByVal value As String)
                m_arrow = value
            End Set
        End Property
        Public Property force() As String
            Get
                Return m_force
            End Get
            Set(ByVal value As String)
                m_force = value
            End Set
        End Property
        Public Property max_iter() As String
            Get
                Return m_max_iter
            End Get
            Set(ByVal value As String)
                m_max_iter = value
            End Set
        End Property
        Public Property nudge_x() As String
            Get
                Return m_nudge_x
            End Get
            Set(ByVal value As String)
                m_nudge_x = value
            End Set
        End Property
        Public Property nudge_y() As String
            Get
                Return m_nudge_y
            End Get
            Set(ByVal value As String)
                m_nudge_y = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        Public ReadOnly Property RCode() As String
            Get
                'usage
                'geom_text(mapping = NULL, data = NULL, stat = "identity", position = "identity", parse = FALSE, ..., nudge_x = 0, nudge_y = 0, check_overlap = FALSE, na.rm = FALSE, show.legend = NA, inherit.aes = TRUE)
                'arguments
                'mapping
                'Set of aesthetic mappings created by aes or aes_. If specified and inherit.aes = TRUE (the default), it is combined with the default mapping at the top level of the plot. You must supply mapping if there is no plot mapping.

                'data
                'The data to be displayed in this layer. There are three options:

                'If NULL, the default, the data is inherited from the plot data as specified in the call to ggplot.

                'A data.frame, or other object, will override the plot data. All objects will be fortified to produce a data frame. See fortify for which variables will be created.

                'A function will be called with a single argument, the plot data. The return value must be a data.frame., and will be used as the layer data.

                'stat
                'The statistical transformation to use on the data for this layer, as a string.

                'position
                'Position adjustment, either as a string, or the result of a call to a position adjustment function.

                'parse
                'If TRUE, the labels will be parsed into expressions and displayed as described in ?plotmath

                '   ...	Other arguments passed on to layer. These are often aesthetics, used to set an aesthetic to a fixed value, like colour = "red" or size = 3. They may also be parameters to the paired geom/stat.
                'box.padding	Amount of padding around label. Defaults to 0.25.
                'label.padding	Amount of padding around label. Defaults to 0.25.
                'point.padding	Amount of padding around points. Defaults to 0.
                'label.r	Radius of rounded corners. Defaults to 0.15.
                'label.size	Size of label border, in mm.
                'label.segment_colour	Colour of label bounding box background. Defaults to white.
                'segment.size	Size of label border, in mm.
                'segment.alpha	Alpha of label border, in mm.
                'arrow	If specified, adds an arrow to the bounding box. To specify arrows, use grid::arrow.	arrow = arrow(length = unit(0.03, "npc"))
                'force	Force of repulsion between overlapping text labels. Defaults to 1.
                'max_iter	Maximum number of iterations to try to resolve overlaps. Defaults to 2000.
                'nudge_x	Horizontal nudge. hjust argument to ggplot::geom_text.
                'nudge_y	Vertical nudge. vjust argument to ggplot::geom_text.
                'check_overlap	If TRUE, text that overlaps previous text in the same layer will not be plotted. check_overlap happens at draw time and in the order of the data. Therefore data should be arranged by the label column before calling geom_text.
                'na.rm	If FALSE (the default), removes missing values with a warning. If TRUE removes missing values silently.
                'show.legend	logical. Should this layer be included in the legends? NA, the default, includes if any aesthetics are mapped. FALSE never includes, and TRUE always includes. It can also be a named logical vector to finely select the aesthetics to display.
                'inherit.aes
                'If FALSE, overrides the default aesthetics, rather than combining with them. This is most useful for helper functions that define both data and aesthetics and shouldn’t inherit behaviour from the default plot specification, e.g. annotation_borders.
                'box_padding
                'Amount of padding around label. Defaults to 0.25.
                'label_padding
                'Amount of padding around label. Defaults to 0.25.
                'point_padding
                'Amount of padding around points. Defaults to 0.
                'label_r
                'Radius of rounded corners. Defaults to 0.15.
                'label_size
                'Size of label border, in mm.
                'segment_colour
                'Colour of label bounding box background. Defaults to white.
                'min_segment_length
                'Lines shorter than this are not drawn. Defaults to 0.5.
                'arrow
                'If specified, adds an arrow to the bounding box. To specify arrows, use grid::arrow.
                'max_iter
                'Maximum number of iterations to try to resolve overlaps. Defaults to 2000.
                'nudge_x
                'Horizontal nudge. hjust argument to ggplot::geom_text.
                'nudge_y
                'Vertical nudge. vjust argument to ggplot::geom_text.

                Dim s As String = ""

                ' The call is package-qualified, so the script only needs ggrepel installed, not
                ' attached with library().
                s = s & "ggrepel::geom_label_repel("

                ' Data is tested, but DataFinal is what gets written. When Data is empty, no data
                ' argument appears and the layer uses the data given to ggplot().
                If aes.Data <> "" Then
                    s = s & "data=" & aes.DataFinal & ", "
                End If
                Dim aesProperties As String = aes.GetAESProperties
                If aesProperties <> "" Then
                    s = s & "aes(" & aesProperties
                    ' This cuts the separator left after the last mapping. For example, aes(x=a,
                    ' y=b, becomes aes(x=a, y=b before the bracket closes. Text that does not end
                    ' in ", " is kept whole.
                    If s.EndsWith(", ") Then
                        s = s.Substring(0, s.Length - 2)
                    End If
                    s = s & "), "
                End If
                Dim nonAesProperties As String = aes.GetNonAESProperties
                ' This text is added with no separator of its own, so it must already end in ", ".
                ' Otherwise the stat argument runs straight into it.
                If nonAesProperties <> "" Then
                    s = s & nonAesProperties
                End If

                ' The stat name is wrapped in double quotes here, so it must be stored bare. For
                ' example, identity gives stat="identity". An empty stat leaves the argument out.
                If stat <> "" Then
                    s = s & "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                ' parse, na.rm and inherit.aes are always written as TRUE or FALSE. The script
                ' never relies on R's defaults for these three.
                If parse Then
                    s = s & "parse=TRUE, "
                Else
                    s = s & "parse=FALSE, "
                End If
                ' Each of these settings is inserted exactly as typed, without quotes, and only
                ' when non-empty. An empty field leaves the argument out so R's default applies. A
                ' colour therefore needs its own R quotes, and arrow needs a whole R call, not a
                ' flag.
                If box_padding <> "" Then s = s & "box.padding=" & box_padding & ", "
                If point_padding <> "" Then s = s & "point.padding=" & point_padding & ", "
                If segment_colour <> "" Then s = s & "segment.colour=" & segment_colour & ", "
                ' segment_size starts non-empty from its numeric initialiser, so segment.size is
                ' written unless the field is cleared.
                If segment_size <> "" Then s = s & "segment.size=" & segment_size & ", "
                If segment_alpha <> "" Then s = s & "segment.alpha=" & segment_alpha & ", "
                If label_padding <> "" Then s = s & "label.padding=" & label_padding & ", "
                If label_r <> "" Then s = s & "label.r=" & label_r & ", "
                ' label_size starts as "0.25", so label.size=0.25 is written unless the field is
                ' cleared.
                If label_size <> "" Then s = s & "label.size=" & label_size & ", "
                If min_segment_length <> "" Then s = s & "min.segment.length=" & min_segment_length & ", "
                If arrow <> "" Then s = s & "arrow=" & arrow & ", "
                ' force, max_iter, nudge_x and nudge_y get their text from the numeric field
                ' initialisers. With untouched settings, force=1, max.iter=2000, nudge_x=0 and
                ' nudge_y=0 are always written.
                If force <> "" Then s = s & "force=" & force & ", "
                If max_iter <> "" Then s = s & "max.iter=" & max_iter & ", "
                ' The field names use _ throughout. The R names written here switch to dots
                ' (box.padding, max.iter, min.segment.length), except nudge_x and nudge_y, which
                ' keep the underscore.
                If nudge_x <> "" Then s = s & "nudge_x=" & nudge_x & ", "
                If nudge_y <> "" Then s = s & "nudge_y=" & nudge_y & ", "
                If na_rm Then
                    s = s & "na.rm=TRUE, "
                Else
                    s = s & "na.rm=FALSE, "
                End If
                ' show_legend is written unquoted, so TRUE, FALSE and NA reach R as logicals. An
                ' empty value leaves show.legend out and R's default applies.
                If show_legend <> "" Then s = s & "show.legend=" & show_legend & ", "
                If inherit_aes Then
                    s = s & "inherit.aes=TRUE, "
                Else
                    s = s & "inherit.aes=FALSE, "
                End If

                ' inherit.aes is always written and always leaves a trailing ", ". That separator
                ' is cut here, just before the call is closed.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                ' Each layer ends in " + " and a line break, so the script builder must add
                ' another term after the last layer, or the R expression is incomplete. The next
                ' layer's text can follow directly.
                s = s & ") + " & vbNewLine

                Return s

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggridges::geom_density_ridges_gradient. The call is built the same way as in
    ''' geom_label_repel, with panel_scaling and gradient_lwd added.
    ''' </summary>
    <System.Serializable()> Public Class geom_density_ridges_gradient
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' Default stat, written as stat="density_ridges" unless changed or cleared.
        ''' </summary>
        Private m_stat As String = "density_ridges"
        Private m_panel_scaling As Boolean = True
        ''' <summary>
        ''' Starts non-empty, so gradient_lwd=0.5 is written unless the field is cleared.
        ''' </summary>
        Private m_gradient_lwd As String = "0.5"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Public Sub New(ByVal par As Plot)
            ' parent is set before aes is built, so the layer passed to geom_aes already holds its
            ' plot.
            parent = par
            aes = New geom_aes("density_ridges_gradient", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_density_ridges_gradient"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_joy_gradient.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Plot Joyplots With Fill Gradients Along The X Axis"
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
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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
        Public Property panel_scaling() As Boolean
            Get
                Return m_panel_scaling
            End Get
            Set(ByVal value As Boolean)
                m_panel_scaling = value
            End Set
        End Property
        Public Property gradient_lwd() As String
            Get
                Return m_gradient_lwd
            End Get
            Set(ByVal value As String)
                m_gradient_lwd = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        Public ReadOnly Property RCode() As String
            Get
                'ggridges::geom_density_ridges_gradient(
                '    mapping = NULL, 
                '   data = NULL,
                'stat = "density_ridges",
                'position = "identity", 
                '   ...,	
                'panel_scaling = TRUE, 
                'lineend best
                'linejoin  best
                'gradient_lwd = 0.5, 
                'na.rm = FALSE, 
                'show.legend = NA, 
                'inherit.aes = TRUE

                Dim s As String = ""

                ' The call is package-qualified, so the script only needs ggridges installed, not
                ' attached.
                s = s & "ggridges::geom_density_ridges_gradient("

                ' An empty Data leaves out the data argument, and the layer takes the plot's data.
                If aes.Data <> "" Then
                    s = s & "data=" & aes.DataFinal & ", "
                End If
                Dim result As String = aes.GetAESProperties
                If result <> "" Then
                    s = s & "aes(" & result
                    ' This drops the ", " after the last mapping before the bracket closes.
                    If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                    s = s & "), "
                End If
                Dim nonAesProperties As String = aes.GetNonAESProperties
                If nonAesProperties <> "" Then
                    ' Added with no separator, so this text must end in ", " for the next argument
                    ' to follow cleanly.
                    s = s & nonAesProperties
                End If

                If stat <> "" Then
                    ' The stat is quoted here, so it must be stored without quotes.
                    s = s & "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                ' panel_scaling is always written as TRUE or FALSE.
                If panel_scaling Then
                    s = s & "panel_scaling=TRUE, "
                Else
                    s = s & "panel_scaling=FALSE, "
                End If
                If gradient_lwd <> "" Then s = s & "gradient_lwd=" & gradient_lwd & ", "
                If na_rm Then
                    s = s & "na.rm=TRUE, "
                Else
                    s = s & "na.rm=FALSE, "
                End If
                ' This is written unquoted, so TRUE, FALSE or NA pass to R as logicals. An empty
                ' value omits it.
                If show_legend <> "" Then s = s & "show.legend=" & show_legend & ", "
                If inherit_aes Then
                    s = s & "inherit.aes=TRUE, "
                Else
                    s = s & "inherit.aes=FALSE, "
                End If

                ' inherit.aes always leaves a trailing ", ", which is removed before closing.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                ' The trailing " + " needs a further term after it in the generated script.
                s = s & ") + " & vbNewLine

                Return s

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggridges::geom_density_ridges. The fields are the same as the gradient variant,
    ''' without gradient_lwd.
    ''' </summary>
    <System.Serializable()> Public Class geom_density_ridges
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' Default stat, written as stat="density_ridges".
        ''' </summary>
        Private m_stat As String = "density_ridges"
        Private m_panel_scaling As Boolean = True
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Public Sub New(ByVal par As Plot)
            ' parent is set before aes is built, so the layer passed to geom_aes already holds its
            ' plot.
            parent = par
            aes = New geom_aes("density_ridges", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_density_ridges"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_joy.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip() As String
            Get
                Return "arranges multiple density plots in a staggered fashion, as in the cover of the famous Joy Division album Unknown Pleasures."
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
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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
        Public Property panel_scaling() As Boolean
            Get
                Return m_panel_scaling
            End Get
            Set(ByVal value As Boolean)
                m_panel_scaling = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        Public ReadOnly Property RCode() As String
            Get
                'ggridges::geom_density_ridges(
                '  mapping = NULL, 
                '   data = NULL,
                'stat = "density_ridges",
                'position = "identity", 
                '   ...,	
                'panel_scaling = TRUE, 
                'na.rm = FALSE, 
                'show.legend = NA, 
                'inherit.aes = TRUE

                Dim s As String = ""

                ' The call is package-qualified, so ggridges only needs to be installed.
                s = s & "ggridges::geom_density_ridges("

                If aes.Data <> "" Then
                    s = s & "data=" & aes.DataFinal & ", "
                End If
                Dim result As String = aes.GetAESProperties
                If result <> "" Then
                    s = s & "aes(" & result
                    ' This removes the separator after the last mapping.
                    If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                    s = s & "), "
                End If
                Dim nonAesProperties As String = aes.GetNonAESProperties
                If nonAesProperties <> "" Then
                    ' This must end in ", ", because the next argument is appended directly.
                    s = s & nonAesProperties
                End If

                If stat <> "" Then
                    s = s & "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                ' panel_scaling is always written as TRUE or FALSE.
                If panel_scaling Then
                    s = s & "panel_scaling=TRUE, "
                Else
                    s = s & "panel_scaling=FALSE, "
                End If
                If na_rm Then
                    s = s & "na.rm=TRUE, "
                Else
                    s = s & "na.rm=FALSE, "
                End If
                If show_legend <> "" Then s = s & "show.legend=" & show_legend & ", "
                If inherit_aes Then
                    s = s & "inherit.aes=TRUE, "
                Else
                    s = s & "inherit.aes=FALSE, "
                End If

                ' The trailing ", " from inherit.aes is cut before closing.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                ' The " + " must be followed by another term in the script.
                s = s & ") + " & vbNewLine

                Return s

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggridges::geom_density_ridges2. The fields and call layout are the same as
    ''' geom_density_ridges; only the function name and aes key differ.
    ''' </summary>
    <System.Serializable()> Public Class geom_density_ridges2
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "density_ridges"
        Private m_panel_scaling As Boolean = True
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Public Sub New(ByVal par As Plot)
            ' parent is set before aes is built, so the layer passed to geom_aes already holds its
            ' plot.
            parent = par
            aes = New geom_aes("density_ridges2", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_density_ridges2"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_joy2.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip() As String
            Get
                Return "identical to geom_density_ridges except it draws closed polygons rather than ridgelines."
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
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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
        Public Property panel_scaling() As Boolean
            Get
                Return m_panel_scaling
            End Get
            Set(ByVal value As Boolean)
                m_panel_scaling = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        Public ReadOnly Property RCode() As String
            Get
                'ggridges::geom_density_ridges2(
                '    mapping = NULL, 
                '   data = NULL,
                'stat = "density_ridges",
                'position = "identity", 
                '   ...,	
                'panel_scaling = TRUE, 
                'na.rm = FALSE, 
                'show.legend = NA, 
                'inherit.aes = TRUE

                Dim s As String = ""

                ' The call is package-qualified, so ggridges only needs to be installed.
                s = s & "ggridges::geom_density_ridges2("

                If aes.Data <> "" Then
                    s = s & "data=" & aes.DataFinal & ", "
                End If
                Dim result As String = aes.GetAESProperties
                If result <> "" Then
                    s = s & "aes(" & result
                    ' This removes the separator after the last mapping.
                    If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                    s = s & "), "
                End If
                Dim nonAesProperties As String = aes.GetNonAESProperties
                If nonAesProperties <> "" Then
                    ' This must end in ", ", because the next argument is appended directly.
                    s = s & nonAesProperties
                End If

                If stat <> "" Then
                    s = s & "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If panel_scaling Then
                    s = s & "panel_scaling=TRUE, "
                Else
                    s = s & "panel_scaling=FALSE, "
                End If
                If na_rm Then
                    s = s & "na.rm=TRUE, "
                Else
                    s = s & "na.rm=FALSE, "
                End If
                If show_legend <> "" Then s = s & "show.legend=" & show_legend & ", "
                If inherit_aes Then
                    s = s & "inherit.aes=TRUE, "
                Else
                    s = s & "inherit.aes=FALSE, "
                End If

                ' The trailing ", " from inherit.aes is cut before closing.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                ' The " + " must be followed by another term in the script.
                s = s & ") + " & vbNewLine

                Return s

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggridges::geom_ridgeline. It has no panel_scaling or gradient_lwd, and stat
    ''' starts as identity.
    ''' </summary>
    <System.Serializable()> Public Class geom_ridgeline
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Public Sub New(ByVal par As Plot)
            ' parent is set before aes is built, so the layer passed to geom_aes already holds its
            ' plot.
            parent = par
            aes = New geom_aes("ridgeline", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_ridgeline"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_ridgeline.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Plot a ridgeline (line with filled area underneath)"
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
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        Public ReadOnly Property RCode() As String
            Get
                'ggridges::geom_ridgeline(
                '    mapping = NULL, 
                '   data = NULL,
                'stat = "identity",
                'position = "identity", 
                '   ...,	
                'na.rm = FALSE, 
                'show.legend = NA, 
                'inherit.aes = TRUE

                Dim s As String = ""

                ' The call is package-qualified, so ggridges only needs to be installed.
                s = s & "ggridges::geom_ridgeline("

                If aes.Data <> "" Then
                    s = s & "data=" & aes.DataFinal & ", "
                End If
                Dim result As String = aes.GetAESProperties
                If result <> "" Then
                    s = s & "aes(" & result
                    ' This removes the separator after the last mapping.
                    If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                    s = s & "), "
                End If
                Dim nonAesProperties As String = aes.GetNonAESProperties
                If nonAesProperties <> "" Then
                    ' This must end in ", ", because the next argument is appended directly.
                    s = s & nonAesProperties
                End If

                If stat <> "" Then
                    s = s & "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If na_rm Then
                    s = s & "na.rm=TRUE, "
                Else
                    s = s & "na.rm=FALSE, "
                End If
                If show_legend <> "" Then s = s & "show.legend=" & show_legend & ", "
                If inherit_aes Then
                    s = s & "inherit.aes=TRUE, "
                Else
                    s = s & "inherit.aes=FALSE, "
                End If

                ' The trailing ", " from inherit.aes is cut before closing.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                ' The " + " must be followed by another term in the script.
                s = s & ") + " & vbNewLine

                Return s

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggridges::geom_ridgeline_gradient. It adds gradient_lwd to the ridgeline
    ''' settings.
    ''' </summary>
    <System.Serializable()> Public Class geom_ridgeline_gradient
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' This starts as identity and is written as stat="identity" unless changed or cleared.
        ''' </summary>
        Private m_stat As String = "identity"
        ''' <summary>
        ''' Starts non-empty, so gradient_lwd=0.5 is written unless the field is cleared.
        ''' </summary>
        Private m_gradient_lwd As String = "0.5"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Public Sub New(ByVal par As Plot)
            ' parent is set before aes is built, so the layer passed to geom_aes already holds its
            ' plot.
            parent = par
            aes = New geom_aes("ridgeline_gradient", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_ridgeline_gradient"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_ridgeline_gradient.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Plot Ridgelines With Fill Gradients Along The X Axis"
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
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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
        Public Property gradient_lwd() As String
            Get
                Return m_gradient_lwd
            End Get
            Set(ByVal value As String)
                m_gradient_lwd = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        Public ReadOnly Property RCode() As String
            Get
                ' Ridgelines With Fill Gradients Along The X Axis
                'ggridges::geom_ridgeline_gradient(
                '  mapping = NULL, 
                '   data = NULL,  
                'stat = "identity", 
                'position = "identity", 
                'panel_scaling = TRUE,
                'linejoin Line join style (round, mitre, bevel). Default: mitre.
                'lineend 	Line end style (round, butt, square). Default: butt.
                'na.rm = FALSE, 
                'gradient_lwd=Size of the area gradients. Default: 0.5.
                'show.legend = NA, 
                'inherit.aes = TRUE


                Dim s As String = ""

                ' The call is package-qualified, so ggridges only needs to be installed.
                s = s & "ggridges::geom_ridgeline_gradient("

                If aes.Data <> "" Then
                    s = s & "data=" & aes.DataFinal & ", "
                End If
                Dim result As String = aes.GetAESProperties
                If result <> "" Then
                    s = s & "aes(" & result
                    ' This removes the separator after the last mapping.
                    If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                    s = s & "), "
                End If
                Dim nonAesProperties As String = aes.GetNonAESProperties
                If nonAesProperties <> "" Then
                    ' This must end in ", ", because the next argument is appended directly.
                    s = s & nonAesProperties
                End If

                If stat <> "" Then
                    s = s & "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                ' Written unquoted, and only when non-empty.
                If gradient_lwd <> "" Then s = s & "gradient_lwd=" & gradient_lwd & ", "
                If na_rm Then
                    s = s & "na.rm=TRUE, "
                Else
                    s = s & "na.rm=FALSE, "
                End If
                If show_legend <> "" Then s = s & "show.legend=" & show_legend & ", "
                If inherit_aes Then
                    s = s & "inherit.aes=TRUE, "
                Else
                    s = s & "inherit.aes=FALSE, "
                End If

                ' The trailing ", " from inherit.aes is cut before closing.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                ' The " + " must be followed by another term in the script.
                s = s & ") + " & vbNewLine

                Return s

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for ggridges::geom_vridgeline. The fields and call layout are the same as
    ''' geom_ridgeline.
    ''' </summary>
    <System.Serializable()> Public Class geom_vridgeline
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Public Sub New(ByVal par As Plot)
            ' parent is set before aes is built, so the layer passed to geom_aes already holds its
            ' plot.
            parent = par
            aes = New geom_aes("vridgeline", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_vridgeline"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_vridgeline.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Plot a vertical ridgeline (ridgeline rotated 90 degrees)"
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
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        Public ReadOnly Property RCode() As String
            Get
                'ggridges::geom_vridgeline(
                '    mapping = NULL, 
                '   data = NULL, 
                'stat = "identity", 
                'position = "identity", 
                '   ...,	
                'na.rm = FALSE, 
                'show.legend = NA, 
                'inherit.aes = TRUE

                Dim s As String = ""

                ' The call is package-qualified, so ggridges only needs to be installed.
                s = s & "ggridges::geom_vridgeline("

                If aes.Data <> "" Then
                    s = s & "data=" & aes.DataFinal & ", "
                End If
                Dim result As String = aes.GetAESProperties
                If result <> "" Then
                    s = s & "aes(" & result
                    ' This removes the separator after the last mapping.
                    If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                    s = s & "), "
                End If
                Dim nonAesProperties As String = aes.GetNonAESProperties
                If nonAesProperties <> "" Then
                    ' This must end in ", ", because the next argument is appended directly.
                    s = s & nonAesProperties
                End If

                If stat <> "" Then
                    s = s & "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If na_rm Then
                    s = s & "na.rm=TRUE, "
                Else
                    s = s & "na.rm=FALSE, "
                End If
                If show_legend <> "" Then s = s & "show.legend=" & show_legend & ", "
                If inherit_aes Then
                    s = s & "inherit.aes=TRUE, "
                Else
                    s = s & "inherit.aes=FALSE, "
                End If

                ' The trailing ", " from inherit.aes is cut before closing.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                ' The " + " must be followed by another term in the script.
                s = s & ") + " & vbNewLine

                Return s

            End Get
        End Property


    End Class

    <System.Serializable()> Partial Public Class geom_treemap
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_fixed As Boolean = True
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Public Sub New(ByVal par As Plot)
            ' parent is set before aes is built, so the layer passed to geom_aes already holds its
            ' plot.
            parent = par
            aes = New geom_aes("treemap", Me)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return "geom_treemap"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                ' This pack path must match an image built as a resource into the Norvetix
                ' assembly.
                Return "/Norvetix;component/Images/geom_special.png"
            End Get
        End Property
    End Class

End Class
