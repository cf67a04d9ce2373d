' Holds the settings of several ggplot2 layer types as nested classes of DataClass and turns each
' layer into a line of R source text. Each layer is constructed with its owning Plot and at once
' creates a geom_aes tagged with the layer kind and pointing back to the layer. That aes object,
' together with a ggPosition and the layer's own option fields, is the state RCode reads. RCode
' appends "name=value, " fragments in a fixed order: data, mapped aesthetics, non-aesthetic
' settings, position, then layer options. It trims the last separator and closes the call with " +
' " and a line break. Text, Image, ToolTip and IsEnabled describe the layer for display and are
' not read by RCode.
Partial Public Class DataClass

    Partial Public Class geom_histogram

        ''' <summary>
        ''' Stored as text and written unquoted after binwidth=, so it must already be valid R, such
        ''' as a number or a function call. An empty string leaves the argument out of the call.
        ''' </summary>
        Public Property binwidth() As String
            Set(ByVal Value As String)
                m_binwidth = Value
            End Set
            Get
                Return m_binwidth
            End Get
        End Property

        ''' <summary>
        ''' Follows the same rule as binwidth: an empty string drops bins= from the generated call,
        ''' and any other value is pasted in verbatim.
        ''' </summary>
        Public Property bins() As String
            Set(ByVal Value As String)
                m_bins = Value
            End Set
            Get
                Return m_bins
            End Get
        End Property

        ''' <summary>
        ''' Pasted verbatim after breaks=, so a set of break points has to be written in R syntax,
        ''' for example c(0, 5, 10). An empty string omits the argument.
        ''' </summary>
        Public Property breaks() As String
            Set(ByVal Value As String)
                m_breaks = Value
            End Set
            Get
                Return m_breaks
            End Get
        End Property

        ''' <summary>
        ''' Unlike the string options, this is written on every call, as na.rm=TRUE or na.rm=FALSE,
        ''' so the output never relies on the R default.
        ''' </summary>
        Public Property na_rm() As Boolean
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
            Get
                Return m_na_rm
            End Get
        End Property

        ''' <summary>
        ''' A string rather than a Boolean so that it can stay empty and be omitted. When set, it is
        ''' written without quotes, so it must be an R literal such as TRUE, FALSE or NA.
        ''' </summary>
        Public Property show_legend() As String
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
            Get
                Return m_show_legend
            End Get
        End Property

        ''' <summary>
        ''' Always written out. True gives inherit.aes=TRUE, which in ggplot2 lets the layer take
        ''' its mappings from the plot's ggplot() call as well as from its own aes().
        ''' </summary>
        Public Property inherit_aes() As Boolean
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
            Get
                Return m_inherit_aes
            End Get
        End Property

        ''' <summary>
        ''' Builds the histogram layer call by appending fragments that each end in ", ": data,
        ''' aes(...), the non-aesthetic settings, the position text, and then stat, breaks,
        ''' binwidth, bins, na.rm, show.legend and inherit.aes. One trim at the end removes the last
        ''' separator, so any fragment can come last without leaving a dangling comma.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp_text As String = ""
                tmp_text += "geom_histogram("

                ' Data 
                If aes.Data <> "" Then tmp_text += "data=" & aes.DataFinal & ", "

                ' aes 
                Dim tmp As String = aes.GetAESProperties
                ' The aesthetic list is wrapped in aes(...), and its own trailing ", " is cut
                ' inside the parentheses. For example, if GetAESProperties returns "x=age,
                ' fill=sex, ", the text gains "aes(x=age, fill=sex), ". An empty list adds
                ' nothing, so no empty aes() is written.
                If tmp <> "" Then
                    tmp_text += "aes(" & tmp
                    If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                    tmp_text += "), "
                End If

                ' Non aes 
                tmp = aes.GetNonAESProperties()
                ' Non-aesthetic settings are concatenated with no separator added here. Each
                ' fragment therefore needs its own trailing ", " to stay apart from the position
                ' text that follows.
                If tmp <> "" Then
                    tmp_text += tmp
                End If

                ' Position
                tmp_text += position.RCode

                ' Other properties
                If stat <> "" Then tmp_text += "stat=""" & stat & """, "
                ' Unlike stat, which is wrapped in double quotes, breaks, binwidth and bins go in
                ' unquoted, so their values are evaluated as R expressions.
                If breaks <> "" Then tmp_text += "breaks=" & breaks & ", "
                If binwidth <> "" Then tmp_text += "binwidth=" & binwidth & ", "
                If bins <> "" Then tmp_text += "bins=" & bins & ", "
                ' The Boolean options are emitted whatever their value. With all defaults, the
                ' call therefore ends with na.rm=FALSE, inherit.aes=TRUE before the trim.
                If na_rm = True Then tmp_text += "na.rm=TRUE, " Else tmp_text += "na.rm=FALSE, "
                If show_legend <> "" Then tmp_text += "show.legend=" & show_legend & ", "
                If inherit_aes = True Then tmp_text += "inherit.aes=TRUE, " Else tmp_text += "inherit.aes=FALSE, "
                ' Removes the single ", " left by the last fragment. For example,
                ' "...inherit.aes=TRUE, " becomes "...inherit.aes=TRUE". Because inherit.aes is
                ' always appended last, this branch is taken on every call.
                If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                ' Closes the call and adds " + " and a line break, so several layer strings can be
                ' concatenated one after another into a single ggplot2 expression.
                tmp_text += ") + "
                tmp_text += vbNewLine

                Return tmp_text

            End Get
        End Property

    End Class

    ''' <summary>
    ''' A hexagonal binning layer. Its defaults, a "binhex" stat and an "identity" position, come
    ''' from the field initialisers below, and RCode writes both out unless they are changed.
    ''' </summary>
    <Serializable()>
    Public Class geom_hex

        ''' <summary>
        ''' Back-reference to the owning Plot, set only by the constructor. Being a public field of
        ''' a Serializable class, it is serialized along with the layer.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Creates the geom_aes eagerly, with the kind "hex" and this layer as owner. RCode
        ''' dereferences aes without a check, so this ordering is what keeps a freshly built layer
        ''' usable.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("hex", Me)
        End Sub

        ''' <summary>
        ''' A fixed display name that matches the R function RCode emits.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return "geom_hex"
            End Get
        End Property

        ''' <summary>
        ''' A resource path into an Images folder of a component assembly, used only for display.
        ''' </summary>
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_hex.png"
            End Get
        End Property

        ''' <summary>
        ''' Starts True. RCode does not read this flag, so it has no effect on the generated text.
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

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Hexagon binning"
            End Get
        End Property

        ''' <summary>
        ''' Left Nothing by the declaration and filled in by the constructor.
        ''' </summary>
        Private m_aes As geom_aes
        ''' <summary>
        ''' The initialiser runs once per instance, so each layer gets its own ggPosition and no two
        ''' layers share the default position object.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' Written as stat="binhex" by default. Setting it to an empty string omits stat=
        ''' altogether.
        ''' </summary>
        Private m_stat As String = "binhex"

        ''' <summary>
        ''' Empty strings mean "not set": RCode skips these arguments, so the ggplot2 defaults
        ''' apply.
        ''' </summary>
        Private m_binwidth As String = ""
        Private m_bins As String = ""
        ''' <summary>
        ''' This default and the inherit_aes default produce na.rm=FALSE and inherit.aes=TRUE in the
        ''' output.
        ''' </summary>
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        ''' <summary>
        ''' The setter accepts any value, but RCode reads aes.Data first. Assigning Nothing here
        ''' would therefore make RCode throw a NullReferenceException.
        ''' </summary>
        Public Property aes() As geom_aes
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
            Get
                Return m_aes
            End Get
        End Property

        ''' <summary>
        ''' RCode appends position.RCode with no separator of its own. A replacement's text
        ''' therefore has to end in ", " or be empty, or it will run straight into stat=.
        ''' </summary>
        Public Property position() As ggPosition
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
            Get
                Return m_position
            End Get
        End Property

        ''' <summary>
        ''' Written inside double quotes. An empty value drops the argument, so ggplot2 falls back
        ''' to the layer's own default stat.
        ''' </summary>
        Public Property stat() As String
            Set(ByVal Value As String)
                m_stat = Value
            End Set
            Get
                Return m_stat
            End Get
        End Property

        ''' <summary>
        ''' Same rule as in the histogram layer: raw R text written after binwidth=, omitted when
        ''' empty.
        ''' </summary>
        Public Property binwidth() As String
            Set(ByVal Value As String)
                m_binwidth = Value
            End Set
            Get
                Return m_binwidth
            End Get
        End Property

        ''' <summary>
        ''' Raw R text written after bins=. It is independent of binwidth here, and both are emitted
        ''' when both are set.
        ''' </summary>
        Public Property bins() As String
            Set(ByVal Value As String)
                m_bins = Value
            End Set
            Get
                Return m_bins
            End Get
        End Property

        Public Property na_rm() As Boolean
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
            Get
                Return m_na_rm
            End Get
        End Property

        Public Property show_legend() As String
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
            Get
                Return m_show_legend
            End Get
        End Property

        Public Property inherit_aes() As Boolean
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
            Get
                Return m_inherit_aes
            End Get
        End Property

        ''' <summary>
        ''' Assembles the layer in the same order as the histogram layer but without breaks. For
        ''' example, with no data, no aesthetics, a position text P and every other option at its
        ''' default, the result is geom_hex( + P + stat="binhex", na.rm=FALSE, inherit.aes=TRUE) +
        ''' and a line break.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp_text As String = ""
                tmp_text += "geom_hex("

                ' Data 
                If aes.Data <> "" Then tmp_text += "data=" & aes.DataFinal & ", "

                ' aes 
                Dim tmp As String = aes.GetAESProperties
                ' Wraps the aesthetics in aes(...) only when there are any. The inner trim strips
                ' the list's trailing separator before the closing parenthesis.
                If tmp <> "" Then
                    tmp_text += "aes(" & tmp
                    If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                    tmp_text += "), "
                End If

                ' non-aes
                tmp = aes.GetNonAESProperties()
                ' Adds the settings that are not mapped aesthetics exactly as geom_aes returns
                ' them.
                If tmp <> "" Then
                    tmp_text += tmp
                End If

                ' position 
                tmp_text += position.RCode

                ' Other properties
                If stat <> "" Then tmp_text += "stat=""" & stat & """, "
                ' Numeric options are pasted unquoted, so a value like 0.5 reaches R as a number.
                If binwidth <> "" Then tmp_text += "binwidth=" & binwidth & ", "
                If bins <> "" Then tmp_text += "bins=" & bins & ", "
                If na_rm = True Then tmp_text += "na.rm=TRUE, " Else tmp_text += "na.rm=FALSE, "
                If show_legend <> "" Then tmp_text += "show.legend=" & show_legend & ", "
                If inherit_aes = True Then tmp_text += "inherit.aes=TRUE, " Else tmp_text += "inherit.aes=FALSE, "
                ' This trim is always applied, because the inherit.aes fragment ending in ", " is
                ' always the last one added.
                If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                tmp_text += ") + "
                tmp_text += vbNewLine

                Return tmp_text

            End Get
        End Property

    End Class


    ''' <summary>
    ''' A layer for boxed text labels. It has the text layer's options plus three box settings whose
    ''' defaults are non-empty R expressions, so those settings appear in every call unless cleared.
    ''' </summary>
    <Serializable()>
    Public Class geom_label

        Public parent As Plot

        ''' <summary>
        ''' Creates the geom_aes with the kind "label" so that the aes object knows which layer it
        ''' belongs to.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("label", Me)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return "geom_label"
            End Get
        End Property

        ''' <summary>
        ''' A display image path and nothing more; RCode never reads it.
        ''' </summary>
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_label.png"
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

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Textual annotations"
            End Get
        End Property

        ''' <summary>
        ''' Filled in by the constructor and read by RCode without a null check.
        ''' </summary>
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"

        ''' <summary>
        ''' Written as parse=TRUE or parse=FALSE on every call.
        ''' </summary>
        Private m_parse As Boolean = False
        ''' <summary>
        ''' Both nudge values start empty, which lets RCode write the position argument. Filling
        ''' either one switches the position argument off.
        ''' </summary>
        Private m_nudge_x As String = ""
        Private m_nudge_y As String = ""
        ''' <summary>
        ''' Stored as R source: the doubled quotes inside the literal produce unit(0.25, "lines") in
        ''' the output, which is a grid unit value.
        ''' </summary>
        Private m_label_padding As String = "unit(0.25, ""lines"")"
        Private m_label_r As String = "unit(0.15, ""lines"")"
        ''' <summary>
        ''' Kept as text even though it is numeric, so it is written unquoted as label.size=0.25.
        ''' </summary>
        Private m_label_size As String = "0.25"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        Public Property aes() As geom_aes
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
            Get
                Return m_aes
            End Get
        End Property

        Public Property position() As ggPosition
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
            Get
                Return m_position
            End Get
        End Property

        Public Property stat() As String
            Set(ByVal Value As String)
                m_stat = Value
            End Set
            Get
                Return m_stat
            End Get
        End Property

        ''' <summary>
        ''' In ggplot2, TRUE makes the label text be parsed as plotmath expressions rather than
        ''' shown literally.
        ''' </summary>
        Public Property parse() As Boolean
            Set(ByVal Value As Boolean)
                m_parse = Value
            End Set
            Get
                Return m_parse
            End Get
        End Property

        ''' <summary>
        ''' Written unquoted after nudge_x=. Any non-empty value also removes the position argument
        ''' from the call.
        ''' </summary>
        Public Property nudge_x() As String
            Set(ByVal Value As String)
                m_nudge_x = Value
            End Set
            Get
                Return m_nudge_x
            End Get
        End Property

        Public Property nudge_y() As String
            Set(ByVal Value As String)
                m_nudge_y = Value
            End Set
            Get
                Return m_nudge_y
            End Get
        End Property

        ''' <summary>
        ''' Written after label.padding=: the property name uses an underscore, but the R argument
        ''' uses a dot.
        ''' </summary>
        Public Property label_padding() As String
            Set(ByVal Value As String)
                m_label_padding = Value
            End Set
            Get
                Return m_label_padding
            End Get
        End Property

        ''' <summary>
        ''' Written after label.r=, which sets the corner radius of the label box. An empty string
        ''' lets ggplot2 use its default.
        ''' </summary>
        Public Property label_r() As String
            Set(ByVal Value As String)
                m_label_r = Value
            End Set
            Get
                Return m_label_r
            End Get
        End Property

        ''' <summary>
        ''' Written after label.size=, which sets the width of the label border. It is omitted only
        ''' when empty.
        ''' </summary>
        Public Property label_size() As String
            Set(ByVal Value As String)
                m_label_size = Value
            End Set
            Get
                Return m_label_size
            End Get
        End Property

        Public Property na_rm() As Boolean
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
            Get
                Return m_na_rm
            End Get
        End Property

        Public Property show_legend() As String
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
            Get
                Return m_show_legend
            End Get
        End Property

        Public Property inherit_aes() As Boolean
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
            Get
                Return m_inherit_aes
            End Get
        End Property


        ''' <summary>
        ''' Builds the label layer call in the shared order. The one difference is that the position
        ''' is written only when neither nudge value is set, while the nudge values themselves are
        ''' written later among the other options.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp_text As String = ""
                tmp_text += "geom_label("

                ' Data 
                If aes.Data <> "" Then tmp_text += "data=" & aes.DataFinal & ", "

                ' aes 
                Dim tmp As String = aes.GetAESProperties
                ' An empty aesthetic list adds nothing, so a label layer with no mappings of its
                ' own relies on inherit.aes.
                If tmp <> "" Then
                    tmp_text += "aes(" & tmp
                    If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                    tmp_text += "), "
                End If

                ' Non aes 
                tmp = aes.GetNonAESProperties()
                ' These fragments are appended before the position text, so their order in the
                ' output follows geom_aes.
                If tmp <> "" Then
                    tmp_text += tmp
                End If

                ' Position
                If nudge_x = "" And nudge_y = "" Then
                    ' Position is written only while both nudge values are empty, because ggplot2
                    ' refuses a layer given both a position and nudge_x or nudge_y. For example,
                    ' nudge_y="0.5" drops the position and later adds nudge_y=0.5.
                    tmp_text += position.RCode
                End If

                ' Other properties
                If stat <> "" Then tmp_text += "stat=""" & stat & """, "
                ' parse is always written, so the default call contains parse=FALSE.
                If parse = True Then tmp_text += "parse=TRUE, " Else tmp_text += "parse=FALSE, "
                If nudge_x <> "" Then tmp_text += "nudge_x=" & nudge_x & ", "
                If nudge_y <> "" Then tmp_text += "nudge_y=" & nudge_y & ", "
                ' With all defaults these three are non-empty, so a default label call carries
                ' label.padding, label.r and label.size.
                If label_padding <> "" Then tmp_text += "label.padding=" & label_padding & ", "
                If label_r <> "" Then tmp_text += "label.r=" & label_r & ", "
                If label_size <> "" Then tmp_text += "label.size=" & label_size & ", "
                If na_rm = True Then tmp_text += "na.rm=TRUE, " Else tmp_text += "na.rm=FALSE, "
                If show_legend <> "" Then tmp_text += "show.legend=" & show_legend & ", "
                If inherit_aes = True Then tmp_text += "inherit.aes=TRUE, " Else tmp_text += "inherit.aes=FALSE, "
                ' Cuts the final ", ", which always comes from the inherit.aes fragment.
                If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                tmp_text += ") + "
                tmp_text += vbNewLine

                Return tmp_text

            End Get
        End Property

    End Class

    ''' <summary>
    ''' A plain text layer. It shares the label layer's parse and nudge handling and adds
    ''' check_overlap in place of the box settings.
    ''' </summary>
    <Serializable()>
    Public Class geom_text

        Public parent As Plot

        ''' <summary>
        ''' Creates the geom_aes with the kind "text", so the aes object and this layer refer to
        ''' each other from construction on.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("text", Me)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return "geom_text"
            End Get
        End Property

        ''' <summary>
        ''' An image path for display only.
        ''' </summary>
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_text.png"
            End Get
        End Property

        ''' <summary>
        ''' A display flag only; RCode never consults it.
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

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Textual annotations"
            End Get
        End Property

        ''' <summary>
        ''' Assigned only in the constructor or through the aes property setter.
        ''' </summary>
        Private m_aes As geom_aes
        ''' <summary>
        ''' A fresh "identity" position for each instance. It is ignored in the output while nudge_x
        ''' or nudge_y is set.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_parse As Boolean = False
        Private m_nudge_x As String = ""
        Private m_nudge_y As String = ""
        ''' <summary>
        ''' Always written, so even a default text layer emits check_overlap=FALSE.
        ''' </summary>
        Private m_check_overlap As Boolean = False
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        Public Property aes() As geom_aes
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
            Get
                Return m_aes
            End Get
        End Property

        Public Property position() As ggPosition
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
            Get
                Return m_position
            End Get
        End Property

        Public Property stat() As String
            Set(ByVal Value As String)
                m_stat = Value
            End Set
            Get
                Return m_stat
            End Get
        End Property

        Public Property parse() As Boolean
            Set(ByVal Value As Boolean)
                m_parse = Value
            End Set
            Get
                Return m_parse
            End Get
        End Property

        ''' <summary>
        ''' A non-empty value is pasted unquoted and also stops position.RCode from being added.
        ''' </summary>
        Public Property nudge_x() As String
            Set(ByVal Value As String)
                m_nudge_x = Value
            End Set
            Get
                Return m_nudge_x
            End Get
        End Property

        ''' <summary>
        ''' Works the same way as nudge_x. Either one alone is enough to suppress the position
        ''' argument.
        ''' </summary>
        Public Property nudge_y() As String
            Set(ByVal Value As String)
                m_nudge_y = Value
            End Set
            Get
                Return m_nudge_y
            End Get
        End Property

        ''' <summary>
        ''' In ggplot2, TRUE hides text that would overlap text already drawn in the same layer.
        ''' </summary>
        Public Property check_overlap() As Boolean
            Set(ByVal Value As Boolean)
                m_check_overlap = Value
            End Set
            Get
                Return m_check_overlap
            End Get
        End Property

        Public Property na_rm() As Boolean
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
            Get
                Return m_na_rm
            End Get
        End Property

        Public Property show_legend() As String
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
            Get
                Return m_show_legend
            End Get
        End Property

        Public Property inherit_aes() As Boolean
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
            Get
                Return m_inherit_aes
            End Get
        End Property

        ''' <summary>
        ''' Produces the text layer call. Its data and aesthetics handling matches the other layers,
        ''' and its position handling matches the label layer.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp_text As String = ""
                tmp_text += "geom_text("

                ' Data 
                If aes.Data <> "" Then tmp_text += "data=" & aes.DataFinal & ", "

                ' aes 
                Dim tmp As String = aes.GetAESProperties
                ' The aes block is written only when GetAESProperties returns something non-empty.
                If tmp <> "" Then
                    tmp_text += "aes(" & tmp
                    If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                    tmp_text += "), "
                End If

                ' Non aes 
                tmp = aes.GetNonAESProperties()
                If tmp <> "" Then
                    tmp_text += tmp
                End If

                ' Position
                If nudge_x = "" And nudge_y = "" Then
                    ' Skipped when a nudge value is set, so that the call never combines a
                    ' position with nudge arguments.
                    tmp_text += position.RCode
                End If

                ' Other properties
                If stat <> "" Then tmp_text += "stat=""" & stat & """, "
                ' parse and check_overlap are both Boolean and always written, so they appear even
                ' when false.
                If parse = True Then tmp_text += "parse=TRUE, " Else tmp_text += "parse=FALSE, "
                If nudge_x <> "" Then tmp_text += "nudge_x=" & nudge_x & ", "
                If nudge_y <> "" Then tmp_text += "nudge_y=" & nudge_y & ", "
                If check_overlap = True Then tmp_text += "check_overlap=TRUE, " Else tmp_text += "check_overlap=FALSE, "
                If na_rm = True Then tmp_text += "na.rm=TRUE, " Else tmp_text += "na.rm=FALSE, "
                If show_legend <> "" Then tmp_text += "show.legend=" & show_legend & ", "
                If inherit_aes = True Then tmp_text += "inherit.aes=TRUE, " Else tmp_text += "inherit.aes=FALSE, "
                ' This trim is guaranteed to fire, because the inherit.aes fragment always ends
                ' the list.
                If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                tmp_text += ") + "
                tmp_text += vbNewLine

                Return tmp_text

            End Get
        End Property

    End Class


    ''' <summary>
    ''' An area layer whose options are limited to stat, na.rm, show.legend and inherit.aes, plus
    ''' the shared data, aesthetics and position.
    ''' </summary>
    <Serializable()>
    Public Class geom_area

        Public parent As Plot

        ''' <summary>
        ''' Creates the geom_aes with the kind "area" and this layer as its owner.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("area", Me)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return "geom_area"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_area.png"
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

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Area plot"
            End Get
        End Property

        Private m_aes As geom_aes
        ''' <summary>
        ''' Unlike the other layers here, the area layer starts with a "stack" position, so its
        ''' position text differs from the identity default used elsewhere.
        ''' </summary>
        Private m_position As New ggPosition("stack")
        ''' <summary>
        ''' Written as stat="identity", so the y values are drawn as given rather than computed by a
        ''' stat.
        ''' </summary>
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        Public Property aes() As geom_aes
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
            Get
                Return m_aes
            End Get
        End Property

        Public Property position() As ggPosition
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
            Get
                Return m_position
            End Get
        End Property

        Public Property stat() As String
            Set(ByVal Value As String)
                m_stat = Value
            End Set
            Get
                Return m_stat
            End Get
        End Property

        Public Property na_rm() As Boolean
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
            Get
                Return m_na_rm
            End Get
        End Property

        Public Property show_legend() As String
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
            Get
                Return m_show_legend
            End Get
        End Property

        Public Property inherit_aes() As Boolean
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
            Get
                Return m_inherit_aes
            End Get
        End Property

        ''' <summary>
        ''' Same assembly as the other layers, with no layer-specific options beyond stat, na.rm,
        ''' show.legend and inherit.aes.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp_text As String = ""
                tmp_text += "geom_area("

                ' Data
                If aes.Data <> "" Then tmp_text += "data=" & aes.DataFinal & ", "

                ' aes 
                Dim tmp As String = aes.GetAESProperties
                ' Wraps non-empty aesthetics in aes(...) and strips their trailing separator
                ' before the closing parenthesis.
                If tmp <> "" Then
                    tmp_text += "aes(" & tmp
                    If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                    tmp_text += "), "
                End If

                ' Non aes 
                tmp = aes.GetNonAESProperties()
                If tmp <> "" Then
                    tmp_text += tmp
                End If

                ' Position
                tmp_text += position.RCode

                ' Other properties
                If stat <> "" Then tmp_text += "stat=""" & stat & """, "
                If na_rm = True Then tmp_text += "na.rm=TRUE, " Else tmp_text += "na.rm=FALSE, "
                If show_legend <> "" Then tmp_text += "show.legend=" & show_legend & ", "
                If inherit_aes = True Then tmp_text += "inherit.aes=TRUE, " Else tmp_text += "inherit.aes=FALSE, "
                ' The last fragment is always inherit.aes, so this trim always removes exactly two
                ' characters.
                If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                tmp_text += ") + "
                tmp_text += vbNewLine

                Return tmp_text

            End Get
        End Property

    End Class

    ''' <summary>
    ''' A ribbon layer that has the same option set and defaults as the area layer, except that its
    ''' position starts as "identity".
    ''' </summary>
    <Serializable()>
    Public Class geom_ribbon

        Public parent As Plot

        ''' <summary>
        ''' Creates the geom_aes with the kind "ribbon" so that later aesthetic edits go to this
        ''' layer's own aes object.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("ribbon", Me)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return "geom_ribbon"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_ribbon.png"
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

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Ribbon plot"
            End Get
        End Property

        Private m_aes As geom_aes
        ''' <summary>
        ''' Starts as "identity", unlike the area layer's "stack".
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        Public Property aes() As geom_aes
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
            Get
                Return m_aes
            End Get
        End Property

        Public Property position() As ggPosition
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
            Get
                Return m_position
            End Get
        End Property

        Public Property stat() As String
            Set(ByVal Value As String)
                m_stat = Value
            End Set
            Get
                Return m_stat
            End Get
        End Property

        Public Property na_rm() As Boolean
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
            Get
                Return m_na_rm
            End Get
        End Property

        Public Property show_legend() As String
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
            Get
                Return m_show_legend
            End Get
        End Property

        Public Property inherit_aes() As Boolean
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
            Get
                Return m_inherit_aes
            End Get
        End Property

        ''' <summary>
        ''' Builds the ribbon layer call. The output differs from the area layer's only in the
        ''' function name and whatever the position and aes objects produce.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp_text As String = ""
                tmp_text += "geom_ribbon("

                ' Data
                If aes.Data <> "" Then tmp_text += "data=" & aes.DataFinal & ", "

                ' aes 
                Dim tmp As String = aes.GetAESProperties
                ' Skips the aes(...) block entirely when there are no mapped aesthetics.
                If tmp <> "" Then
                    tmp_text += "aes(" & tmp
                    If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                    tmp_text += "), "
                End If

                ' Non aes 
                tmp = aes.GetNonAESProperties()
                If tmp <> "" Then
                    tmp_text += tmp
                End If

                ' Position
                tmp_text += position.RCode

                ' Other properties
                If stat <> "" Then tmp_text += "stat=""" & stat & """, "
                If na_rm = True Then tmp_text += "na.rm=TRUE, " Else tmp_text += "na.rm=FALSE, "
                If show_legend <> "" Then tmp_text += "show.legend=" & show_legend & ", "
                If inherit_aes = True Then tmp_text += "inherit.aes=TRUE, " Else tmp_text += "inherit.aes=FALSE, "
                ' Drops the trailing separator left by inherit.aes.
                If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                tmp_text += ") + "
                tmp_text += vbNewLine

                Return tmp_text

            End Get
        End Property

    End Class

    ''' <summary>
    ''' A line layer with the shared option set: stat, na.rm, show.legend and inherit.aes.
    ''' </summary>
    <Serializable()>
    Public Class geom_line

        Public parent As Plot

        ''' <summary>
        ''' Creates the geom_aes with the kind "line" and this layer as owner.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("line", Me)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return "geom_line"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_line.png "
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

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Connect observations, ordered by x value."
            End Get
        End Property

        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        Public Property aes() As geom_aes
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
            Get
                Return m_aes
            End Get
        End Property

        Public Property position() As ggPosition
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
            Get
                Return m_position
            End Get
        End Property

        Public Property stat() As String
            Set(ByVal Value As String)
                m_stat = Value
            End Set
            Get
                Return m_stat
            End Get
        End Property

        Public Property na_rm() As Boolean
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
            Get
                Return m_na_rm
            End Get
        End Property

        Public Property show_legend() As String
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
            Get
                Return m_show_legend
            End Get
        End Property

        Public Property inherit_aes() As Boolean
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
            Get
                Return m_inherit_aes
            End Get
        End Property


        ''' <summary>
        ''' Produces the line layer call using the same fragment order and final trim as the area
        ''' and ribbon layers.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp_text As String = ""
                tmp_text += "geom_line("

                ' Data
                If aes.Data <> "" Then tmp_text += "data=" & aes.DataFinal & ", "

                ' aes 
                Dim tmp As String = aes.GetAESProperties
                ' The inner trim applies to the aesthetic text just appended, because tmp_text
                ' ends with tmp at this point.
                If tmp <> "" Then
                    tmp_text += "aes(" & tmp
                    If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                    tmp_text += "), "
                End If

                ' Non aes 
                tmp = aes.GetNonAESProperties()
                If tmp <> "" Then
                    tmp_text += tmp
                End If

                ' Position
                tmp_text += position.RCode

                ' Other properties
                If stat <> "" Then tmp_text += "stat=""" & stat & """, "
                If na_rm = True Then tmp_text += "na.rm=TRUE, " Else tmp_text += "na.rm=FALSE, "
                If show_legend <> "" Then tmp_text += "show.legend=" & show_legend & ", "
                If inherit_aes = True Then tmp_text += "inherit.aes=TRUE, " Else tmp_text += "inherit.aes=FALSE, "
                ' Always removes two characters, because inherit.aes is always the last fragment
                ' written.
                If tmp_text.EndsWith(", ") Then tmp_text = tmp_text.Substring(0, tmp_text.Length - 2)
                tmp_text += ") + "
                tmp_text += vbNewLine

                Return tmp_text

            End Get
        End Property

    End Class

    <Serializable()>
    Partial Public Class geom_path

        ''' <summary>
        ''' Back-reference to the owning Plot, set once by the constructor.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Creates the geom_aes with the kind "path" and this layer as owner.
        ''' </summary>
        Public Sub New(ByVal par As Plot)
            parent = par
            aes = New geom_aes("path", Me)
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return "geom_path"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_path.png "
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

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Connect observations in original order."
            End Get
        End Property

        ''' <summary>
        ''' Left Nothing by the declaration and filled in by the constructor.
        ''' </summary>
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        Private m_stat As String = "identity"
        ''' <summary>
        ''' lineend, linejoin, linemitre and arrow hold R argument text. Their defaults are the R
        ''' values butt, round, 1 and NULL.
        ''' </summary>
        Private m_lineend As String = "butt"
        Private m_linejoin As String = "round"
        Private m_linemitre As String = 1
        ''' <summary>
        ''' Holds the literal text NULL, which is R's null value, rather than an empty string.
        ''' </summary>
        Private m_arrow As String = "NULL"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        Public Property aes() As geom_aes
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
            Get
                Return m_aes
            End Get
        End Property

        Public Property position() As ggPosition
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
            Get
                Return m_position
            End Get
        End Property

        Public Property stat() As String
            Set(ByVal Value As String)
                m_stat = Value
            End Set
            Get
                Return m_stat
            End Get
        End Property

        ''' <summary>
        ''' Free text. Nothing here checks that it names an R line end style.
        ''' </summary>
        Public Property lineend() As String
            Set(ByVal Value As String)
                m_lineend = Value
            End Set
            Get
                Return m_lineend
            End Get
        End Property


        ''' <summary>
        ''' Free text like lineend. Its default, round, is one of the ggplot2 line join styles.
        ''' </summary>
        Public Property linejoin() As String
            Set(ByVal Value As String)
                m_linejoin = Value
            End Set
            Get
                Return m_linejoin
            End Get
        End Property


        ''' <summary>
        ''' Declared as a String, so the numeric default is held as the text 1.
        ''' </summary>
        Public Property linemitre() As String
            Set(ByVal Value As String)
                m_linemitre = Value
            End Set
            Get
                Return m_linemitre
            End Get
        End Property


        ''' <summary>
        ''' Any R expression that builds an arrow can be stored here as text.
        ''' </summary>
        Public Property arrow() As String
            Set(ByVal Value As String)
                m_arrow = Value
            End Set
            Get
                Return m_arrow
            End Get
        End Property

        Public Property na_rm() As Boolean
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
            Get
                Return m_na_rm
            End Get
        End Property

        Public Property show_legend() As String
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
            Get
                Return m_show_legend
            End Get
        End Property

        Public Property inherit_aes() As Boolean
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
            Get
                Return m_inherit_aes
            End Get
        End Property


    End Class


End Class
