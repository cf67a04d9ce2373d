' Models a set of ggthemes colour and fill scales, plus a custom ggplot entry, as editable objects
' whose RCode property writes the matching R call. Each scale class keeps its arguments as strings
' in private fields behind plain get/set properties. RCode reads those properties in a fixed order
' and appends each non-empty one as name=value followed by ", ". It then trims the last separator
' and closes with ") + " and a line break, so the text can be followed by further ggplot terms.
' Text, Image and ToolTip return fixed display strings, while IsEnabled and parent hold state set
' from outside without changing what RCode produces.
Imports System.Windows
Imports System.Windows.Media

Partial Public Class DataClass

#Region "Classes for GGthemes"

    Partial Class scale_colour_pander
        ' ggthemes::scale_colour_pander(name="Status", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)

        Public Property breaks As String
            Get
                ' RCode pastes breaks after "breaks=" without adding quotes, so the value must
                ' already be R source such as c("Disease-Free", "ODC"); an empty string leaves the
                ' argument out of the call.
                Return m_breaks
            End Get
            Set(value As String)
                ' Stores the value as given with no trimming, so a value of only spaces is not
                ' equal to "" and is written into the call as breaks= followed by those spaces.
                m_breaks = value
            End Set
        End Property

        ''' <summary>
        ''' Pasted as raw R like breaks; when both are set, ggplot2 pairs the label vector with the
        ''' break vector by position, so c("DFS", "ODC") renames the two breaks in that order.
        ''' </summary>
        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
            End Set
        End Property

        ''' <summary>
        ''' Raw R expression for the scale limits, for example c("Disease-Free", "ODC") on a
        ''' discrete scale; leaving it as "" keeps limits out of the generated call so the R default
        ''' applies.
        ''' </summary>
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property

        ''' <summary>
        ''' Also pasted verbatim, for example c(0, 0). Because it is checked last, when it is set
        ''' its separator is the one RCode trims.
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
        ''' Rebuilt from the current property values on every read, so it reflects edits made at any
        ''' time; nothing is cached. Arguments come out in the fixed order name, breaks, labels,
        ''' limits, expand, whatever order they were set in.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_colour_pander("

                ' Only name gets wrapped in double quotes here, so it is entered as plain text. VB
                ' string comparison treats Nothing as equal to "", so a null value is skipped just
                ' like an empty one, and the same holds for every check below.
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                ' Removes the separator left by whichever argument came last. With every argument
                ' empty the text ends in "(" rather than ", ", so nothing is cut and the result is
                ' ggthemes::scale_colour_pander() + followed by a line break.
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                ' The trailing " + " and CRLF let the caller join this output directly with the
                ' next ggplot term; the text is not a complete R statement on its own.
                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Marked Serializable so its fields, including the argument strings, can be persisted. It has
    ''' the same five optional arguments and the same RCode layout as the colour version, but writes
    ''' ggthemes::scale_fill_pander so the palette applies to the fill aesthetic.
    ''' </summary>
    <Serializable()> Class scale_fill_pander
        ''' <summary>
        ''' Public link to the owning Plot, assigned from outside. None of the properties here read
        ''' it, so RCode gives the same text whether it is set or Nothing. Under field-based
        ''' serialization that honours the attribute, the referenced Plot is written along with this
        ''' object.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' New instances start enabled. RCode does not check this flag, so turning it off changes
        ''' nothing in the text RCode returns.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' All argument fields start as "", which RCode treats as not set, so a fresh instance
        ''' yields ggthemes::scale_fill_pander() + with no arguments.
        ''' </summary>
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Returns the class name verbatim, which also matches the R function RCode writes.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_pander"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                ' Relative pack URI into the Norvetix assembly's resources. All fill scales share
                ' this icon, and all colour scales use scale_colour.png.
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        ''' <summary>
        ''' Plain stored flag; setting it has no side effect on any other member.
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
        ''' Fixed hover text that does not change with the property values.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Fill Color scale from the pander package"
            End Get
        End Property

        ''' <summary>
        ''' Stored unquoted because RCode adds the quotes, so a value of Status becomes
        ''' name="Status" in the call.
        ''' </summary>
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        ''' <summary>
        ''' Raw R text, for example c("a", "b"); RCode prefixes breaks= and adds no quotes of its
        ''' own.
        ''' </summary>
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property

        ''' <summary>
        ''' Worked case: name = Status and labels = c("DFS", "ODC") give
        ''' ggthemes::scale_fill_pander(name="Status", labels=c("DFS", "ODC")) + and a line break,
        ''' since the empty breaks, limits and expand add nothing.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_fill_pander("

                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                ' Trims the final ", ". If only name is set, ...(name="Status", becomes
                ' ...(name="Status" before the closing ")" is added.
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                ' vbCrLf puts each generated term on its own line when several outputs are joined.
                str += ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Colour scale that writes ggthemes::scale_colour_ptol. It follows the same state and RCode
    ''' scheme as the pander classes: five string arguments, all empty by default, and no palette
    ''' argument of its own.
    ''' </summary>
    <Serializable()> Class scale_colour_ptol
        Public parent As Plot
        'ggthemes::scale_colour_ptol(breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)	

        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Held as plain text; RCode puts it inside double quotes as the scale title.
        ''' </summary>
        Private m_name As String = ""
        ''' <summary>
        ''' These four fields hold R expressions that RCode pastes without quoting, so values such
        ''' as c("a", "b") must keep their own quotes.
        ''' </summary>
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_ptol"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
                Return "Color Scale from Paul Tol's 'Colour Schemes'"
            End Get
        End Property

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property

        ''' <summary>
        ''' Example: limits = c("ODC", "Disease-Free") alone gives
        ''' ggthemes::scale_colour_ptol(limits=c("ODC", "Disease-Free")) + and a line break. The
        ''' order of the checks below fixes the argument order regardless of which properties were
        ''' set first.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_colour_ptol("

                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                ' The Substring cut is exactly two characters, matching the length of the ", "
                ' that each branch above appends.
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Fill version of the previous class, writing ggthemes::scale_fill_ptol; its fields, defaults
    ''' and RCode follow the same rules.
    ''' </summary>
    <Serializable()> Class scale_fill_ptol
        ''' <summary>
        ''' Owning Plot reference, left Nothing until assigned from outside; RCode works without it.
        ''' </summary>
        Public parent As Plot
        ' ggthemes::scale_fill_ptol(breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)	

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Matches the R function name that RCode writes for this class.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_ptol"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
                Return "Fill Color Scale from Paul Tol's 'Colour Schemes'"
            End Get
        End Property

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property

        ''' <summary>
        ''' Example: expand = c(0, 0) with name = Group gives
        ''' ggthemes::scale_fill_ptol(name="Group", expand=c(0, 0)) + and a line break. The name
        ''' argument is still written first even if expand was set earlier.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_fill_ptol("

                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Colour scale that writes ggthemes::scale_colour_solarized. It adds an accent argument that,
    ''' unlike name, is stored already quoted and is written before all the others.
    ''' </summary>
    <Serializable()> Class scale_colour_solarized
        Public parent As Plot
        'ggthemes::scale_colour_solarized(accent="red", name = "Actor", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' The default includes the double quotes, so RCode writes accent ="blue" without quoting
        ''' it again. A replacement must carry its own quotes, like "red" in the sample call above;
        ''' clearing it to "" drops accent from the call.
        ''' </summary>
        Private m_accent As String = ControlChars.Quote & "blue" & ControlChars.Quote

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_solarized"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
                Return "Solarized color scales"
            End Get
        End Property

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' No validation or quoting happens on set; the string is pasted into the R call as given.
        ''' </summary>
        Public Property accent As String
            Get
                Return m_accent
            End Get
            Set(value As String)
                m_accent = value
            End Set
        End Property

        ''' <summary>
        ''' With default state only accent is non-empty. The accent text is added with its
        ''' separator, the trim removes that separator, and the result is
        ''' ggthemes::scale_colour_solarized(accent ="blue") + with a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_colour_solarized("

                ' accent is checked first, so whenever it is set it leads the argument list. R
                ' ignores the space before "=", so the argument still binds by name.
                If accent <> "" Then str += "accent =" & accent & ", "
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Fill counterpart that writes ggthemes::scale_fill_solarized. It holds the same six arguments
    ''' with the same quoted accent default.
    ''' </summary>
    <Serializable()> Class scale_fill_solarized
        Public parent As Plot
        'ggthemes::scale_fill_solarized(accent="red", name = "Actor", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)	

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' Pre-quoted like the colour version; a value set without quotes would be read by R as a
        ''' variable name rather than a string.
        ''' </summary>
        Private m_accent As String = ControlChars.Quote & "blue" & ControlChars.Quote

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_solarized"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
                Return "Solarized fill color scales"
            End Get
        End Property

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Public Property accent As String
            Get
                Return m_accent
            End Get
            Set(value As String)
                m_accent = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_fill_solarized("

                ' Example: accent set to "red" with its quotes and name = Actor give
                ' ggthemes::scale_fill_solarized(accent ="red", name="Actor") + followed by a line
                ' break.
                If accent <> "" Then str += "accent =" & accent & ", "
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Colour scale that writes ggthemes::scale_colour_stata. It adds a scheme argument that is
    ''' stored quoted and written first, just as accent is in the solarized classes.
    ''' </summary>
    <Serializable()> Class scale_colour_stata
        Public parent As Plot
        'ggthemes::scale_colour_stata(name="Actor",scheme = "s2color", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' The quoted default means RCode emits scheme  ="s2color" when the value is left
        ''' unchanged; setting "" removes the argument so R uses its own default.
        ''' </summary>
        Private m_scheme As String = ControlChars.Quote & "s2color" & ControlChars.Quote

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_stata"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
                Return "Stata color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Accepts any string; the quotes are part of the stored value and are not added by RCode.
        ''' </summary>
        Public Property scheme As String
            Get
                Return m_scheme
            End Get
            Set(value As String)
                m_scheme = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_colour_stata("

                ' Leading argument when non-empty; the extra spaces before "=" are insignificant
                ' to R.
                If scheme <> "" Then str += "scheme  =" & scheme & ", "
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                ' With the default scheme and nothing else set, this trim turns ...s2color", into
                ' ...s2color", so the call ends as ggthemes::scale_colour_stata(scheme
                ' ="s2color") + .
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Fill counterpart that writes ggthemes::scale_fill_stata, with the same scheme default and
    ''' argument order as the colour class.
    ''' </summary>
    <Serializable()> Class scale_fill_stata
        Public parent As Plot
        'ggthemes::scale_fill_stata(name="Actor",scheme = "s2color", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)	

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        Private m_scheme As String = ControlChars.Quote & "s2color" & ControlChars.Quote

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_stata"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
        ''' <summary>
        ''' Same hover text as the colour class, so the two entries differ in Text and Image rather
        ''' than ToolTip.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Stata color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Public Property scheme As String
            Get
                Return m_scheme
            End Get
            Set(value As String)
                m_scheme = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_fill_stata("

                ' Example: scheme cleared to "" and breaks = c("a", "b") give
                ' ggthemes::scale_fill_stata(breaks=c("a", "b")) + and a line break.
                If scheme <> "" Then str += "scheme  =" & scheme & ", "
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Colour scale that writes ggthemes::scale_colour_tableau. It adds a palette argument that is
    ''' stored quoted and written first.
    ''' </summary>
    <Serializable()> Class scale_colour_tableau
        Public parent As Plot
        'ggthemes::scale_colour_tableau(palette="Classic 10",name="Actor", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' Stored quoted because RCode pastes palette unchanged, so the default gives
        ''' palette="Classic 10". Clearing it to "" drops the argument entirely.
        ''' </summary>
        Private m_palette As String = ControlChars.Quote & "Classic 10" & ControlChars.Quote

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_tableau"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
                Return "Tableau color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' Expected to hold a quoted R string; the getter returns it with the quotes included.
        ''' </summary>
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_colour_tableau("

                ' palette leads the argument list. With the default palette and name = Actor the
                ' result is ggthemes::scale_colour_tableau(palette="Classic 10", name="Actor") +
                ' and a line break.
                If palette <> "" Then str += "palette=" & palette & ", "
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Fill counterpart that writes ggthemes::scale_fill_tableau, sharing the default palette and
    ''' argument order with the colour class.
    ''' </summary>
    <Serializable()> Class scale_fill_tableau
        Public parent As Plot
        'ggthemes::scale_fill_tableau(palette="Classic 10",name="Actor", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)	

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        Private m_palette As String = ControlChars.Quote & "Classic 10" & ControlChars.Quote

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_tableau"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
                Return "Tableau color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_fill_tableau("

                ' Example: palette cleared to "" and limits = c("x", "y") give
                ' ggthemes::scale_fill_tableau(limits=c("x", "y")) + and a line break.
                If palette <> "" Then str += "palette=" & palette & ", "
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Colour scale that writes ggthemes::scale_colour_wsj. Like the tableau classes, it carries a
    ''' quoted palette that RCode writes first.
    ''' </summary>
    <Serializable()> Class scale_colour_wsj
        Public parent As Plot
        'ggthemes::scale_colour_wsj(palette= "colors6",name="Actor", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' The default is already quoted, so RCode writes palette="colors6" as it stands; an empty
        ''' value omits palette entirely.
        ''' </summary>
        Private m_palette As String = ControlChars.Quote & "colors6" & ControlChars.Quote

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_wsj"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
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
                Return "Wall Street Journal color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_colour_wsj("

                ' With only the default palette set, the text grows to
                ' ...scale_colour_wsj(palette="colors6", and the trim then removes the ", ". The
                ' result is ggthemes::scale_colour_wsj(palette="colors6") + and a line break.
                If palette <> "" Then str += "palette=" & palette & ", "
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Fill counterpart that writes ggthemes::scale_fill_wsj, with the same quoted default palette
    ''' as the colour class.
    ''' </summary>
    <Serializable()> Class scale_fill_wsj
        Public parent As Plot
        'ggthemes::scale_fill_wsj(palette= "colors6",name="Actor", breaks=c("Disease-Free", "ODC"), labels=c("DFS", "ODC"), na.translate=FALSE)

        Private m_IsEnabled As Boolean = True
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""
        ''' <summary>
        ''' Each instance keeps its own copy of this field, so changing one instance's palette
        ''' leaves other instances unchanged.
        ''' </summary>
        Private m_palette As String = ControlChars.Quote & "colors6" & ControlChars.Quote

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_wsj"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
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
                Return "Wall Street Journal fill color scales"
            End Get
        End Property
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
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
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                m_limits = value
            End Set
        End Property
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str += "ggthemes::scale_fill_wsj("

                ' Example: the default palette plus labels = c("DFS", "ODC") give
                ' ggthemes::scale_fill_wsj(palette="colors6", labels=c("DFS", "ODC")) + and a line
                ' break.
                If palette <> "" Then str += "palette=" & palette & ", "
                If name <> "" Then str += "name=""" & name & """, "
                If breaks <> "" Then str += "breaks=" & breaks & ", "
                If labels <> "" Then str += "labels=" & labels & ", "
                If limits <> "" Then str += "limits=" & limits & ", "
                If expand <> "" Then str += "expand=" & expand & ", "
                ' Trims by length rather than searching. This works because the EndsWith check
                ' ensures the last two characters are the separator.
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)

                str += ") + " & vbCrLf
                Return str
            End Get
        End Property

    End Class

#End Region

#Region "Custom ggplot array"
    <Serializable()> Partial Class gg_custom
        ''' <summary>
        ''' Owning Plot reference, public and assigned from outside, as in the scale classes.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Starts enabled, the same default the scale classes use.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                ' The name the plot is built with, not an R function name; loading a project
                ' looks for it.
                Return "gg_custom"
            End Get
        End Property

        ''' <summary>
        ''' Points to its own icon path, separate from the scale icons.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_custom.png"
            End Get
        End Property

        ''' <summary>
        ''' Initial R layer text for a new custom entry: a point layer with no arguments.
        ''' </summary>
        Private m_code As String = "geom_point()"
        ''' <summary>
        ''' Explicit parameterless constructor. The field initialisers above still run, so a new
        ''' instance starts enabled with m_code set to geom_point().
        ''' </summary>
        Public Sub New()
        End Sub

    End Class
#End Region

End Class
