' Holds the editable settings for a set of R plot scale calls, plus an expand_limits entry, each
' as a nested serializable class that stores every argument as a raw string. Each class pairs its
' mutable properties with read-only Text, Image and ToolTip values for display. Every class except
' expand_limits also has an RCode property that turns the current settings into one R call ending
' in " + " and a line break, so the call can be chained onto a larger plot expression. RCode
' appends one "arg=value, " piece for each non-empty property in a fixed order, trims the last
' separator, then closes the call. Only name is wrapped in quotes by the code, and guide as well
' in scale_linetype_identity; every other value is pasted in exactly as typed and must already be
' valid R.
Partial Public Class DataClass

#Region "DataClass.vb"

    ''' <summary>
    ''' Settings for a manual shape scale. values is emitted first because it carries the shape list
    ''' the scale maps to; each other argument is optional and left out when blank.
    ''' </summary>
    <Serializable()>
    Public Class scale_shape_manual
        ''' <summary>
        ''' Public field rather than a property. The class is marked Serializable and this field is
        ''' not marked NonSerialized, so binary serialization follows this reference into the Plot
        ''' object as well.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Starts True. RCode never reads this flag, so whoever assembles the script decides
        ''' whether a disabled scale is skipped.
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
        ''' Empty by default, so a new instance emits no values argument until one is entered, for
        ''' example c(16, 17).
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
        ''' Blank here, so na.value is omitted by default. The linetype classes below instead
        ''' default to a quoted "blank".
        ''' </summary>
        Private m_na_value As String = ""
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal value As String)
                m_na_value = value
            End Set
        End Property

        ''' <summary>
        ''' Entered without surrounding quotes: RCode adds them, so typing Group produces
        ''' name="Group".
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
        ''' Pasted verbatim, so character breaks must carry their own R quoting, for example c("a",
        ''' "b").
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

        ''' <summary>
        ''' Matches the function name that RCode writes, so the label shown and the call produced
        ''' stay the same.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_shape_manual"
            End Get
        End Property

        ''' <summary>
        ''' WPF pack path to an image resource. The file must be built into the Norvetix assembly at
        ''' this path, or the icon does not load.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_shape.png"
            End Get
        End Property

        ''' <summary>
        ''' Same tooltip text as the other manual scale classes.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Create your own discrete scale."
            End Get
        End Property

        Public ReadOnly Property RCode As String
            Get
                ' Builds the call left to right. Argument order in the output follows the order of
                ' the If lines, not the order in which the properties were set.
                Dim Result As String = ""
                Result &= "scale_shape_manual("
                ' VB string inequality treats Nothing as equal to "", so a property set to Nothing
                ' is skipped just like an empty one.
                If values <> "" Then Result &= "values=" & values & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                ' name is the only argument quoted here; its text goes between the quotes
                ' unchanged, with no escaping.
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Strips the separator left by the last argument. With values="c(1,2)" and
                ' name="A", the text is scale_shape_manual(values=c(1,2), name="A", and trimming
                ' removes the final comma and space. With every field blank nothing was added, the
                ' test fails, and the result is scale_shape_manual().
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                ' The trailing plus means another term is expected after this line in the
                ' assembled R expression.
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Identity linetype scale: data values are used as line types directly. It has no values or
    ''' na_value argument, and its guide defaults to "none".
    ''' </summary>
    <Serializable()>
    Public Class scale_linetype_identity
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
        ''' Stored without quotes because RCode adds them. This is the opposite of scale_size, whose
        ''' guide default carries its own quotes.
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

        ''' <summary>
        ''' Emitted as the function name by RCode below.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_linetype_identity"
            End Get
        End Property

        ''' <summary>
        ''' Shares its icon with the other two linetype classes.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_linetype.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Use values without scaling."
            End Get
        End Property

        ''' <summary>
        ''' With only the defaults, the result is scale_linetype_identity(guide="none") + and a
        ''' CRLF, because guide is the only argument that is not empty.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_linetype_identity("
                ' Wraps guide in quotes, so a value that is already quoted would come out
                ' double-quoted.
                If guide <> "" Then Result &= "guide=""" & guide & """, "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Same trailing-separator trim as in the other classes: at least guide normally
                ' precedes it, so the test usually succeeds.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Discrete linetype scale. Its properties match scale_linetype_manual except that it has no
    ''' values argument.
    ''' </summary>
    <Serializable()>
    Public Class scale_linetype_discrete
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
        ''' The default includes its own double quotes, so RCode emits na.value="blank" without
        ''' adding quotes. A user value has to be quoted the same way.
        ''' </summary>
        Private m_na_value As String = """blank"""
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal value As String)
                m_na_value = value
            End Set
        End Property

        ''' <summary>
        ''' Typed bare, because RCode wraps it in quotes.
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

        ''' <summary>
        ''' Used as the call name in RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_linetype_discrete"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_linetype.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Scale For line patterns."
            End Get
        End Property

        ''' <summary>
        ''' With only the defaults, the result is scale_linetype_discrete(na.value="blank") + and a
        ''' CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_linetype_discrete("
                ' Inserted verbatim, unlike name on the next line.
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Trims the last ", ". With the defaults, the text before trimming is
                ' scale_linetype_discrete(na.value="blank", and after it the call closes cleanly.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Manual linetype scale. values comes first and holds the user's line types as an R
    ''' expression; na_value defaults to a quoted "blank" as in scale_linetype_discrete.
    ''' </summary>
    <Serializable()>
    Public Class scale_linetype_manual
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
        ''' Empty by default, so only na.value appears until values is filled in, for example
        ''' c("solid", "dashed").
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
        ''' Carries its own quotes; clearing it to "" drops na.value from the output entirely.
        ''' </summary>
        Private m_na_value As String = """blank"""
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

        ''' <summary>
        ''' Used as the call name in RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_linetype_manual"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_linetype.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Create your own discrete scale."
            End Get
        End Property

        ''' <summary>
        ''' With only the defaults, the result is scale_linetype_manual(na.value="blank") + and a
        ''' CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_linetype_manual("
                ' Emitted first so the mapping values lead the argument list.
                If values <> "" Then Result &= "values=" & values & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' With values=c("solid","dotted") and the defaults, the result before trimming is
                ' scale_linetype_manual(values=c("solid","dotted"), na.value="blank", and the trim
                ' then removes the final separator.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Discrete alpha scale. range and na_value have non-empty defaults, so even an untouched
    ''' instance emits two arguments.
    ''' </summary>
    <Serializable()>
    Public Class scale_alpha_discrete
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
        ''' A complete R vector expression, pasted verbatim after range=.
        ''' </summary>
        Private m_range As String = "c(0.1, 1)"
        Public Property range As String
            Get
                Return m_range
            End Get
            Set(ByVal value As String)
                m_range = value
            End Set
        End Property

        ''' <summary>
        ''' A numeric literal emitted unquoted as na.value=0.
        ''' </summary>
        Private m_na_value As String = "0"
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

        ''' <summary>
        ''' Used as the call name in RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_alpha_discrete"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_alpha.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Scale For alpha."
            End Get
        End Property

        ''' <summary>
        ''' With only the defaults, the result is scale_alpha_discrete(range=c(0.1, 1), na.value=0)
        ''' + and a CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_alpha_discrete("
                ' Written before na.value; this order holds for all three alpha classes.
                If range <> "" Then Result &= "range=" & range & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Removes the separator left by the last argument written, whichever it is.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same properties and defaults as scale_alpha_discrete; only Text, ToolTip and RCode differ.
    ''' </summary>
    <Serializable()>
    Public Class scale_alpha_manual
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

        Private m_range As String = "c(0.1, 1)"
        Public Property range As String
            Get
                Return m_range
            End Get
            Set(ByVal value As String)
                m_range = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted unquoted, as in the other alpha classes.
        ''' </summary>
        Private m_na_value As String = "0"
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

        ''' <summary>
        ''' Used as the call name in RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_alpha_manual"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_alpha.png"
            End Get
        End Property

        ''' <summary>
        ''' Same tooltip text as the other manual scale classes.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Create your own discrete scale."
            End Get
        End Property

        ''' <summary>
        ''' The range field holds the manual values. With only the defaults the output is
        ''' scale_alpha_manual(values=c(0.1, 1), na.value=0) + and CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_alpha_manual("
                If range <> "" Then Result &= "values=" & range & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' The defaults leave na.value=0 as the last argument, so its separator is the one
                ' removed.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Continuous alpha scale with the same properties and defaults as scale_alpha_discrete; its
    ''' RCode differs only in the function name.
    ''' </summary>
    <Serializable()>
    Public Class scale_alpha_continuous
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
        ''' With the default, an untouched instance writes range=c(0.1, 1).
        ''' </summary>
        Private m_range As String = "c(0.1, 1)"
        Public Property range As String
            Get
                Return m_range
            End Get
            Set(ByVal value As String)
                m_range = value
            End Set
        End Property

        Private m_na_value As String = "0"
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

        ''' <summary>
        ''' Used as the call name in RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_alpha_continuous"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_alpha.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Smooth alpha"
            End Get
        End Property

        ''' <summary>
        ''' With only the defaults, the result is scale_alpha_continuous(range=c(0.1, 1),
        ''' na.value=0) + and a CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_alpha_continuous("
                If range <> "" Then Result &= "range=" & range & ", "
                If na_value <> "" Then Result &= "na.value=" & na_value & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                ' Same trailing-separator trim as the other classes.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Size scale. It has no expand argument, writes name first, and ends with range, trans and
    ''' guide, which are the three arguments with non-empty defaults.
    ''' </summary>
    <Serializable()>
    Public Class scale_size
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

        ''' <summary>
        ''' R vector text, pasted as is after range=.
        ''' </summary>
        Private m_range As String = "c(1,6)"
        Public Property range As String
            Get
                Return m_range
            End Get
            Set(ByVal value As String)
                m_range = value
            End Set
        End Property

        ''' <summary>
        ''' The default carries its own quotes, so RCode writes trans="identity" unchanged. Any
        ''' replacement needs the same quoting.
        ''' </summary>
        Private m_trans As String = """identity"""
        Public Property trans As String
            Get
                Return m_trans
            End Get
            Set(ByVal value As String)
                m_trans = value
            End Set
        End Property

        ''' <summary>
        ''' Already quoted, because RCode adds no quotes around guide in this class, unlike
        ''' scale_linetype_identity.
        ''' </summary>
        Private m_guide As String = """legend"""
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal value As String)
                m_guide = value
            End Set
        End Property

        ''' <summary>
        ''' Used as the call name in RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_size"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_size.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Scale size"
            End Get
        End Property

        ''' <summary>
        ''' With only the defaults, the result is scale_size(range=c(1,6), trans="identity",
        ''' guide="legend") + and a CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_size("
                ' The only argument that RCode quotes in this class.
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If range <> "" Then Result &= "range=" & range & ", "
                If trans <> "" Then Result &= "trans=" & trans & ", "
                ' Written last, so in the default output this is the separator that the trim
                ' removes.
                If guide <> "" Then Result &= "guide=" & guide & ", "
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Radius scale with the same properties, defaults and argument order as scale_size; only Text,
    ''' ToolTip and the emitted function name differ.
    ''' </summary>
    <Serializable()>
    Public Class scale_radius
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

        ''' <summary>
        ''' Same default text as scale_size, c(1,6), emitted verbatim.
        ''' </summary>
        Private m_range As String = "c(1,6)"
        Public Property range As String
            Get
                Return m_range
            End Get
            Set(ByVal value As String)
                m_range = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted default, emitted as trans="identity".
        ''' </summary>
        Private m_trans As String = """identity"""
        Public Property trans As String
            Get
                Return m_trans
            End Get
            Set(ByVal value As String)
                m_trans = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted default, emitted as guide="legend" with no quotes added.
        ''' </summary>
        Private m_guide As String = """legend"""
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal value As String)
                m_guide = value
            End Set
        End Property

        ''' <summary>
        ''' Used as the call name in RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_radius"
            End Get
        End Property

        ''' <summary>
        ''' Reuses the scale_size icon.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_size.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Scale radius"
            End Get
        End Property

        ''' <summary>
        ''' With only the defaults, the result is scale_radius(range=c(1,6), trans="identity",
        ''' guide="legend") + and a CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_radius("
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If range <> "" Then Result &= "range=" & range & ", "
                If trans <> "" Then Result &= "trans=" & trans & ", "
                If guide <> "" Then Result &= "guide=" & guide & ", "
                ' Trims the separator after guide, or after whichever argument was written last.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Area size scale. It uses max_size instead of range, and it does have expand, unlike
    ''' scale_size and scale_radius.
    ''' </summary>
    <Serializable()>
    Public Class scale_size_area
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
        ''' A numeric literal kept as text and emitted unquoted as max_size=6. Clearing it omits the
        ''' argument.
        ''' </summary>
        Private m_max_size As String = "6"
        Public Property max_size As String
            Get
                Return m_max_size
            End Get
            Set(ByVal value As String)
                m_max_size = value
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

        ''' <summary>
        ''' Empty by default, so expand is written only once a value is entered.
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
        ''' Quoted default, emitted verbatim as trans="identity".
        ''' </summary>
        Private m_trans As String = """identity"""
        Public Property trans As String
            Get
                Return m_trans
            End Get
            Set(ByVal value As String)
                m_trans = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted default; RCode adds no quotes around guide here.
        ''' </summary>
        Private m_guide As String = """legend"""
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal value As String)
                m_guide = value
            End Set
        End Property

        ''' <summary>
        ''' Used as the call name in RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_size_area"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_size.png"
            End Get
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Scale area"
            End Get
        End Property

        ''' <summary>
        ''' With only the defaults, the result is scale_size_area(max_size=6, trans="identity",
        ''' guide="legend") + and a CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Result As String = ""
                Result &= "scale_size_area("
                ' Written first, ahead of name, so with a name set the output begins
                ' scale_size_area(max_size=6, name="...".
                If max_size <> "" Then Result &= "max_size=" & max_size & ", "
                If name <> "" Then Result &= "name=""" & name & """, "
                If breaks <> "" Then Result &= "breaks=" & breaks & ", "
                If labels <> "" Then Result &= "labels=" & labels & ", "
                If limits <> "" Then Result &= "limits=" & limits & ", "
                If expand <> "" Then Result &= "expand=" & expand & ", "
                If trans <> "" Then Result &= "trans=" & trans & ", "
                If guide <> "" Then Result &= "guide=" & guide & ", "
                ' Same trailing-separator trim as in every other RCode here.
                If Result.EndsWith(", ") Then Result = Result.Substring(0, Result.Length - 2)
                Result &= ") + " & vbCrLf
                Return Result
            End Get
        End Property
    End Class

    <Serializable()>
    Partial Public Class expand_limits
        ''' <summary>
        ''' Public field that binary serialization follows into the Plot object, as in the scale
        ''' classes.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Starts True, like the scale classes.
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
        ''' x, y, alpha and colour are raw strings, empty by default, with the same verbatim-text
        ''' convention as the scale arguments.
        ''' </summary>
        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property

        Private m_alpha As String = ""
        Public Property alpha As String
            Get
                Return m_alpha
            End Get
            Set(ByVal value As String)
                m_alpha = value
            End Set
        End Property

        Private m_colour As String = ""
        Public Property colour As String
            Get
                Return m_colour
            End Get
            Set(ByVal value As String)
                m_colour = value
            End Set
        End Property

        Private m_fill As String = ""
        Private m_size As String = ""
        Private m_stroke As String = ""

        ''' <summary>
        ''' Display label for this entry, in the same form as the Text property of the scale
        ''' classes.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "expand_limits"
            End Get
        End Property

        ''' <summary>
        ''' Pack path to this entry's own icon, which is not shared with any scale class.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/expand_limits.png"
            End Get
        End Property

        ''' <summary>
        ''' Shown as the hover text for this entry.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Expand the plot limits With data."
            End Get
        End Property

    End Class

#End Region

End Class
