Partial Public Class DataClass

    ' Scales created by Functions.AddGeomToPlot and the pairs panel editor and edited through
    ' prop_scale_colour_hue, _identity, _manual, _grey and prop_scale_shape_discrete (with c_scale
    ' for name, breaks, labels, limits and expand). Options are R text pasted in as they are, and
    ' an empty one is left out, as in the scales of DataClass.37.vb.

    <Serializable()>
    Public Class scale_colour_hue
        ''' <summary>
        ''' Back-reference to the owning Plot. Nothing in this class reads it. The class is marked
        ''' Serializable and this field has no NonSerialized mark, so a formatter that follows the
        ''' attribute serializes the referenced Plot along with the scale. That Plot therefore has
        ''' to be serializable too whenever the field is set.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Starts as True. RCode never reads this flag, so switching it off changes nothing in the
        ''' generated text. It has an effect only where a caller checks it before asking for RCode.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' RCode writes this as h= without quotes, so R evaluates it. The default expression adds
        ''' 15 to both ends and becomes c(15, 375). A value that is not a valid R expression makes
        ''' the whole scale call fail in R, not here.
        ''' </summary>
        Private m_h As String = "c(0, 360) + 15"
        Public Property h As String
            Get
                Return m_h
            End Get
            Set(ByVal value As String)
                m_h = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted as c=, so "100" reaches R as the number 100. No check is made that the
        ''' text is numeric.
        ''' </summary>
        Private m_c As String = "100"
        Public Property c As String
            Get
                Return m_c
            End Get
            Set(ByVal value As String)
                m_c = value
            End Set
        End Property

        ''' <summary>
        ''' Same handling as c: "65" becomes l=65 in the call.
        ''' </summary>
        Private m_l As String = "65"
        Public Property l As String
            Get
                Return m_l
            End Get
            Set(ByVal value As String)
                m_l = value
            End Set
        End Property

        ''' <summary>
        ''' R names this argument h.start. A Visual Basic identifier cannot contain a dot, so the
        ''' property uses an underscore and RCode restores the dot when it writes the argument.
        ''' </summary>
        Private m_h_start As String = "0"
        Public Property h_start As String
            Get
                Return m_h_start
            End Get
            Set(ByVal value As String)
                m_h_start = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text, not a number, so RCode can paste it straight in: "-1" becomes
        ''' direction=-1. Any other text is passed through just as unchecked.
        ''' </summary>
        Private m_direction As String = "1"
        Public Property direction As String
            Get
                Return m_direction
            End Get
            Set(ByVal value As String)
                m_direction = value
            End Set
        End Property

        ''' <summary>
        ''' The doubled quotes in the Visual Basic literal store the value as "grey50" with its
        ''' quotes included. RCode appends it untouched and gets na.value="grey50". A value entered
        ''' without its own quotes reaches R as a bare name and is evaluated as a variable.
        ''' </summary>
        Private m_na_value As String = """grey50"""
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal value As String)
                m_na_value = value
            End Set
        End Property

        ''' <summary>
        ''' The only option RCode wraps in quotes, so it holds plain title text rather than an R
        ''' expression. Setting it to Group gives name="Group".
        ''' </summary>
        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike name, this is pasted raw, so a vector of break positions has to be written as R
        ''' code, for example c(0, 50, 100).
        ''' </summary>
        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        ''' <summary>
        ''' Pasted raw like breaks. Literal label text needs its own quotes inside an R vector, for
        ''' example c("low", "high").
        ''' </summary>
        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R text. A limits vector such as c("a", "b") goes into the call unchanged.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R text, written as expand= only when not empty.
        ''' </summary>
        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the same name that RCode writes as the function it calls. Changing one without
        ''' the other would make the label disagree with the generated code.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_hue"
            End Get
        End Property

        ''' <summary>
        ''' A WPF pack URI to an image resource compiled into the application's component assembly.
        ''' Every colour scale in this file returns the same path, so the icon does not tell the
        ''' colour scales apart.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property

        ''' <summary>
        ''' Fixed help text. It has no link to the current option values.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Evenly spaced hues on the colour wheel."
            End Get
        End Property

        ''' <summary>
        ''' With the defaults: scale_colour_hue(h=c(0, 360) + 15, c=100, l=65, h.start=0, direction=1,
        ''' na.value="grey50") + and CRLF. h, c, l, h_start and direction are plain R numbers or
        ''' vectors; direction is "1" or "-1" as the panel writes it.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' Each present option is appended with a trailing ", ". Every argument therefore
                ' ends the same way, and only the final separator has to be removed afterwards.
                Dim Result As String = ""
                Result &= "scale_colour_hue("
                ' The order of these tests sets the order of arguments in the call. R matches them
                ' by name, so the order matters only for how the text reads.
                If h <> "" Then Result &= "h=" & h & ", "
                If c <> "" Then Result &= "c=" & c & ", "
                If l <> "" Then Result &= "l=" & l & ", "
                If h_start <> "" Then Result &= "h.start=" & h_start & ", "
                If direction <> "" Then Result &= "direction=" & direction & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                ' Only name gets quotes added here. If the stored name itself contains a double
                ' quote, that quote ends the R string early.
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Trims the last separator. With only h set to 10, Result is
                ' "scale_colour_hue(h=10, ", which becomes "scale_colour_hue(h=10". If every
                ' option is empty, Result is still "scale_colour_hue(" with no separator, nothing
                ' is trimmed, and the output is scale_colour_hue() + followed by CRLF.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                ' The closing ") + " and line break leave the R expression open. The next ggplot2
                ' term can then be appended on its own line without adding a + in between.
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Matches scale_colour_hue option for option, with the same defaults. Only Text, Image and the
    ''' function name written by RCode differ, so a change to one class's options needs the same
    ''' change in the other to keep them in step.
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_hue
        ''' <summary>
        ''' Back-reference to the owning Plot, unused inside the class. As in scale_colour_hue, it
        ''' is serialized together with the scale.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Not read by RCode. It matters only to callers that check it.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted as h=, so R evaluates it to c(15, 375) with this default.
        ''' </summary>
        Private m_h As String = "c(0, 360) + 15"
        Public Property h As String
            Get
                Return m_h
            End Get
            Set(ByVal value As String)
                m_h = value
            End Set
        End Property

        ''' <summary>
        ''' Written as c=100 with this default. The text is not checked for being a number.
        ''' </summary>
        Private m_c As String = "100"
        Public Property c As String
            Get
                Return m_c
            End Get
            Set(ByVal value As String)
                m_c = value
            End Set
        End Property

        Private m_l As String = "65"
        Public Property l As String
            Get
                Return m_l
            End Get
            Set(ByVal value As String)
                m_l = value
            End Set
        End Property

        ''' <summary>
        ''' RCode turns this property name into R's h.start, because the dot cannot appear in a
        ''' Visual Basic name.
        ''' </summary>
        Private m_h_start As String = "0"
        Public Property h_start As String
            Get
                Return m_h_start
            End Get
            Set(ByVal value As String)
                m_h_start = value
            End Set
        End Property

        ''' <summary>
        ''' Text such as "1" or "-1", pasted in unquoted.
        ''' </summary>
        Private m_direction As String = "1"
        Public Property direction As String
            Get
                Return m_direction
            End Get
            Set(ByVal value As String)
                m_direction = value
            End Set
        End Property

        ''' <summary>
        ''' Stores the quotes as part of the value, giving na.value="grey50". Clearing it omits
        ''' na.value from the call.
        ''' </summary>
        Private m_na_value As String = """grey50"""
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal value As String)
                m_na_value = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted by RCode, so it takes plain text. The breaks, labels, limits and expand options
        ''' below take R expressions.
        ''' </summary>
        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_hue"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Evenly spaced hues on the colour wheel."
            End Get
        End Property

        ''' <summary>
        ''' Same as scale_colour_hue, for fill.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' Uses the same separator-then-trim scheme as scale_colour_hue: every argument is
                ' added with ", " and the last one is cut before the closing parenthesis.
                Dim Result As String = ""
                Result &= "scale_fill_hue("
                If h <> "" Then Result &= "h=" & h & ", "
                If c <> "" Then Result &= "c=" & c & ", "
                If l <> "" Then Result &= "l=" & l & ", "
                If h_start <> "" Then Result &= "h.start=" & h_start & ", "
                If direction <> "" Then Result &= "direction=" & direction & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                ' Adds quotes around the name. Every other option here is written exactly as
                ' stored.
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' When every option has been cleared, nothing ends in ", ", so nothing is cut and
                ' the result is scale_fill_hue() + followed by CRLF.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                ' The trailing + and line break let the caller put the next ggplot2 term on the
                ' following line.
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Identity scales hold only guide and the common name, breaks, labels, limits and expand
    ''' options. There are no colour-generation settings, because the data values are used as they
    ''' stand.
    ''' </summary>
    <Serializable()>
    Public Class scale_colour_identity
        ''' <summary>
        ''' Back-reference to the owning Plot. It is unused here but serialized with the scale.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Not consulted by RCode.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Stored without quotes, unlike na_value in the hue and manual scales, because RCode adds
        ''' them. Entering "legend" with quotes included would produce guide=""legend"", which is
        ''' invalid R. Clearing it omits guide entirely.
        ''' </summary>
        Private m_guide As String = "none"
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal value As String)
                m_guide = value
            End Set
        End Property

        ''' <summary>
        ''' The one other option that RCode quotes, so it takes plain text.
        ''' </summary>
        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R expression pasted after breaks=.
        ''' </summary>
        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_identity"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Use values without scaling."
            End Get
        End Property

        ''' <summary>
        ''' guide is stored bare ("none", "colourbar" or "legend") and quoted here, as in
        ''' scale_linetype_identity. The defaults give scale_colour_identity(guide="none") + and CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_colour_identity("
                ' Wraps guide in quotes. The default "none" therefore becomes guide="none", which
                ' keeps this scale out of the legend.
                If guide <> "" Then Result &= "guide=""" & guide & """, "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Only the last separator is removed. With guide cleared and name set to Fill, the
                ' string "scale_colour_identity(name=\"Fill\", " becomes
                ' scale_colour_identity(name="Fill") before ") + " is added.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                ' The trailing + and CRLF leave room for the next ggplot2 term.
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same options, defaults and output shape as scale_colour_identity. Only the function name and
    ''' icon differ.
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_identity
        ''' <summary>
        ''' Back-reference to the owning Plot, unused inside the class and serialized with it.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Kept bare. RCode quotes it to give guide="none" by default.
        ''' </summary>
        Private m_guide As String = "none"
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal value As String)
                m_guide = value
            End Set
        End Property

        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_identity"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Use values without scaling."
            End Get
        End Property

        ''' <summary>
        ''' Same as scale_colour_identity, for fill.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_fill_identity("
                ' The only arguments quoted here are guide and name. The remaining ones are pasted
                ' as R text.
                If guide <> "" Then Result &= "guide=""" & guide & """, "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' With all options empty there is no separator to cut, giving
                ' scale_fill_identity() + followed by CRLF.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shape counterpart of the identity scales. It has the same options and the same quoting of
    ''' guide and name.
    ''' </summary>
    <Serializable()>
    Public Class scale_shape_identity
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Stored bare and quoted by RCode. It defaults to "none", so no shape legend is drawn
        ''' unless this is changed.
        ''' </summary>
        Private m_guide As String = "none"
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal value As String)
                m_guide = value
            End Set
        End Property

        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "scale_shape_identity"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_shape.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Use values without scaling."
            End Get
        End Property

        ''' <summary>
        ''' Same as scale_colour_identity, for shape.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_shape_identity("
                ' Same argument order and quoting as the other identity scales.
                If guide <> "" Then Result &= "guide=""" & guide & """, "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Cuts the final ", ". With only the default guide, the output is
                ' scale_shape_identity(guide="none") + followed by CRLF.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Manual scales hold a values vector and na_value in addition to the common options. The
    ''' colour list itself is supplied by the user as R text rather than generated.
    ''' </summary>
    <Serializable()>
    Public Class scale_colour_manual
        ''' <summary>
        ''' Back-reference to the owning Plot. Nothing here reads it, and it is serialized with the
        ''' scale.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' RCode does not check this flag.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Starts empty, so a new instance leaves values= out of the call. With values set to
        ''' c("red", "blue"), the output begins scale_colour_manual(values=c("red", "blue"),
        ''' na.value="grey50".
        ''' </summary>
        Private m_values As String = ""
        Public Property values As String
            Get
                Return m_values
            End Get
            Set(ByVal value As String)
                m_values = value
            End Set
        End Property

        ''' <summary>
        ''' Carries its own quotes, as in the hue scales. Clearing it drops na.value from the call.
        ''' </summary>
        Private m_na_value As String = """grey50"""
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal value As String)
                m_na_value = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted by RCode, unlike values, which must already be valid R.
        ''' </summary>
        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_manual"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Create your own discrete scale."
            End Get
        End Property

        ''' <summary>
        ''' values is R text such as c("red", "blue") and must be set, because R's scale_colour_manual
        ''' has no default for it. na_value keeps its own quotes.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_colour_manual("
                ' Written first and unquoted, so the text must be a complete R vector, including
                ' quotes around each colour name.
                If values <> "" Then Result &= "values=" & values & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' With values still empty, the string up to this point is
                ' "scale_colour_manual(na.value=\"grey50\", ", and the trim leaves
                ' scale_colour_manual(na.value="grey50".
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                ' The trailing + and line break expect another ggplot2 term to follow.
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Fill twin of scale_colour_manual, with the same defaults. values starts empty here as well.
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_manual
        ''' <summary>
        ''' Back-reference to the owning Plot, unused here and serialized with the scale.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R vector text. Until it is set, values= is absent from the generated call.
        ''' </summary>
        Private m_values As String = ""
        Public Property values As String
            Get
                Return m_values
            End Get
            Set(ByVal value As String)
                m_values = value
            End Set
        End Property

        ''' <summary>
        ''' Keeps its quotes, giving na.value="grey50" by default.
        ''' </summary>
        Private m_na_value As String = """grey50"""
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal value As String)
                m_na_value = value
            End Set
        End Property

        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_manual"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Create your own discrete scale."
            End Get
        End Property

        ''' <summary>
        ''' Same as scale_colour_manual, for fill.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_fill_manual("
                ' Unquoted, so c("red", "blue") is passed through as it is.
                If values <> "" Then Result &= "values=" & values & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Cuts the last ", " before the closing parenthesis. With all fields cleared,
                ' nothing is cut and the call is scale_fill_manual().
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Grey fill scale. Two numeric grey levels replace the hue settings, and na_value defaults to
    ''' red rather than grey50.
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_grey
        ''' <summary>
        ''' Back-reference to the owning Plot, unused here and serialized with the scale.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Pasted unquoted as start=. ggplot2 reads it as a grey level between 0 and 1, but no
        ''' range check is made here.
        ''' </summary>
        Private m_start As String = "0.2"
        Public Property start As String
            Get
                Return m_start
            End Get
            Set(ByVal value As String)
                m_start = value
            End Set
        End Property

        ''' <summary>
        ''' End is a reserved word in Visual Basic, so the property is named _end. RCode still
        ''' writes it as end= for R.
        ''' </summary>
        Private m_end As String = "0.8"
        Public Property _end As String
            Get
                Return m_end
            End Get
            Set(ByVal value As String)
                m_end = value
            End Set
        End Property

        ''' <summary>
        ''' Stored with its quotes, like na_value in the other scales, so it reaches R as the string
        ''' "red".
        ''' </summary>
        Private m_na_value As String = """red"""
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal value As String)
                m_na_value = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted by RCode, so it takes plain title text.
        ''' </summary>
        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_grey"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Sequential grey colour scale."
            End Get
        End Property

        ''' <summary>
        ''' Same as scale_colour_grey, for fill. The defaults give scale_fill_grey(start=0.2, end=0.8,
        ''' na.value="red") + and CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_fill_grey("
                If start <> "" Then Result &= "start=" & start & ", "
                ' Maps the _end property back to R's end argument. For example, a value of 0.9
                ' gives end=0.9.
                If _end <> "" Then Result &= "end=" & _end & ", "
                ' Written unquoted because the stored text already includes its quotes.
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' With start cleared and the other defaults kept, the string
                ' "scale_fill_grey(end=0.8, na.value=\"red\", " is cut to scale_fill_grey(end=0.8,
                ' na.value="red".
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                ' Leaves the expression open with a trailing + for the next term.
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shape scale whose only specific setting is a Boolean. Because of that, its RCode can never
    ''' produce an empty argument list.
    ''' </summary>
    <Serializable()>
    Public Class scale_shape_discrete
        ''' <summary>
        ''' Back-reference to the owning Plot, unused inside the class and serialized with it.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' A Boolean rather than R text, so it has no empty state. RCode cannot leave solid out,
        ''' only switch it between TRUE and FALSE.
        ''' </summary>
        Private m_solid As Boolean = True
        Public Property solid As Boolean
            Get
                Return m_solid
            End Get
            Set(ByVal value As Boolean)
                m_solid = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted by RCode. The options that follow are raw R text.
        ''' </summary>
        Private m_name As String = ""
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Private m_breaks As String = ""
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal value As String)
                m_breaks = value
            End Set
        End Property

        Private m_labels As String = ""
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal value As String)
                m_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                m_limits = value
            End Set
        End Property

        Private m_expand As String = ""
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "scale_shape_discrete"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_shape.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Scales for shapes, aka glyphs."
            End Get
        End Property

        ''' <summary>
        ''' solid is always written. The defaults give scale_shape_discrete(solid=TRUE) + and CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_shape_discrete("
                ' A single-line If with Else. It always appends solid with a trailing ", ", so the
                ' trim below always has a separator to cut. For example, solid False with name
                ' Group gives scale_shape_discrete(solid=FALSE, name="Group").
                If solid Then Result &= "solid=TRUE, " Else Result &= "solid=FALSE, "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Solid is always present, so this condition holds for every instance and removes
                ' exactly the final separator.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                ' The closing ") + " and CRLF let the next ggplot2 term follow on a new line.
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

End Class
