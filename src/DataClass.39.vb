' Nested classes of DataClass each model one R scale function from ggridges, viridis or ggthemes
' and turn the values set on them into R source. Arguments live in private fields behind plain
' get/set properties. Each RCode getter rebuilds the call on every read: the package-qualified
' name, each non-empty argument as name=value joined by ", ", a closing parenthesis, then " + "
' and a line break. Only name, option, guide and palette get quotes added; every other value goes
' in verbatim as R code. Text, Image and ToolTip return fixed strings, and RCode simply reflects
' whatever was set before it is read.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Data
Imports unvell.ReoGrid.CellTypes
Imports unvell.ReoGrid.Actions

Partial Public Class DataClass

#Region "Classes: Scales"
    ''' <summary>
    ''' Class that contains values for "scale_linetype_cyclical" plot function. 
    ''' <para>This code is needed for ggridges::scale_linetype_cyclical() function</para>
    ''' </summary>
    Partial Public Class scale_linetype_cyclical

        ''' <summary>
        ''' Builds ggridges::scale_linetype_cyclical(...) from values, na_value, name, breaks,
        ''' labels, limits and expand. They always appear in that fixed order, whatever order they
        ''' were set in. Each test against "" also skips a Nothing value, because VB string
        ''' comparison treats Nothing as equal to the empty string. Example: with only values =
        ''' c("solid", "dashed") set, the result is
        ''' ggridges::scale_linetype_cyclical(values=c("solid", "dashed")) followed by " + " and a
        ''' line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' The string is built by repeated concatenation; each If below appends one
                ' argument, and only when its text is non-empty.
                Dim str As String = ""
                str = str & "ggridges::scale_linetype_cyclical("


                ' values is written raw, so it must already be an R expression such as a c(...)
                ' vector; quoting it here would turn the whole vector into a single string.
                If (values <> "") Then
                    str = str & "values=" & values & ", "
                End If

                ' The property name uses an underscore but the R argument is na.value, so the
                ' dotted form is what gets written.
                If (na_value <> "") Then
                    str = str & "na.value=" & na_value & ", "
                End If


                ' name is the one argument this method quotes: a name of Linetype becomes
                ' name="Linetype", so it is entered as plain text rather than as R code.
                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                ' Every appended argument ends in ", ", so the last one leaves a dangling
                ' separator that would put a trailing comma inside the call; cutting two
                ' characters removes it. With no arguments set, the string ends in "(" instead,
                ' the test fails, and the call comes out empty as
                ' ggridges::scale_linetype_cyclical().
                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                ' R treats a line ending in + as continued, so another ggplot term has to follow
                ' this fragment for the assembled expression to be complete.
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_size_cyclical" plot function. 
    ''' <para>This code is needed for ggridges::scale_size_cyclical() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_size_cyclical
        ''' <summary>
        ''' Public field rather than a property, holding the Plot this scale belongs to. Because the
        ''' class is Serializable, binary serialization of a scale also reaches the Plot this field
        ''' points to.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Constant matching the R function name that RCode writes, without the ggridges:: prefix.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_size_cyclical"
            End Get
        End Property

        ''' <summary>
        ''' A resource path that WPF resolves inside the Norvetix assembly. Several scale classes
        ''' return the same path, so it does not identify the class; Text does.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_size.png"
            End Get
        End Property

        ''' <summary>
        ''' Starts True for every new instance; the flag does not change what RCode produces.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed help text, the same for every instance and unaffected by the argument values
        ''' below.
        ''' </summary>
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Discrete scale that cycles between values."
            End Get
        End Property

        'parameters
        Private m_values As String = ""
        ''' <summary>
        ''' Every argument field starts as an empty string, which RCode treats as unset, so a new
        ''' instance produces ggridges::scale_size_cyclical() with nothing between the parentheses.
        ''' </summary>
        Private m_na_value As String = ""
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        'properties
        Public Property values As String
            Get
                Return m_values
            End Get
            Set(ByVal tmp As String)
                ' No validation: any text, including an empty string, is stored as is and later
                ' pasted into RCode.
                m_values = tmp
            End Set
        End Property

        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal tmp As String)
                m_na_value = tmp
            End Set
        End Property

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property


        ''' <summary>
        ''' Same assembly steps as scale_linetype_cyclical, but the call is to
        ''' ggridges::scale_size_cyclical. Worked case: values = c(1, 3) and limits = c("a", "b")
        ''' leave "ggridges::scale_size_cyclical(values=c(1, 3), limits=c("a", "b"), " after the
        ''' checks. The trim turns that into ...limits=c("a", "b")), and then " + " and the line
        ''' break are added.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "ggridges::scale_size_cyclical("


                ' Numbers such as c(1, 3) go in unchanged, so sizes reach R as numerics, not
                ' strings.
                If (values <> "") Then
                    str = str & "values=" & values & ", "
                End If

                ' na.value is raw here too: a numeric size is entered as a bare number, while a
                ' string would need its own quotes.
                If (na_value <> "") Then
                    str = str & "na.value=" & na_value & ", "
                End If


                ' Quoted by this method, so a name of Size comes out as name="Size".
                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                ' The trim only runs when the last appended piece left ", ". Without the check, an
                ' instance with no arguments would lose the last two characters of the function
                ' name and parenthesis, l(.
                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                ' Appended even when no argument is set, so every fragment ends the same way: ")"
                ' then " + " then CRLF.
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_colour_viridis" plot function. 
    ''' <para>This code is needed for viridis::scale_colour_viridis() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_colour_viridis
        ''' <summary>
        ''' Same kind of Plot link as in the other scale classes; it plays no part in RCode.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' The returned text has no package prefix; RCode adds viridis:: itself.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_viridis"
            End Get
        End Property

        ''' <summary>
        ''' The colour image path is shared by several colour scales in this file.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Both viridis classes return this same tooltip, so it does not distinguish colour from
        ''' fill.
        ''' </summary>
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Viridis color scale"
            End Get
        End Property

        'parameters
        Private m_alpha As String = "1"
        ''' <summary>
        ''' If no field in this block is changed, RCode returns
        ''' viridis::scale_colour_viridis(alpha=1, begin=0, end=1, direction=1, discrete=FALSE,
        ''' option="D", na.value="grey50", guide="colourbar") + followed by a line break. Setting a
        ''' text field to an empty string drops that argument, so R's own default applies to it.
        ''' </summary>
        Private m_begin As String = "0"
        ''' <summary>
        ''' begin and end are kept as text and written without quotes, so any numeric R expression
        ''' can be entered.
        ''' </summary>
        Private m_end As String = "1"
        ''' <summary>
        ''' Stored as a Boolean even though the direction property is typed String; the property
        ''' converts in both directions.
        ''' </summary>
        Private m_direction As Boolean = False
        ''' <summary>
        ''' Always written as discrete=TRUE or discrete=FALSE, so unlike the text fields it has no
        ''' "unset" state.
        ''' </summary>
        Private m_discrete As Boolean = False
        ''' <summary>
        ''' Stored without quotes; RCode adds them, so the default D becomes option="D".
        ''' </summary>
        Private m_option As String = "D"
        ''' <summary>
        ''' Unlike option, na.value is pasted raw by RCode, so the default already carries its own
        ''' double quotes to reach R as the string grey50. A replacement colour must include quotes
        ''' too, or R reads it as a variable name.
        ''' </summary>
        Private m_na_value As String = Chr(34) & "grey50" & Chr(34)
        ''' <summary>
        ''' Also stored unquoted, because RCode quotes guide: colourbar becomes guide="colourbar".
        ''' </summary>
        Private m_guide As String = "colourbar"
        ''' <summary>
        ''' This and the four fields after it start empty, so they are left out of RCode until set.
        ''' </summary>
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        'properties
        Public Property alpha As String
            Get
                Return m_alpha
            End Get
            Set(ByVal tmp As String)
                m_alpha = tmp
            End Set
        End Property

        Public Property begin As String
            Get
                Return m_begin
            End Get
            Set(ByVal tmp As String)
                m_begin = tmp
            End Set
        End Property

        ''' <summary>
        ''' The underscore keeps the name off the VB reserved word End; RCode still writes the R
        ''' argument as end=.
        ''' </summary>
        Public Property _end As String
            Get
                Return m_end
            End Get
            Set(ByVal tmp As String)
                m_end = tmp
            End Set
        End Property


        ''' <summary>
        ''' Declared As String over a Boolean field. The getter returns the Boolean converted to the
        ''' text "True" or "False", and the setter converts back with CBool.
        ''' </summary>
        Public Property direction As String
            Get
                Return m_direction
            End Get
            Set(ByVal tmp As String)
                ' CBool accepts True or False text and numeric text, with any non-zero number
                ' meaning True. Text it cannot read, including an empty string, raises an
                ' InvalidCastException and leaves m_direction unchanged.
                m_direction = CBool(tmp)
            End Set
        End Property

        ''' <summary>
        ''' A real Boolean, unlike direction, so callers set it without any text conversion.
        ''' </summary>
        Public Property discrete As Boolean
            Get
                Return m_discrete
            End Get
            Set(ByVal tmp As Boolean)
                m_discrete = tmp
            End Set
        End Property

        ''' <summary>
        ''' The underscore avoids the VB keyword Option; the argument is written to R as option=.
        ''' </summary>
        Public Property _option As String
            Get
                Return m_option
            End Get
            Set(ByVal tmp As String)
                m_option = tmp
            End Set
        End Property

        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal tmp As String)
                m_na_value = tmp
            End Set
        End Property

        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal tmp As String)
                m_guide = tmp
            End Set
        End Property

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property


        ''' <summary>
        ''' Emits up to thirteen arguments in a fixed order: alpha, begin, end, direction, discrete,
        ''' option, na.value, guide, name, breaks, labels, limits, expand. Text arguments are
        ''' skipped when empty, but direction and discrete are always present. Example: alpha "0.7",
        ''' begin "", discrete True and everything else at defaults gives
        ''' viridis::scale_colour_viridis(alpha=0.7, end=1, direction=1, discrete=TRUE, option="D",
        ''' na.value="grey50", guide="colourbar").
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "viridis::scale_colour_viridis("


                ' alpha is pasted as a bare value, so 0.5 reaches R as the numeric 0.5.
                If (alpha <> "") Then
                    str = str & "alpha=" & alpha & ", "
                End If

                If (begin <> "") Then
                    str = str & "begin=" & begin & ", "
                End If

                ' Written with the R argument name end, taking its value from the _end property
                ' without quotes.
                If (_end <> "") Then
                    str = str & "end=" & _end & ", "
                End If

                ' CBool turns the "True"/"False" text from the getter back into a Boolean. True
                ' means reversed, as the panel's "reversed" box shows it, and is written as
                ' direction=-1; False, the default, as direction=1. Unlike the text options, this
                ' argument is never left out.
                If (CBool(direction)) Then
                    str = str & "direction=-1, "
                Else
                    str = str & "direction=1, "
                End If

                ' Written as the R logical constants TRUE and FALSE in capitals, which is how R
                ' spells them.
                If (discrete) Then
                    str = str & "discrete=TRUE, "
                Else
                    str = str & "discrete=FALSE, "
                End If

                ' option and guide are quoted here, so their fields hold bare words. na.value
                ' below is not quoted, which is why its field carries its own quotes.
                If (_option <> "") Then
                    str = str & "option=" & Chr(34) & _option & Chr(34) & ", "
                End If

                ' With the pre-quoted default this prints na.value="grey50"; a value set without
                ' quotes goes through exactly as typed.
                If (na_value <> "") Then
                    str = str & "na.value=" & na_value & ", "
                End If

                If (guide <> "") Then
                    str = str & "guide=" & Chr(34) & guide & Chr(34) & ", "
                End If

                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                ' direction and discrete are always appended, so for this class the string always
                ' ends in ", " at this point and the trim always runs.
                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_fill_viridis" plot function. 
    ''' <para>This code is needed for viridis::scale_fill_viridis() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_viridis
        Public parent As Plot

        ''' <summary>
        ''' This class differs from scale_colour_viridis only in the function name, the image and
        ''' nothing else; its fields, defaults and argument order match.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_viridis"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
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
                Return "Viridis color scale"
            End Get
        End Property

        'parameters
        Private m_alpha As String = "1"
        ''' <summary>
        ''' Defaults match scale_colour_viridis field for field, so a new fill scale produces the
        ''' same argument list under viridis::scale_fill_viridis.
        ''' </summary>
        Private m_begin As String = "0"
        Private m_end As String = "1"
        Private m_direction As Boolean = False
        Private m_discrete As Boolean = False
        Private m_option As String = "D"
        ''' <summary>
        ''' Same pre-quoted default as in the colour class: na.value is the one string argument that
        ''' RCode inserts without adding quotes.
        ''' </summary>
        Private m_na_value As String = Chr(34) & "grey50" & Chr(34)
        Private m_guide As String = "colourbar"
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        'properties
        Public Property alpha As String
            Get
                Return m_alpha
            End Get
            Set(ByVal tmp As String)
                m_alpha = tmp
            End Set
        End Property

        Public Property begin As String
            Get
                Return m_begin
            End Get
            Set(ByVal tmp As String)
                m_begin = tmp
            End Set
        End Property

        Public Property _end As String
            Get
                Return m_end
            End Get
            Set(ByVal tmp As String)
                m_end = tmp
            End Set
        End Property


        ''' <summary>
        ''' Same String-over-Boolean arrangement as the colour class. Reading gives "True" or
        ''' "False", never -1 or 1; the -1/1 form exists only in RCode's output.
        ''' </summary>
        Public Property direction As String
            Get
                Return m_direction
            End Get
            Set(ByVal tmp As String)
                m_direction = CBool(tmp)
            End Set
        End Property

        Public Property discrete As Boolean
            Get
                Return m_discrete
            End Get
            Set(ByVal tmp As Boolean)
                m_discrete = tmp
            End Set
        End Property

        Public Property _option As String
            Get
                Return m_option
            End Get
            Set(ByVal tmp As String)
                m_option = tmp
            End Set
        End Property

        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(ByVal tmp As String)
                m_na_value = tmp
            End Set
        End Property

        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal tmp As String)
                m_guide = tmp
            End Set
        End Property

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property


        ''' <summary>
        ''' Worked example: begin "0.2", _end "0.8", direction "True", discrete False, _option "B",
        ''' guide "" and the rest at defaults. This gives viridis::scale_fill_viridis(alpha=1,
        ''' begin=0.2, end=0.8, direction=-1, discrete=FALSE, option="B", na.value="grey50")
        ''' followed by " + " and a line break; the empty guide drops out.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "viridis::scale_fill_viridis("


                If (alpha <> "") Then
                    str = str & "alpha=" & alpha & ", "
                End If

                If (begin <> "") Then
                    str = str & "begin=" & begin & ", "
                End If

                If (_end <> "") Then
                    str = str & "end=" & _end & ", "
                End If

                ' True (reversed) is written as direction=-1 and False as direction=1, the same
                ' mapping as in scale_colour_viridis. The argument is always present.
                If (CBool(direction)) Then
                    str = str & "direction=-1, "
                Else
                    str = str & "direction=1, "
                End If

                ' discrete is a plain Boolean, so it is tested directly, with no CBool step.
                If (discrete) Then
                    str = str & "discrete=TRUE, "
                Else
                    str = str & "discrete=FALSE, "
                End If

                If (_option <> "") Then
                    str = str & "option=" & Chr(34) & _option & Chr(34) & ", "
                End If

                If (na_value <> "") Then
                    str = str & "na.value=" & na_value & ", "
                End If

                ' An empty guide drops the argument. Any other value is quoted, so it has to be a
                ' guide name; an R call placed here would reach R as a string.
                If (guide <> "") Then
                    str = str & "guide=" & Chr(34) & guide & Chr(34) & ", "
                End If

                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                ' As in the colour class, direction and discrete guarantee at least one argument,
                ' so there is always a separator to cut.
                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_colour_calc" plot function. 
    ''' <para>This code is needed for ggthemes::scale_colour_calc() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_colour_calc
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_calc"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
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
                Return "LibreOffice Calc color scales"
            End Get
        End Property


        'parameters
        Private m_name As String = ""
        ''' <summary>
        ''' This and the other general scale fields start empty, so a fresh instance writes
        ''' ggthemes::scale_colour_calc() with nothing between the parentheses.
        ''' </summary>
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        'properties

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property

        ''' <summary>
        ''' Only the general scale arguments are checked: name, breaks, labels, limits and expand.
        ''' Example: name "Group" and breaks c("a", "b") give
        ''' ggthemes::scale_colour_calc(name="Group", breaks=c("a", "b")) + followed by a line
        ''' break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "ggthemes::scale_colour_calc("


                ' name is the only argument quoted in this class; the other four must be valid R
                ' as entered.
                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                ' breaks goes in verbatim, so category values need their own R quotes inside a c()
                ' call.
                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                ' For an instance with nothing set, the string is ggthemes::scale_colour_calc( and
                ' EndsWith is false. Nothing is removed, and the closing parenthesis makes an
                ' empty call.
                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_fill_calc" plot function. 
    ''' <para>This code is needed for ggthemes::scale_fill_calc() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_calc
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_calc"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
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
                Return "LibreOffice Calc fill color scales"
            End Get
        End Property


        'parameters
        Private m_name As String = ""
        ''' <summary>
        ''' Empty defaults as in scale_colour_calc; the two classes differ only in function name,
        ''' image and tooltip.
        ''' </summary>
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        'properties

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property

        ''' <summary>
        ''' Example: limits c("x", "y", "z") alone gives ggthemes::scale_fill_calc(limits=c("x",
        ''' "y", "z")). If expand c(0, 0) is also set, it follows as expand=c(0, 0), because the
        ''' order of the checks, not the order of setting, fixes the argument order.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "ggthemes::scale_fill_calc("


                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                ' Two characters are removed because the separator is a comma plus a space.
                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_colour_canva" plot function. 
    ''' <para>This code is needed for ggthemes::scale_colour_canva() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_colour_canva
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_canva"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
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
                Return "Discrete color scale using canva.com color palettes"
            End Get
        End Property


        'parameters
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Unlike the other fields, palette starts non-empty, so a new instance already writes
        ''' palette="Fresh and bright". Set it to an empty string to leave the palette to R.
        ''' </summary>
        Private m_palette As String = "Fresh and bright"

        'properties

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property

        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(ByVal tmp As String)
                ' The text is not checked against any list of palettes; it is quoted and passed to
                ' R as given.
                m_palette = tmp
            End Set
        End Property


        ''' <summary>
        ''' palette is checked first, so it leads the argument list whenever it is set. Example:
        ''' palette left at its default and name "Type" give
        ''' ggthemes::scale_colour_canva(palette="Fresh and bright", name="Type") + followed by a
        ''' line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "ggthemes::scale_colour_canva("

                ' Both palette and name are wrapped in quotes; the remaining arguments are raw R.
                If (palette <> "") Then
                    str = str & "palette=" & Chr(34) & palette & Chr(34) & ", "
                End If

                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                ' With the default palette in place, the string ends in ", " here, so the trim
                ' runs unless palette has been cleared and nothing else set.
                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_fill_canva" plot function. 
    ''' <para>This code is needed for ggthemes::scale_fill_canva() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_canva
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_canva"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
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
                Return "Discrete fill color scale using canva.com color palettes"
            End Get
        End Property


        'parameters
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Same non-empty default palette as scale_colour_canva, so a fresh fill scale also names a
        ''' palette.
        ''' </summary>
        Private m_palette As String = "Fresh and bright"

        'properties

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property

        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(ByVal tmp As String)
                m_palette = tmp
            End Set
        End Property

        ''' <summary>
        ''' Same argument order as the colour version, but producing
        ''' ggthemes::scale_fill_canva(...). Example: palette "" and labels c("low", "high") give
        ''' ggthemes::scale_fill_canva(labels=c("low", "high")).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "ggthemes::scale_fill_canva("

                If (palette <> "") Then
                    str = str & "palette=" & Chr(34) & palette & Chr(34) & ", "
                End If

                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If


                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_colour_colorblind" plot function. 
    ''' <para>This code is needed for ggthemes::scale_colour_colorblind() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_colour_colorblind
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_colorblind"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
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
                Return "Colorblind (Discrete) Color Scale"
            End Get
        End Property


        'parameters
        Private m_name As String = ""
        ''' <summary>
        ''' Empty defaults, so a fresh instance writes ggthemes::scale_colour_colorblind().
        ''' </summary>
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        'properties

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property


        ''' <summary>
        ''' Worked case: expand c(0, 0) and name "" give
        ''' ggthemes::scale_colour_colorblind(expand=c(0, 0)) + followed by a line break. The empty
        ''' name is skipped rather than written as name="".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "ggthemes::scale_colour_colorblind("


                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_fill_colorblind" plot function. 
    ''' <para>This code is needed for ggthemes::scale_fill_colorblind() function</para>
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_colorblind
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_colorblind"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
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
                Return "Colorblind (Discrete) Fill Color Scale"
            End Get
        End Property


        'parameters
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        'properties

        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal tmp As String)
                m_expand = tmp
            End Set
        End Property


        ''' <summary>
        ''' Mirrors the colour version under ggthemes::scale_fill_colorblind. For example, name Fill
        ''' and limits c("a", "b") give (name="Fill", limits=c("a", "b")).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str = str & "ggthemes::scale_fill_colorblind("

                If (name <> "") Then
                    str = str & "name=" & Chr(34) & name & Chr(34) & ", "
                End If

                If (breaks <> "") Then
                    str = str & "breaks=" & breaks & ", "
                End If

                If (labels <> "") Then
                    str = str & "labels=" & labels & ", "
                End If

                If (limits <> "") Then
                    str = str & "limits=" & limits & ", "
                End If

                If (expand <> "") Then
                    str = str & "expand=" & expand & ", "
                End If

                If (str.EndsWith(", ")) Then
                    str = str.Substring(0, str.Length - 2)
                End If

                str = str & ")"
                str = str & " + " & vbCrLf

                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that contains values for "scale_colour_economist" plot function. 
    ''' <para>This code is needed for ggthemes::scale_colour_economist() function</para>
    ''' </summary>
    <Serializable()>
    Partial Public Class scale_colour_economist
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_economist"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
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
                Return "Economist color scales"
            End Get
        End Property

        'parameters
        Private m_name As String = ""
        ''' <summary>
        ''' The text fields start empty, as in the other ggthemes classes.
        ''' </summary>
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' A Boolean field starting False, unlike the text fields above, which start empty.
        ''' </summary>
        Private m_stata As Boolean = False

        'properties
        Public Property name As String
            Get
                Return m_name
            End Get
            Set(ByVal tmp As String)
                m_name = tmp
            End Set
        End Property

        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(ByVal tmp As String)
                m_breaks = tmp
            End Set
        End Property

        Public Property labels As String
            Get
                Return m_labels
            End Get
            Set(ByVal tmp As String)
                m_labels = tmp
            End Set
        End Property

        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal tmp As String)
                m_limits = tmp
            End Set
        End Property

    End Class
#End Region

End Class
