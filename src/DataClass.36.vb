' Builds R plotting code for colour and fill scales, one nested class per scale function. Each
' class stores that function's arguments as strings behind properties, and its RCode property
' turns them into one call. RCode reads the arguments in a fixed order and skips any that are
' empty. It wraps a few text arguments in quotes and inserts the rest verbatim, then removes the
' last separator and ends with " + " and a line break so calls can be chained. Text, ToolTip and
' Image give a fixed label, hint and icon path. No state is shared between classes, and RCode can
' be read at any time, reflecting the current values.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Controls.DataVisualization

Partial Public Class DataClass

    Partial Class scale_colour_gradient2

        ''' <summary>
        ''' Held verbatim and emitted without quotes as midpoint=..., so it must already be a valid
        ''' R expression such as 0 or 0.5. An empty string leaves the argument out of the call
        ''' entirely, and R then uses its own default.
        ''' </summary>
        Public Property midpoint As String
            Get
                Return m_midpoint
            End Get
            Set(value As String)
                m_midpoint = value
            End Set
        End Property
        ''' <summary>
        ''' RCode emits this as na.value=, the dotted R spelling. The text is placed as is, so a
        ''' colour name must carry its own quote characters, for example "grey50" including the
        ''' quotes.
        ''' </summary>
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike most arguments, RCode wraps this one in double quotes itself, so store the bare
        ''' word, for example colourbar. A value that already holds quotes would come out with them
        ''' doubled.
        ''' </summary>
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(value As String)
                m_guide = value
            End Set
        End Property
        ''' <summary>
        ''' Also quoted by RCode: a value of Sales is written as name="Sales". Empty omits the
        ''' argument.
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
        ''' Inserted verbatim, so any R vector expression works; for example c(0, 50, 100) is
        ''' written as breaks=c(0, 50, 100).
        ''' </summary>
        Public Property breaks As String
            Get
                Return m_breaks
            End Get
            Set(value As String)
                m_breaks = value
            End Set
        End Property
        ''' <summary>
        ''' Inserted verbatim like breaks, so a character vector must include its own quotes inside
        ''' the R expression.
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
        ''' Inserted verbatim; for example c(-1, 1) is written as limits=c(-1, 1).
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
        ''' Inserted verbatim; empty omits it.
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
        ''' Reads low, mid, high, midpoint, na_value, guide, name, breaks, labels, limits and expand
        ''' in that order, appending "arg=value, " for each non-empty one. It then trims the final
        ''' separator and closes the call. The string is rebuilt on every read, so it always
        ''' reflects the latest setter calls.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' Starts empty and grows by concatenation. Nothing is cached, so no state needs
                ' resetting between reads.
                Dim Res As String = ""

                ' The opening text matches the R function name that Text reports for the fill
                ' counterpart's pattern. Every later fragment is appended after this opening
                ' parenthesis.
                Res &= "scale_colour_gradient2("
                'Parameters
                If low <> "" Then
                    ' VB's <> on strings treats Nothing as equal to "", so a property set to
                    ' Nothing is skipped just like an empty one, and its concatenation never runs.
                    Res &= "low=" & low & ", "
                End If
                ' Each present argument adds its own trailing ", ", so no step needs to know which
                ' argument comes last. The surplus separator after the final one is cut below.
                If mid <> "" Then
                    Res &= "mid=" & mid & ", "
                End If
                If high <> "" Then
                    Res &= "high=" & high & ", "
                End If
                If midpoint <> "" Then
                    ' Written without quotes, so midpoint=0 reaches R as a number.
                    Res &= "midpoint=" & midpoint & ", "
                End If
                If na_value <> "" Then
                    Res &= "na.value=" & na_value & ", "
                End If
                If guide <> "" Then
                    ' The quotes are added around whatever guide holds; colourbar becomes
                    ' guide="colourbar".
                    Res &= "guide=""" & guide & """, "
                End If
                If name <> "" Then
                    ' Name gets the same quoting as guide; every other argument in this call is
                    ' inserted verbatim.
                    Res &= "name=""" & name & """, "
                End If
                If breaks <> "" Then
                    Res &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    Res &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    Res &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    Res &= "expand=" & expand & ", "
                End If

                ' If at least one argument was written, the text ends with ", ", and the last two
                ' characters are cut, so "scale_colour_gradient2(midpoint=0, " becomes
                ' "scale_colour_gradient2(midpoint=0". If every property was empty, the text ends
                ' with "(", this branch is skipped, and the result is an empty call.
                If Res.EndsWith(", ") Then
                    Res = Res.Substring(0, Res.Length - 2)
                End If

                ' The trailing " + " and CRLF let the next scale or layer be appended directly.
                ' The returned text therefore needs a following term after the plus to form a
                ' complete R expression.
                Res &= ") + " & vbCrLf

                Return Res
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Because the class is Serializable, binary serialization writes every field, including
    ''' parent. The Plot it refers to is serialized along with the scale and must itself be
    ''' serializable for that to succeed.
    ''' </summary>
    <Serializable()>
    Class scale_fill_gradient2
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The colour defaults include their own quote characters because RCode inserts them
        ''' verbatim. With all defaults, the call reads scale_fill_gradient2(low="red", mid="white",
        ''' high="blue", midpoint=0, na.value="grey50", guide="colourbar") + CRLF.
        ''' </summary>
        Private m_low As String = """red"""
        Private m_mid As String = """white"""
        Private m_high As String = """blue"""
        ''' <summary>
        ''' Numeric default kept unquoted, so it is written as midpoint=0.
        ''' </summary>
        Private m_midpoint As String = "0"
        Private m_na_value As String = """grey50"""
        ''' <summary>
        ''' Stored without quotes because RCode adds them when writing guide=.
        ''' </summary>
        Private m_guide As String = "colourbar"
        ''' <summary>
        ''' This and the following empty defaults mean these arguments are left out of the call
        ''' until set.
        ''' </summary>
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Returns the same function name that RCode opens its call with.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_gradient2"
            End Get
        End Property
        ''' <summary>
        ''' WPF pack-style path into the Norvetix assembly, so the PNG must be built into that
        ''' assembly as a resource. All fill scales share this icon, and all colour scales share
        ''' scale_colour.png.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_fill.png"
            End Get
        End Property
        ''' <summary>
        ''' This flag is only stored; RCode builds its text whatever this holds.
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
        ''' Fixed hint text for this scale; it does not change with the argument values.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Smooth gradient between three colours"
            End Get
        End Property
        ''' <summary>
        ''' Emitted as low= without added quotes, so a colour name needs its quote characters inside
        ''' the value, as the default shows.
        ''' </summary>
        Public Property low As String
            Get
                Return m_low
            End Get
            Set(value As String)
                m_low = value
            End Set
        End Property
        Public Property mid As String
            Get
                Return m_mid
            End Get
            Set(value As String)
                m_mid = value
            End Set
        End Property
        Public Property high As String
            Get
                Return m_high
            End Get
            Set(value As String)
                m_high = value
            End Set
        End Property
        ''' <summary>
        ''' Emitted unquoted, so it must be a numeric R expression; empty drops it.
        ''' </summary>
        Public Property midpoint As String
            Get
                Return m_midpoint
            End Get
            Set(value As String)
                m_midpoint = value
            End Set
        End Property
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        ''' <summary>
        ''' Quoted by RCode, so store the bare guide name.
        ''' </summary>
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(value As String)
                m_guide = value
            End Set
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
        ''' Uses the same argument order and quoting as the colour version of this scale: guide and
        ''' name are quoted, and all others are verbatim.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' Built fresh on each read from the current property values.
                Dim Res As String = ""

                Res &= "scale_fill_gradient2("
                'Parameters
                If low <> "" Then
                    ' With the default m_low this appends low="red", , including the quotes stored
                    ' in the field.
                    Res &= "low=" & low & ", "
                End If
                If mid <> "" Then
                    Res &= "mid=" & mid & ", "
                End If
                If high <> "" Then
                    Res &= "high=" & high & ", "
                End If
                If midpoint <> "" Then
                    Res &= "midpoint=" & midpoint & ", "
                End If
                If na_value <> "" Then
                    Res &= "na.value=" & na_value & ", "
                End If
                If guide <> "" Then
                    ' For the default guide, this appends guide="colourbar", .
                    Res &= "guide=""" & guide & """, "
                End If
                If name <> "" Then
                    Res &= "name=""" & name & """, "
                End If
                If breaks <> "" Then
                    Res &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    Res &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    Res &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    Res &= "expand=" & expand & ", "
                End If

                ' Example: with low, mid, high, na_value and guide cleared and midpoint set to 1,
                ' the text before this step is "scale_fill_gradient2(midpoint=1, ", and after
                ' trimming it is "scale_fill_gradient2(midpoint=1". If nothing is set, the text
                ' stays "scale_fill_gradient2(".
                If Res.EndsWith(", ") Then
                    Res = Res.Substring(0, Res.Length - 2)
                End If

                ' Closes the call and appends the chaining plus and a line break.
                Res &= ") + " & vbCrLf

                Return Res
            End Get

        End Property
    End Class
    ''' <summary>
    ''' Binary serialization also carries the parent reference, so the Plot must be serializable
    ''' too.
    ''' </summary>
    <Serializable()>
    Class scale_colour_gradientn
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Empty by default, so a fresh instance produces scale_colour_gradientn(na.value="grey50",
        ''' guide="colourbar") + CRLF. Set it to an R vector such as c("red", "blue") to get
        ''' colours=c("red", "blue").
        ''' </summary>
        Private m_colours As String = ""
        ''' <summary>
        ''' Positions for the colours, inserted verbatim; for example c(0, 0.5, 1) gives values=c(0,
        ''' 0.5, 1). Empty omits it.
        ''' </summary>
        Private m_values As String = ""
        ''' <summary>
        ''' The default carries its own quotes because na.value is written verbatim.
        ''' </summary>
        Private m_na_value As String = """grey50"""
        ''' <summary>
        ''' Stored bare; RCode adds the quotes.
        ''' </summary>
        Private m_guide As String = "colourbar"
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""


        ''' <summary>
        ''' Matches the function name written by RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_gradientn"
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
                Return "Smooth gradient between defined colours"
            End Get
        End Property

        ''' <summary>
        ''' Inserted verbatim, so the value must be a complete R expression with quoted colour names
        ''' inside it.
        ''' </summary>
        Public Property colours As String
            Get
                Return m_colours
            End Get
            Set(value As String)
                m_colours = value
            End Set
        End Property
        Public Property values As String
            Get
                Return m_values
            End Get
            Set(value As String)
                m_values = value
            End Set
        End Property
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(value As String)
                m_guide = value
            End Set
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
        ''' Writes colours, values, na.value, guide, name, breaks, labels, limits and expand in that
        ''' order. Only guide and name are quoted by the code.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Res As String = ""

                Res &= "scale_colour_gradientn("
                'Parameters
                If colours <> "" Then
                    ' This is the first argument, so when colours is empty the call starts
                    ' directly with values or na.value.
                    Res &= "colours=" & colours & ", "
                End If
                If values <> "" Then
                    Res &= "values=" & values & ", "
                End If
                If na_value <> "" Then
                    Res &= "na.value=" & na_value & ", "
                End If
                If guide <> "" Then
                    ' The bare guide text is wrapped in quotes here.
                    Res &= "guide=""" & guide & """, "
                End If
                If name <> "" Then
                    Res &= "name=""" & name & """, "
                End If
                If breaks <> "" Then
                    Res &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    Res &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    Res &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    Res &= "expand=" & expand & ", "
                End If

                ' Removes only the final separator; if no argument was written, the text ends in
                ' "(" and is left as is.
                If Res.EndsWith(", ") Then
                    Res = Res.Substring(0, Res.Length - 2)
                End If

                ' The plus and CRLF let the caller chain the next term.
                Res &= ") + " & vbCrLf

                Return Res
            End Get

        End Property
    End Class
    ''' <summary>
    ''' Binary serialization also carries the parent reference, so the Plot must be serializable
    ''' too.
    ''' </summary>
    <Serializable()>
    Class scale_fill_gradientn
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Empty by default, so a fresh instance produces scale_fill_gradientn(na.value="grey50",
        ''' guide="colourbar") + CRLF.
        ''' </summary>
        Private m_colours As String = ""
        Private m_values As String = ""
        Private m_na_value As String = """grey50"""
        Private m_guide As String = "colourbar"
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""


        ''' <summary>
        ''' Matches the function name written by RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_gradientn"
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
                Return "Smooth gradient between defined colours"
            End Get
        End Property

        ''' <summary>
        ''' Inserted verbatim, so quoted colour names belong inside the R vector expression, for
        ''' example c("white", "darkgreen").
        ''' </summary>
        Public Property colours As String
            Get
                Return m_colours
            End Get
            Set(value As String)
                m_colours = value
            End Set
        End Property
        ''' <summary>
        ''' Verbatim numeric vector; it is omitted when empty.
        ''' </summary>
        Public Property values As String
            Get
                Return m_values
            End Get
            Set(value As String)
                m_values = value
            End Set
        End Property
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(value As String)
                m_guide = value
            End Set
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
        ''' The same argument order and quoting as scale_colour_gradientn, differing only in the
        ''' function name it opens with.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Res As String = ""

                ' Opens the call; each argument that follows brings its own trailing separator.
                Res &= "scale_fill_gradientn("
                'Parameters
                If colours <> "" Then
                    Res &= "colours=" & colours & ", "
                End If
                If values <> "" Then
                    Res &= "values=" & values & ", "
                End If
                If na_value <> "" Then
                    Res &= "na.value=" & na_value & ", "
                End If
                If guide <> "" Then
                    ' The bare guide text is quoted here; for example, legend becomes
                    ' guide="legend".
                    Res &= "guide=""" & guide & """, "
                End If
                If name <> "" Then
                    Res &= "name=""" & name & """, "
                End If
                If breaks <> "" Then
                    Res &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    Res &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    Res &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    Res &= "expand=" & expand & ", "
                End If

                ' When at least one argument was appended, this removes its trailing separator;
                ' for example, "scale_fill_gradientn(values=c(0, 1), " becomes
                ' "scale_fill_gradientn(values=c(0, 1)".
                If Res.EndsWith(", ") Then
                    Res = Res.Substring(0, Res.Length - 2)
                End If

                ' Closes the call and adds the chaining plus and line break.
                Res &= ") + " & vbCrLf

                Return Res
            End Get

        End Property
    End Class
    ''' <summary>
    ''' Binary serialization also carries the parent reference, so the Plot must be serializable
    ''' too.
    ''' </summary>
    <Serializable()>
    Class scale_colour_brewer
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Stored bare because RCode quotes type. With all defaults, the output is
        ''' scale_colour_brewer(type="seq", palette=1, direction=1) + CRLF.
        ''' </summary>
        Private m_type As String = "seq"
        ''' <summary>
        ''' Emitted unquoted, so 1 is passed as a number. A palette given by name must carry its own
        ''' quotes, since only type and name are quoted by this RCode.
        ''' </summary>
        Private m_palette As String = "1"
        ''' <summary>
        ''' Emitted unquoted; for example, -1 gives direction=-1.
        ''' </summary>
        Private m_direction As String = "1"
        ''' <summary>
        ''' This and the following empty defaults keep those arguments out of the call until set.
        ''' </summary>
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Matches the function name written by RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_brewer"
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
                Return "Sequential, diverging And qualitative colour scales from colorbrewer.org"
            End Get
        End Property
        ''' <summary>
        ''' Quoted by RCode, so store the bare word, for example div or qual.
        ''' </summary>
        Public Property type As String
            Get
                Return m_type
            End Get
            Set(value As String)
                m_type = value
            End Set
        End Property
        ''' <summary>
        ''' Inserted verbatim; either a number or a quoted R string is accepted as text.
        ''' </summary>
        Public Property palette As String
            Get
                Return m_palette
            End Get
            Set(value As String)
                m_palette = value
            End Set
        End Property
        Public Property direction As String
            Get
                Return m_direction
            End Get
            Set(value As String)
                m_direction = value
            End Set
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
        ''' Writes type, palette, direction, name, breaks, labels, limits and expand in that order.
        ''' This scale has no na.value, guide or values arguments.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Res As String = ""

                Res &= "scale_colour_brewer("
                'Parameters
                If type <> "" Then
                    ' The quotes are added here, so the default seq becomes type="seq".
                    Res &= "type=""" & type & """, "
                End If
                If palette <> "" Then
                    ' No quotes are added, so a palette number reaches R as numeric.
                    Res &= "palette=" & palette & ", "
                End If
                If direction <> "" Then
                    ' Written as is, for example direction=1 with the default.
                    Res &= "direction=" & direction & ", "
                End If
                If name <> "" Then
                    Res &= "name=""" & name & """, "
                End If
                If breaks <> "" Then
                    Res &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    Res &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    Res &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    Res &= "expand=" & expand & ", "
                End If

                ' Cuts the separator left by the last written argument; if type, palette and
                ' direction are all cleared and nothing else is set, the text ends in "(" and is
                ' kept.
                If Res.EndsWith(", ") Then
                    Res = Res.Substring(0, Res.Length - 2)
                End If

                ' Closes the call and adds the chaining plus and CRLF.
                Res &= ") + " & vbCrLf

                Return Res
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Binary serialization also carries the parent reference, so the Plot must be serializable
    ''' too.
    ''' </summary>
    <Serializable()>
    Class scale_fill_brewer
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The same defaults as the colour brewer scale, giving scale_fill_brewer(type="seq",
        ''' palette=1, direction=1) + CRLF.
        ''' </summary>
        Private m_type As String = "seq"
        ''' <summary>
        ''' Emitted unquoted; a palette name needs its own quote characters inside the value.
        ''' </summary>
        Private m_palette As String = "1"
        Private m_direction As String = "1"
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Matches the function name written by RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_brewer"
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
                Return "Sequential, diverging And qualitative colour scales from colorbrewer.org"
            End Get
        End Property
        ''' <summary>
        ''' Quoted by RCode, so store the bare word.
        ''' </summary>
        Public Property type As String
            Get
                Return m_type
            End Get
            Set(value As String)
                m_type = value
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
        Public Property direction As String
            Get
                Return m_direction
            End Get
            Set(value As String)
                m_direction = value
            End Set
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
        ''' The same argument order and quoting as scale_colour_brewer, under the fill function
        ''' name.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Res As String = ""

                Res &= "scale_fill_brewer("
                'Parameters
                If type <> "" Then
                    ' Only type and name are quoted in this call; all other values pass through
                    ' verbatim.
                    Res &= "type=""" & type & """, "
                End If
                If palette <> "" Then
                    ' For example, a palette of 3 is written as palette=3.
                    Res &= "palette=" & palette & ", "
                End If
                If direction <> "" Then
                    Res &= "direction=" & direction & ", "
                End If
                If name <> "" Then
                    Res &= "name=""" & name & """, "
                End If
                If breaks <> "" Then
                    Res &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    Res &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    Res &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    Res &= "expand=" & expand & ", "
                End If

                ' Drops the final ", "; for example, "scale_fill_brewer(type="qual", " becomes
                ' "scale_fill_brewer(type="qual"".
                If Res.EndsWith(", ") Then
                    Res = Res.Substring(0, Res.Length - 2)
                End If

                ' Closes the call and adds the chaining plus and CRLF.
                Res &= ") + " & vbCrLf

                Return Res
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Binary serialization also carries the parent reference, so the Plot must be serializable
    ''' too.
    ''' </summary>
    <Serializable()>
    Class scale_colour_distiller
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' This scale combines the brewer arguments with gradient ones. With all defaults, the
        ''' output is scale_colour_distiller(type="seq", palette=1, direction=1, na.value="grey50",
        ''' guide="colourbar") + CRLF.
        ''' </summary>
        Private m_type As String = "seq"
        Private m_palette As String = "1"
        Private m_direction As String = "1"
        ''' <summary>
        ''' Empty by default, so values is left out until set.
        ''' </summary>
        Private m_values As String = ""
        ''' <summary>
        ''' The default carries its own quotes because na.value is written verbatim.
        ''' </summary>
        Private m_na_value As String = """grey50"""
        ''' <summary>
        ''' Stored bare; RCode adds the quotes.
        ''' </summary>
        Private m_guide As String = "colourbar"
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Matches the function name written by RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_distiller"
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
                Return "Smooth gradient between colours. Sequential, diverging And qualitative colour scales from colorbrewer.org"
            End Get
        End Property
        Public Property type As String
            Get
                Return m_type
            End Get
            Set(value As String)
                m_type = value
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
        Public Property direction As String
            Get
                Return m_direction
            End Get
            Set(value As String)
                m_direction = value
            End Set
        End Property
        ''' <summary>
        ''' Inserted verbatim; for example c(0, 1) gives values=c(0, 1).
        ''' </summary>
        Public Property values As String
            Get
                Return m_values
            End Get
            Set(value As String)
                m_values = value
            End Set
        End Property
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(value As String)
                m_guide = value
            End Set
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
        ''' Writes type, palette, direction, values, na.value, guide, name, breaks, labels, limits
        ''' and expand in that order. Type, guide and name are quoted; the rest are verbatim.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Res As String = ""

                Res &= "scale_colour_distiller("
                'Parameters
                If type <> "" Then
                    ' The bare type text is wrapped in quotes, giving type="seq" by default.
                    Res &= "type=""" & type & """, "
                End If
                If palette <> "" Then
                    Res &= "palette=" & palette & ", "
                End If
                If direction <> "" Then
                    Res &= "direction=" & direction & ", "
                End If
                If values <> "" Then
                    ' Sits between direction and na.value in the output, so its position in the
                    ' call is fixed regardless of when it was set.
                    Res &= "values=" & values & ", "
                End If
                If na_value <> "" Then
                    Res &= "na.value=" & na_value & ", "
                End If
                If guide <> "" Then
                    ' The bare guide text is wrapped in quotes.
                    Res &= "guide=""" & guide & """, "
                End If
                If name <> "" Then
                    Res &= "name=""" & name & """, "
                End If
                If breaks <> "" Then
                    Res &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    Res &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    Res &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    Res &= "expand=" & expand & ", "
                End If

                ' Removes the separator after the last written argument; a call with every
                ' property cleared ends as "scale_colour_distiller(" and skips this step.
                If Res.EndsWith(", ") Then
                    Res = Res.Substring(0, Res.Length - 2)
                End If

                ' Closes the call and adds the chaining plus and CRLF.
                Res &= ") + " & vbCrLf

                Return Res
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Binary serialization also carries the parent reference, so the Plot must be serializable
    ''' too.
    ''' </summary>
    <Serializable()>
    Class scale_fill_distiller
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The same defaults as the colour distiller, producing scale_fill_distiller(type="seq",
        ''' palette=1, direction=1, na.value="grey50", guide="colourbar") + CRLF.
        ''' </summary>
        Private m_type As String = "seq"
        Private m_palette As String = "1"
        Private m_direction As String = "1"
        Private m_values As String = ""
        Private m_na_value As String = """grey50"""
        Private m_guide As String = "colourbar"
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Matches the function name written by RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_distiller"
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
                Return "Smooth gradient between colours. Sequential, diverging And qualitative colour scales from colorbrewer.org"
            End Get
        End Property
        ''' <summary>
        ''' Quoted by RCode, so store the bare word.
        ''' </summary>
        Public Property type As String
            Get
                Return m_type
            End Get
            Set(value As String)
                m_type = value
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
        Public Property direction As String
            Get
                Return m_direction
            End Get
            Set(value As String)
                m_direction = value
            End Set
        End Property
        Public Property values As String
            Get
                Return m_values
            End Get
            Set(value As String)
                m_values = value
            End Set
        End Property
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(value As String)
                m_guide = value
            End Set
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
        ''' The same argument order and quoting as scale_colour_distiller, under the fill function
        ''' name.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Res As String = ""

                Res &= "scale_fill_distiller("
                'Parameters
                If type <> "" Then
                    ' Wraps type in quotes; palette and direction that follow are not quoted.
                    Res &= "type=""" & type & """, "
                End If
                If palette <> "" Then
                    Res &= "palette=" & palette & ", "
                End If
                If direction <> "" Then
                    Res &= "direction=" & direction & ", "
                End If
                If values <> "" Then
                    ' Verbatim R vector expression; omitted when empty.
                    Res &= "values=" & values & ", "
                End If
                If na_value <> "" Then
                    Res &= "na.value=" & na_value & ", "
                End If
                If guide <> "" Then
                    Res &= "guide=""" & guide & """, "
                End If
                If name <> "" Then
                    Res &= "name=""" & name & """, "
                End If
                If breaks <> "" Then
                    Res &= "breaks=" & breaks & ", "
                End If
                If labels <> "" Then
                    Res &= "labels=" & labels & ", "
                End If
                If limits <> "" Then
                    Res &= "limits=" & limits & ", "
                End If
                If expand <> "" Then
                    Res &= "expand=" & expand & ", "
                End If

                ' Trims the final separator; for example, "scale_fill_distiller(palette=2, "
                ' becomes "scale_fill_distiller(palette=2".
                If Res.EndsWith(", ") Then
                    Res = Res.Substring(0, Res.Length - 2)
                End If

                ' Closes the call and adds the chaining plus and CRLF.
                Res &= ") + " & vbCrLf

                Return Res
            End Get
        End Property
    End Class
    <Serializable()>
    Partial Class scale_colour_grey
        ''' <summary>
        ''' Binary serialization also carries the parent reference, so the Plot must be serializable
        ''' too.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_start As String = "0.2" 'default: 0.2
        Private m_end As String = "0.8" 'default: 0.8
        ''' <summary>
        ''' The default carries its own quote characters, since na.value is inserted verbatim.
        ''' </summary>
        Private m_na_value As String = """red"""
        ''' <summary>
        ''' This and the following empty defaults leave those arguments out until set.
        ''' </summary>
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

        ''' <summary>
        ''' Matches the function name written by RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_grey"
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
                Return "Sequential grey colour scale."
            End Get
        End Property
        ''' <summary>
        ''' Emitted unquoted as start=..., so it must be a numeric expression such as 0.1; empty
        ''' drops it.
        ''' </summary>
        Public Property start As String
            Get
                Return m_start
            End Get
            Set(value As String)
                m_start = value
            End Set
        End Property
        ''' <summary>
        ''' R's argument is end, a reserved word in VB, hence the underscore.
        ''' </summary>
        Public Property _end As String
            Get
                Return m_end
            End Get
            Set(value As String)
                m_end = value
            End Set
        End Property
        ''' <summary>
        ''' Inserted verbatim, so a colour name needs its own quotes within the value.
        ''' </summary>
        Public Property na_value As String
            Get
                Return m_na_value
            End Get
            Set(value As String)
                m_na_value = value
            End Set
        End Property
        ''' <summary>
        ''' Quoted by RCode; a value of Shade becomes name="Shade".
        ''' </summary>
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
        ''' Same pattern as the other colour scales. The defaults give
        ''' scale_colour_grey(start=0.2, end=0.8, na.value="red") + and CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' Uses the same accumulate, trim and close steps as the block-form builders above,
                ' written as single-line Ifs.
                Dim Res As String = ""
                Res &= "scale_colour_grey("
                ' Each single-line If behaves like the block form: an empty or Nothing value skips
                ' the append.
                If start <> "" Then Res &= "start=" & start & ", "
                ' The argument is written as end= from the _end property; for example, 0.9 gives
                ' end=0.9.
                If _end <> "" Then Res &= "end=" & _end & ", "
                ' Verbatim, so the stored quotes in the default produce na.value="red".
                If na_value <> "" Then Res &= "na.value=" & na_value & ", "
                ' Name is the only argument this builder wraps in quotes.
                If name <> "" Then Res &= "name=""" & name & """, "
                If breaks <> "" Then Res &= "breaks=" & breaks & ", "
                If labels <> "" Then Res &= "labels=" & labels & ", "
                If limits <> "" Then Res &= "limits=" & limits & ", "
                If expand <> "" Then Res &= "expand=" & expand & ", "
                ' Example: with only start set to 0.3, the text "scale_colour_grey(start=0.3, "
                ' becomes "scale_colour_grey(start=0.3". With nothing set, the text ends in "("
                ' and is not cut.
                If Res.EndsWith(", ") Then Res = Res.Substring(0, Res.Length - 2)
                ' Closes the call and adds the chaining plus and CRLF, like the other scales.
                Res &= ") + " & vbCrLf
                Return Res
            End Get
        End Property

    End Class

End Class
