' Builds R source text for several ggplot2 extension layers: treemap tiles, treemap subgroup
' borders and labels, tile labels, fitted text, mosaic plots and encircling polygons. Each layer
' class keeps its settings in private fields behind plain get/set properties and exposes display
' strings (Text, Image, ToolTip). Six of the classes also expose an RCode property that
' concatenates a package-qualified call. RCode first asks the layer's geom_aes for the data,
' aesthetic and non-aesthetic argument text, then appends the layer's own arguments in a fixed
' order, trims the final separator and ends with " + " and a newline so layers can be chained. The
' constructors store the parent Plot and create the geom_aes with a layer key and the layer
' itself; RCode dereferences aes without a null check, so aes must be set before RCode is read.
Option Explicit On

Partial Public Class DataClass

    Partial Public Class geom_treemap

        ''' <summary>
        ''' RCode never reads this flag, so toggling it does not change the generated call.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed help text for display only; code generation does not use it.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "'geom_treemap' provides a plot layer that divides the plot into tiles representing dataset observations. The relative area of each tile expresses an 'area' aesthetic"
            End Get
        End Property

        ''' <summary>
        ''' Source of the data argument and of the aesthetic and non-aesthetic argument text that
        ''' RCode splices in. It must not be Nothing when RCode is read.
        ''' </summary>
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this replaces the whole ggPosition object rather than editing the existing one.
        ''' </summary>
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Store the bare stat name: RCode adds the quotes itself. An empty string drops the stat
        ''' argument.
        ''' </summary>
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Always written out as fixed=TRUE or fixed=FALSE, so the R-side default never applies.
        ''' </summary>
        Public Property fixed As Boolean
            Get
                Return m_fixed
            End Get
            Set(value As Boolean)
                m_fixed = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted under R's dotted spelling na.rm, as TRUE or FALSE on every call.
        ''' </summary>
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' Inserted verbatim after show.legend=, so it must already be valid R such as TRUE, FALSE
        ''' or NA. An empty string leaves the argument out.
        ''' </summary>
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Always emitted, and as the last argument appended it guarantees the trailing ", " that
        ''' RCode trims at the end.
        ''' </summary>
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds one treemapify::geom_treemap(...) call by appending each argument followed by ",
        ''' " and stripping the final separator. With empty data and aesthetic text, stat
        ''' "identity", fixed True, na_rm False, empty show_legend and inherit_aes True, it yields
        ''' treemapify::geom_treemap(stat="identity", fixed=TRUE, na.rm=FALSE, inherit.aes=TRUE) +
        ''' and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim code As String = ""

                ' The :: qualification lets the call run without attaching treemapify, provided
                ' the package is installed.
                code += "treemapify::geom_treemap("

                'Data
                If (aes.Data <> "") Then
                    ' The test uses aes.Data, but the emitted text comes from aes.DataFinal, so
                    ' the written expression can differ from the stored name. When Data is empty,
                    ' no data argument is written and ggplot2 uses the plot's data.
                    code += "data=" & aes.DataFinal & ", "
                End If

                'Add AES properties - all aes so they are in the same line
                Dim aes_code as string = aes.GetAESProperties()
                If (aes_code <> "") Then
                    ' All mappings go into a single aes(...) argument. For example, aes_code "x=a,
                    ' y=b, " becomes aes(x=a, y=b), after the trim below.
                    code += "aes(" & aes_code
                    ' The check runs on the whole accumulated string, which ends with aes_code at
                    ' this point, so only a separator at the end of aes_code is removed.
                    If (code.EndsWith(", ")) Then
                        ' Removes exactly two characters, the comma and the space.
                        code = code.Substring(0, code.length-2)
                    End If
                    code += "), "
                End If

                'Add non-AES properties
                Dim other_code as string = aes.GetNonAESProperties()
                If (other_code <> "") Then
                    ' Appended unchanged with no separator added, so this text must end with its
                    ' own ", " or it will run into the next argument.
                    code += other_code
                End If

                'Stat
                If (stat <> "") Then
                    ' Each doubled quote in the VB literal becomes one quote in R, so stat
                    ' "identity" yields stat="identity", .
                    code += "stat=""" + stat + """, "
                End If

                If (Me.fixed = True) Then
                    code += "fixed=TRUE, "
                Else
                    code += "fixed=FALSE, "
                End If

                If (Me.na_rm = True) Then
                    code += "na.rm=TRUE, "
                Else
                    code += "na.rm=FALSE, "
                End If

                'Legend
                If (show_legend <> "") Then
                    ' No quoting is added here, unlike stat.
                    code += "show.legend=" & show_legend & ", "
                End If

                If (Me.inherit_aes = True) Then
                    code += "inherit.aes=TRUE, "
                Else
                    code += "inherit.aes=FALSE, "
                End If

                ' inherit.aes is always appended just before this, so the string always ends with
                ' ", " here and the trim always runs.
                If (code.EndsWith(", ")) Then
                    code = code.Substring(0, code.length-2)
                End If
                ' The trailing + lets the caller concatenate the next layer or component. A + left
                ' at the very end would leave the R expression incomplete.
                code += ") + " + vbNewLine

                Return code
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Marked serializable, so every instance field is part of a serialized layer, including parent
    ''' and the geom_aes. With binary serialization, the types of those fields must be serializable
    ''' as well.
    ''' </summary>
    <Serializable()> _
    Public Class geom_treemap_subgroup_border

        ''' <summary>
        ''' Back-reference to the owning Plot, set by the constructor. The field is public, so it
        ''' can be reassigned later.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Layers start enabled. The defaults below produce stat="identity", fixed=TRUE,
        ''' na.rm=FALSE and inherit.aes=TRUE, with no show.legend argument.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        ''' <summary>
        ''' Each instance gets its own ggPosition, constructed with "identity".
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_fixed As Boolean = True
        Private m_na_rm As Boolean = False
        ''' <summary>
        ''' Empty means RCode leaves show.legend out of the call.
        ''' </summary>
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Sets parent first, then builds the geom_aes with the key "treemap_subgroup_border" and
        ''' this layer, so the aes object can reach the layer it belongs to.
        ''' </summary>
        Public Sub New(par As Plot)
            parent = par
            aes = New geom_aes("treemap_subgroup_border", Me)
        End Sub

        ''' <summary>
        ''' Fixed display name, identical to the R function this layer emits.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "geom_treemap_subgroup_border"
            End Get
        End Property
        ''' <summary>
        ''' Icon resource path in the WPF "/assembly;component/path" form. Note that it points at
        ''' the image named geom_treemap_subgroup.png.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_treemap_subgroup.png"
            End Get
        End Property

        ''' <summary>
        ''' RCode does not consult this flag.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Display-only help text.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "When 'geom_treemap' is used with the 'subgroup' aesthetic to subgroup treemap tiles, 'geom_treemap_subgroup_border' can be used to draw a border around each subgroup."
            End Get
        End Property

        ''' <summary>
        ''' Created by the constructor. If it is replaced with Nothing, RCode fails on its first aes
        ''' access.
        ''' </summary>
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the bare stat name; quotes are added during code generation.
        ''' </summary>
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Always written out as TRUE or FALSE.
        ''' </summary>
        Public Property fixed As Boolean
            Get
                Return m_fixed
            End Get
            Set(value As Boolean)
                m_fixed = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' Must be R syntax, since RCode inserts it without quotes.
        ''' </summary>
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Always the last argument written, so the final trim in RCode always has a separator to
        ''' remove.
        ''' </summary>
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same argument order as geom_treemap: data, aes(...), non-aesthetic text, stat,
        ''' fixed, na.rm, show.legend, inherit.aes. With the field defaults and empty aes text, it
        ''' returns treemapify::geom_treemap_subgroup_border(stat="identity", fixed=TRUE,
        ''' na.rm=FALSE, inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim code As String = ""

                code += "treemapify::geom_treemap_subgroup_border("

                'Data
                If (aes.Data <> "") Then
                    ' The emptiness check is on Data, while DataFinal supplies the emitted
                    ' expression.
                    code += "data=" & aes.DataFinal & ", "
                End If

                'Add AES properties - all aes so they are in the same line
                Dim aes_code as string = aes.GetAESProperties()
                If (aes_code <> "") Then
                    ' The opening parenthesis is added here; the closing one is added only after
                    ' any trailing ", " from aes_code is removed.
                    code += "aes(" & aes_code
                    If (code.EndsWith(", ")) Then
                        code = code.Substring(0, code.length-2)
                    End If
                    code += "), "
                End If

                'Add non-AES properties
                Dim other_code as string = aes.GetNonAESProperties()
                If (other_code <> "") Then
                    ' Nothing is inserted between this text and stat=, so the separator must come
                    ' from the aes object's text.
                    code += other_code
                End If

                'Stat
                If (stat <> "") Then
                    ' With stat "identity" this writes stat="identity", ; an empty stat skips the
                    ' argument entirely.
                    code += "stat=""" + stat + """, "
                End If

                If (Me.fixed = True) Then
                    code += "fixed=TRUE, "
                Else
                    code += "fixed=FALSE, "
                End If

                If (Me.na_rm = True) Then
                    code += "na.rm=TRUE, "
                Else
                    code += "na.rm=FALSE, "
                End If

                'Legend
                If (show_legend <> "") Then
                    ' An empty show_legend adds nothing here.
                    code += "show.legend=" & show_legend & ", "
                End If

                If (Me.inherit_aes = True) Then
                    code += "inherit.aes=TRUE, "
                Else
                    code += "inherit.aes=FALSE, "
                End If

                ' Cuts the last ", " so the closing parenthesis directly follows the final
                ' argument.
                If (code.EndsWith(", ")) Then
                    code = code.Substring(0, code.length-2)
                End If
                ' The " + " and newline put each layer on its own line of the assembled plot
                ' expression.
                code += ") + " + vbNewLine

                Return code
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Subgroup label layer. On top of the border layer's settings it carries padding, placement,
    ''' minimum size, grow and reflow options, all emitted by RCode.
    ''' </summary>
    <Serializable()> _
    Public Class geom_treemap_subgroup_text

        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_fixed As Boolean = True
        ''' <summary>
        ''' Stored as ready-made R code, grid::unit(1, "mm"). RCode inserts it unquoted, so any
        ''' replacement value must also be an R expression.
        ''' </summary>
        Private m_padding_x As String = "grid::unit(1, ""mm"")"
        Private m_padding_y As String = "grid::unit(1, ""mm"")"
        ''' <summary>
        ''' The value carries its own quote marks, so RCode writes place="bottom". A bare bottom
        ''' would be read by R as a variable name.
        ''' </summary>
        Private m_place As String = """bottom"""
        ''' <summary>
        ''' The number 4 is implicitly converted to the string "4" when the field is initialised,
        ''' giving min.size=4 in the output.
        ''' </summary>
        Private m_min_size As String = 4
        ''' <summary>
        ''' grow and reflow both start False and are written out explicitly either way.
        ''' </summary>
        Private m_grow As Boolean = false
        Private m_reflow As Boolean = false
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        ''' <summary>
        ''' Starts True, so by default the layer also uses the plot-level aesthetics.
        ''' </summary>
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' The key "treemap_subgroup_text" passed to geom_aes differs from the keys used by the
        ''' other layers.
        ''' </summary>
        Public Sub New(par As Plot)
            parent = par
            aes = New geom_aes("treemap_subgroup_text", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_treemap_subgroup_text"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_treemap_subgroup_text.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                ' Display-only help text.
                Return "When 'geom_treemap' is used with the 'subgroup' aesthetic to subgroup treemap tiles, 'geom_treemap_subgroup_text' can be used to add a text label to each subgroup."
            End Get
        End Property

        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        Public Property fixed As Boolean
            Get
                Return m_fixed
            End Get
            Set(value As Boolean)
                m_fixed = value
            End Set
        End Property

        ''' <summary>
        ''' Empty omits padding.x; any other text is emitted as written.
        ''' </summary>
        Public Property padding_x As String
            Get
                Return m_padding_x
            End Get
            Set(value As String)
                m_padding_x = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as padding_x, emitted as padding.y.
        ''' </summary>
        Public Property padding_y As String
            Get
                Return m_padding_y
            End Get
            Set(value As String)
                m_padding_y = value
            End Set
        End Property

        ''' <summary>
        ''' Must keep its R quotes when changed, for example """top""" to produce place="top".
        ''' </summary>
        Public Property place As String
            Get
                Return m_place
            End Get
            Set(value As String)
                m_place = value
            End Set
        End Property

        ''' <summary>
        ''' A string rather than a number, so any R expression can be passed. Empty omits min.size.
        ''' </summary>
        Public Property min_size As String
            Get
                Return m_min_size
            End Get
            Set(value As String)
                m_min_size = value
            End Set
        End Property

        ''' <summary>
        ''' Always emitted as grow=TRUE or grow=FALSE.
        ''' </summary>
        Public Property grow As Boolean
            Get
                Return m_grow
            End Get
            Set(value As Boolean)
                m_grow = value
            End Set
        End Property

        ''' <summary>
        ''' Always emitted as reflow=TRUE or reflow=FALSE.
        ''' </summary>
        Public Property reflow As Boolean
            Get
                Return m_reflow
            End Get
            Set(value As Boolean)
                m_reflow = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' With the field defaults and empty aes text, this produces
        ''' treemapify::geom_treemap_subgroup_text( followed by the position text, then
        ''' stat="identity", fixed=TRUE, padding.x=grid::unit(1, "mm"), padding.y=grid::unit(1,
        ''' "mm"), place="bottom", min.size=4, grow=FALSE, reflow=FALSE, na.rm=FALSE,
        ''' inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim code As String = ""

                code += "treemapify::geom_treemap_subgroup_text("

                'Data
                If (aes.Data <> "") Then
                    ' Skipped when aes.Data is empty.
                    code += "data=" & aes.DataFinal & ", "
                End If

                'Add AES properties - all aes so they are in the same line
                Dim aes_code as string = aes.GetAESProperties()
                If (aes_code <> "") Then
                    ' The trim below works because aes_code is the last thing appended at this
                    ' point.
                    code += "aes(" & aes_code
                    If (code.EndsWith(", ")) Then
                        code = code.Substring(0, code.length-2)
                    End If
                    code += "), "
                End If

                'Add non-AES properties
                Dim other_code as string = aes.GetNonAESProperties()
                If (other_code <> "") Then
                    code += other_code
                End If

                ' Placed after the non-aesthetic text and before stat, with no separator added
                ' here, so the next argument directly follows whatever position.RCode returns.
                code += position.RCode

                'Stat
                If (stat <> "") Then
                    code += "stat=""" + stat + """, "
                End If

                If (Me.fixed = True) Then
                    code += "fixed=TRUE, "
                Else
                    code += "fixed=FALSE, "
                End If

                If (padding_x <> "") Then
                    ' R's argument name uses a dot where the property uses an underscore.
                    code += "padding.x=" & padding_x & ", "
                End If

                If (padding_y <> "") Then
                    code += "padding.y=" & padding_y & ", "
                End If

                If (place <> "") Then
                    ' Written without adding quotes, relying on the quotes stored in place.
                    code += "place=" & place & ", "
                End If

                If (min_size <> "") Then
                    ' With the default this appends min.size=4, .
                    code += "min.size=" & min_size & ", "
                End If

                If (Me.grow = True) Then
                    ' Boolean options are written as R's TRUE and FALSE literals, never as VB's
                    ' True and False.
                    code += "grow=TRUE, "
                Else
                    code += "grow=FALSE, "
                End If

                If (Me.reflow = True) Then
                    code += "reflow=TRUE, "
                Else
                    code += "reflow=FALSE, "
                End If

                If (Me.na_rm = True) Then
                    code += "na.rm=TRUE, "
                Else
                    code += "na.rm=FALSE, "
                End If

                'Legend
                If (show_legend <> "") Then
                    code += "show.legend=" & show_legend & ", "
                End If

                If (Me.inherit_aes = True) Then
                    code += "inherit.aes=TRUE, "
                Else
                    code += "inherit.aes=FALSE, "
                End If

                If (code.EndsWith(", ")) Then
                    ' Always true here, because inherit.aes is appended just before.
                    code = code.Substring(0, code.length-2)
                End If
                code += ") + " + vbNewLine

                Return code
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Per-tile label layer. Its settings and argument order match geom_treemap_subgroup_text; only
    ''' the function name, the aes key, the icon and the tooltip differ.
    ''' </summary>
    <Serializable()> _
    Public Class geom_treemap_text

        Public parent As Plot

        ''' <summary>
        ''' The defaults give fixed=TRUE, place="bottom", min.size=4, 1 mm padding, and no grow or
        ''' reflow.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_fixed As Boolean = True
        ''' <summary>
        ''' Holds R code, not a number: grid::unit(1, "mm") reaches the call as written.
        ''' </summary>
        Private m_padding_x As String = "grid::unit(1, ""mm"")"
        Private m_padding_y As String = "grid::unit(1, ""mm"")"
        ''' <summary>
        ''' The inner quotes are part of the value and end up in the R call.
        ''' </summary>
        Private m_place As String = """bottom"""
        ''' <summary>
        ''' The Integer 4 becomes the string "4" through implicit conversion.
        ''' </summary>
        Private m_min_size As String = 4
        Private m_grow As Boolean = false
        Private m_reflow As Boolean = false
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Creates the geom_aes with key "treemap_text" so that aes-derived text matches this
        ''' layer.
        ''' </summary>
        Public Sub New(par As Plot)
            parent = par
            aes = New geom_aes("treemap_text", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_treemap_text"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_treemap_text.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                ' Display-only help text.
                Return "'geom_treemap_text' can be used to add a text label to each tile in a treemap created with 'geom_treemap'."
            End Get
        End Property

        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        Public Property fixed As Boolean
            Get
                Return m_fixed
            End Get
            Set(value As Boolean)
                m_fixed = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted as padding.x=&lt;value&gt;, ; an empty value drops it.
        ''' </summary>
        Public Property padding_x As String
            Get
                Return m_padding_x
            End Get
            Set(value As String)
                m_padding_x = value
            End Set
        End Property

        Public Property padding_y As String
            Get
                Return m_padding_y
            End Get
            Set(value As String)
                m_padding_y = value
            End Set
        End Property

        Public Property place As String
            Get
                Return m_place
            End Get
            Set(value As String)
                m_place = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text, so a value such as 6 or an R expression passes through unchanged.
        ''' </summary>
        Public Property min_size As String
            Get
                Return m_min_size
            End Get
            Set(value As String)
                m_min_size = value
            End Set
        End Property

        Public Property grow As Boolean
            Get
                Return m_grow
            End Get
            Set(value As Boolean)
                m_grow = value
            End Set
        End Property

        Public Property reflow As Boolean
            Get
                Return m_reflow
            End Get
            Set(value As Boolean)
                m_reflow = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a treemapify::geom_treemap_text(...) call in the same order as the subgroup label
        ''' layer: data, aes(...), non-aesthetic text, position text, stat, fixed, padding.x,
        ''' padding.y, place, min.size, grow, reflow, na.rm, show.legend, inherit.aes.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim code As String = ""

                code += "treemapify::geom_treemap_text("

                'Data
                If (aes.Data <> "") Then
                    ' The data argument comes from DataFinal, not Data.
                    code += "data=" & aes.DataFinal & ", "
                End If

                'Add AES properties - all aes so they are in the same line
                Dim aes_code as string = aes.GetAESProperties()
                If (aes_code <> "") Then
                    code += "aes(" & aes_code
                    If (code.EndsWith(", ")) Then
                        code = code.Substring(0, code.length-2)
                    End If
                    code += "), "
                End If

                'Add non-AES properties
                Dim other_code as string = aes.GetNonAESProperties()
                If (other_code <> "") Then
                    code += other_code
                End If

                ' Position text is appended raw, between the aesthetic text and stat.
                code += position.RCode

                'Stat
                If (stat <> "") Then
                    code += "stat=""" + stat + """, "
                End If

                If (Me.fixed = True) Then
                    code += "fixed=TRUE, "
                Else
                    code += "fixed=FALSE, "
                End If

                If (padding_x <> "") Then
                    ' Empty padding values are omitted rather than written as an empty argument.
                    code += "padding.x=" & padding_x & ", "
                End If

                If (padding_y <> "") Then
                    code += "padding.y=" & padding_y & ", "
                End If

                If (place <> "") Then
                    code += "place=" & place & ", "
                End If

                If (min_size <> "") Then
                    ' Inserted as written, so "4" yields min.size=4, .
                    code += "min.size=" & min_size & ", "
                End If

                If (Me.grow = True) Then
                    code += "grow=TRUE, "
                Else
                    code += "grow=FALSE, "
                End If

                If (Me.reflow = True) Then
                    code += "reflow=TRUE, "
                Else
                    code += "reflow=FALSE, "
                End If

                If (Me.na_rm = True) Then
                    code += "na.rm=TRUE, "
                Else
                    code += "na.rm=FALSE, "
                End If

                'Legend
                If (show_legend <> "") Then
                    code += "show.legend=" & show_legend & ", "
                End If

                If (Me.inherit_aes = True) Then
                    code += "inherit.aes=TRUE, "
                Else
                    code += "inherit.aes=FALSE, "
                End If

                If (code.EndsWith(", ")) Then
                    ' inherit.aes is always the last argument, so this always strips two
                    ' characters.
                    code = code.Substring(0, code.length-2)
                End If
                code += ") + " + vbNewLine

                Return code
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Fitted-text layer calling ggfittext::geom_fit_text. It has the same text-layout options as
    ''' the treemap label layers but no fixed setting.
    ''' </summary>
    <Serializable()> _
    Public Class geom_fit_text

        Public parent As Plot

        ''' <summary>
        ''' Starts enabled, with stat "identity" and the same padding, place and min_size defaults
        ''' as the treemap label layers.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_padding_x As String = "grid::unit(1, ""mm"")"
        Private m_padding_y As String = "grid::unit(1, ""mm"")"
        ''' <summary>
        ''' The stored quotes make RCode emit place="bottom".
        ''' </summary>
        Private m_place As String = """bottom"""
        Private m_min_size As String = 4
        Private m_grow As Boolean = false
        Private m_reflow As Boolean = false
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Uses the geom_aes key "fit_text".
        ''' </summary>
        Public Sub New(par As Plot)
            parent = par
            aes = New geom_aes("fit_text", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_fit_text"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_fit_text.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                ' Display-only help text.
                Return "geom_fit_text shrinks, grows or wraps text to fit inside a defined rectangular area"
            End Get
        End Property

        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Must be a complete R expression such as grid::unit(2, "mm"), because no unit is added.
        ''' </summary>
        Public Property padding_x As String
            Get
                Return m_padding_x
            End Get
            Set(value As String)
                m_padding_x = value
            End Set
        End Property

        Public Property padding_y As String
            Get
                Return m_padding_y
            End Get
            Set(value As String)
                m_padding_y = value
            End Set
        End Property

        Public Property place As String
            Get
                Return m_place
            End Get
            Set(value As String)
                m_place = value
            End Set
        End Property

        ''' <summary>
        ''' Empty omits min.size; the default "4" comes from an implicit Integer-to-String
        ''' conversion.
        ''' </summary>
        Public Property min_size As String
            Get
                Return m_min_size
            End Get
            Set(value As String)
                m_min_size = value
            End Set
        End Property

        Public Property grow As Boolean
            Get
                Return m_grow
            End Get
            Set(value As Boolean)
                m_grow = value
            End Set
        End Property

        Public Property reflow As Boolean
            Get
                Return m_reflow
            End Get
            Set(value As Boolean)
                m_reflow = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Same assembly as geom_treemap_text except the ggfittext::geom_fit_text prefix and the
        ''' absent fixed argument. With defaults and empty aes text, after the position text it
        ''' writes stat="identity", padding.x=grid::unit(1, "mm"), padding.y=grid::unit(1, "mm"),
        ''' place="bottom", min.size=4, grow=FALSE, reflow=FALSE, na.rm=FALSE, inherit.aes=TRUE) +
        ''' and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim code As String = ""

                code += "ggfittext::geom_fit_text("

                'Data
                If (aes.Data <> "") Then
                    ' Omitted when aes.Data is empty, so the layer falls back to the plot's data.
                    code += "data=" & aes.DataFinal & ", "
                End If

                'Add AES properties - all aes so they are in the same line
                Dim aes_code as string = aes.GetAESProperties()
                If (aes_code <> "") Then
                    ' Only the trailing ", " from aes_code is trimmed before the parenthesis
                    ' closes.
                    code += "aes(" & aes_code
                    If (code.EndsWith(", ")) Then
                        code = code.Substring(0, code.length-2)
                    End If
                    code += "), "
                End If

                'Add non-AES properties
                Dim other_code as string = aes.GetNonAESProperties()
                If (other_code <> "") Then
                    code += other_code
                End If

                ' Appended with no separator of its own, before stat.
                code += position.RCode

                'Stat
                If (stat <> "") Then
                    ' Quotes are added around the stat name here.
                    code += "stat=""" + stat + """, "
                End If

                If (padding_x <> "") Then
                    code += "padding.x=" & padding_x & ", "
                End If

                If (padding_y <> "") Then
                    code += "padding.y=" & padding_y & ", "
                End If

                If (place <> "") Then
                    ' Written unquoted; the quotes come from the stored value.
                    code += "place=" & place & ", "
                End If

                If (min_size <> "") Then
                    code += "min.size=" & min_size & ", "
                End If

                If (Me.grow = True) Then
                    ' grow and reflow are always emitted, even when False.
                    code += "grow=TRUE, "
                Else
                    code += "grow=FALSE, "
                End If

                If (Me.reflow = True) Then
                    code += "reflow=TRUE, "
                Else
                    code += "reflow=FALSE, "
                End If

                If (Me.na_rm = True) Then
                    code += "na.rm=TRUE, "
                Else
                    code += "na.rm=FALSE, "
                End If

                'Legend
                If (show_legend <> "") Then
                    code += "show.legend=" & show_legend & ", "
                End If

                If (Me.inherit_aes = True) Then
                    code += "inherit.aes=TRUE, "
                Else
                    code += "inherit.aes=FALSE, "
                End If

                ' Always satisfied, since inherit.aes=... was the last text appended.
                If (code.EndsWith(", ")) Then
                    code = code.Substring(0, code.length-2)
                End If
                code += ") + " + vbNewLine

                Return code
            End Get
        End Property

    End Class
    
    ''' <summary>
    ''' Mosaic layer calling ggmosaic::geom_mosaic. It has its own stat default plus divider and
    ''' offset options, and no fixed or text-layout settings.
    ''' </summary>
    <Serializable()> _
    Public Class geom_mosaic

        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' Defaults to "mosaic", so RCode writes stat="mosaic" unless the value is changed or
        ''' emptied.
        ''' </summary>
        Private m_stat As String = "mosaic"
        ''' <summary>
        ''' divider and offset start empty, so by default neither argument appears in the call.
        ''' </summary>
        Private m_divider As String = ""
        Private m_offset As String = ""
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Uses the geom_aes key "mosaic".
        ''' </summary>
        Public Sub New(par As Plot)
            parent = par
            aes = New geom_aes("mosaic", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_mosaic"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_mosaic.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                ' Display-only help text.
                Return "A mosaic plot is a convenient graphical summary of the conditional ditributions in a contingency table and is composed of spines in alternating directions."
            End Get
        End Property

        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Inserted unquoted as divider=&lt;value&gt;, so it must be R code.
        ''' </summary>
        Public Property divider As String
            Get
                Return m_divider
            End Get
            Set(value As String)
                m_divider = value
            End Set
        End Property

        ''' <summary>
        ''' Inserted unquoted as offset=&lt;value&gt;; empty omits it.
        ''' </summary>
        Public Property offset As String
            Get
                Return m_offset
            End Get
            Set(value As String)
                m_offset = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' With the field defaults and empty aes text, the output is ggmosaic::geom_mosaic(
        ''' followed by the position text, then stat="mosaic", na.rm=FALSE, inherit.aes=TRUE) + and
        ''' a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim code As String = ""

                code += "ggmosaic::geom_mosaic("

                'Data
                If (aes.Data <> "") Then
                    ' Data is checked, but DataFinal is written.
                    code += "data=" & aes.DataFinal & ", "
                End If

                'Add AES properties - all aes so they are in the same line
                Dim aes_code as string = aes.GetAESProperties()
                If (aes_code <> "") Then
                    ' Aesthetics are kept together inside a single aes(...).
                    code += "aes(" & aes_code
                    If (code.EndsWith(", ")) Then
                        code = code.Substring(0, code.length-2)
                    End If
                    code += "), "
                End If

                'Add non-AES properties
                Dim other_code as string = aes.GetNonAESProperties()
                If (other_code <> "") Then
                    code += other_code
                End If

                ' The position text sits between the non-aesthetic text and stat, with no
                ' separator added here.
                code += position.RCode

                'Stat
                If (stat <> "") Then
                    code += "stat=""" + stat + """, "
                End If

                If (divider <> "") Then
                    ' Emitted only when divider is non-empty.
                    code += "divider=" & divider & ", "
                End If

                If (offset <> "") Then
                    code += "offset=" & offset & ", "
                End If

                If (Me.na_rm = True) Then
                    code += "na.rm=TRUE, "
                Else
                    code += "na.rm=FALSE, "
                End If

                'Legend
                If (show_legend <> "") Then
                    code += "show.legend=" & show_legend & ", "
                End If

                If (Me.inherit_aes = True) Then
                    code += "inherit.aes=TRUE, "
                Else
                    code += "inherit.aes=FALSE, "
                End If

                If (code.EndsWith(", ")) Then
                    ' Removes the separator left by inherit.aes, which is always appended last.
                    code = code.Substring(0, code.length-2)
                End If
                ' The trailing + leaves room for another layer to follow.
                code += ") + " + vbNewLine

                Return code
            End Get
        End Property

    End Class

    <Serializable()> _
    Partial Public Class geom_encircle

        ''' <summary>
        ''' Owning Plot, assigned by the constructor.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        ''' <summary>
        ''' The numeric settings expand, s_shape and spread are stored as text ("0.05", "0.5",
        ''' "0.1"); their setters accept any string without a numeric check.
        ''' </summary>
        Private m_expand As String = "0.05"
        Private m_s_shape As String = "0.5"
        ''' <summary>
        ''' Starts False.
        ''' </summary>
        Private m_s_open As Boolean = false
        Private m_spread As String = "0.1"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Uses the geom_aes key "encircle".
        ''' </summary>
        Public Sub New(par As Plot)
            parent = par
            aes = New geom_aes("encircle", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_encircle"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_encircle.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                ' Display-only help text.
                Return "Automatically enclose points in a polygon"
            End Get
        End Property

        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any string, and no parsing is done when the value is set.
        ''' </summary>
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property

        ''' <summary>
        ''' Held as text, with default "0.5".
        ''' </summary>
        Public Property s_shape As String
            Get
                Return m_s_shape
            End Get
            Set(value As String)
                m_s_shape = value
            End Set
        End Property

        ''' <summary>
        ''' A plain Boolean flag, False by default.
        ''' </summary>
        Public Property s_open As Boolean
            Get
                Return m_s_open
            End Get
            Set(value As Boolean)
                m_s_open = value
            End Set
        End Property

        ''' <summary>
        ''' Held as text, with default "0.1".
        ''' </summary>
        Public Property spread As String
            Get
                Return m_spread
            End Get
            Set(value As String)
                m_spread = value
            End Set
        End Property

        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to True, like every other layer in this file.
        ''' </summary>
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

    End Class

End Class
