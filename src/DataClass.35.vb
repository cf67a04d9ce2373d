' Holds the editable settings for a set of plot scales and turns each one into a piece of R source
' that calls the ggplot2 scale function of the same name. Each nested class stores its arguments
' as plain strings, exposes display strings (Text, Image, ToolTip) and an IsEnabled flag, and
' builds its call in the read-only RCode property. RCode goes through the arguments in a fixed
' order, writes only the non-empty ones, trims the last separator and closes the call with " + "
' and a newline, so pieces from several scales can be joined into one expression. Most values are
' pasted in as they are, so they must already be valid R; only a few arguments get quotes added by
' the code. The classes are marked Serializable, so every field, including the parent reference,
' is serialized with them.
Imports WPFToolkit.Extended.Data
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Data.OleDb
Imports AvalonDock
Imports System.Security
Imports System.Web


Partial Public Class DataClass


#Region "Plot windows"

    ''' <summary>
    ''' Settings for a ggplot2 scale_y_date call on the vertical axis. It has the same arguments as
    ''' scale_x_datetime and scale_y_datetime and differs from them only in the function name
    ''' written by RCode and in its own default position and image.
    ''' </summary>
    <Serializable()>
    Public Class scale_y_date

        ''' <summary>
        ''' Reference to the owning Plot. Nothing in this class reads it, but because the class is
        ''' Serializable it is serialized together with the other fields.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Starts True, so a new scale is enabled until a caller turns it off. RCode does not check
        ''' this flag, so any filtering on it has to happen wherever the RCode strings are
        ''' collected.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Fixed label matching the R function name that RCode writes.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_y_date"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' This is a WPF pack URI pointing to an image resource in the Norvetix
                ' assembly.
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property
        ''' <summary>
        ''' Plain backing-field property with no change notification, so UI bound to it only sees
        ''' updates when it reads the value again.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ''' <summary>
        ''' Fixed help text. The same wording is used by both datetime classes.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Position date scale"
            End Get
        End Property

        ''' <summary>
        ''' Axis title. RCode wraps it in double quotes without escaping, so a value that itself
        ''' contains a double quote would end the R string early.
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
        ''' Written verbatim after "breaks=". The caller must supply a complete R expression, for
        ''' example c(1, 2), because nothing here adds quotes or c().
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
        ''' Also written verbatim, so a string argument must carry its own quotes: storing "1 month"
        ''' with the quote characters gives date_breaks="1 month", while storing 1 month without
        ''' them gives R code that will not parse.
        ''' </summary>
        Private m_date_breaks As String = ""
        Public Property date_breaks As String
            Get
                Return m_date_breaks
            End Get
            Set(ByVal value As String)
                m_date_breaks = value
            End Set
        End Property

        ''' <summary>
        ''' Verbatim R expression, like breaks.
        ''' </summary>
        Private m_minor_breaks As String = ""
        Public Property minor_breaks As String
            Get
                Return m_minor_breaks
            End Get
            Set(ByVal value As String)
                m_minor_breaks = value
            End Set
        End Property

        ''' <summary>
        ''' Verbatim R expression. It needs its own quotes in the same way date_breaks does.
        ''' </summary>
        Private m_date_minor_breaks As String = ""
        Public Property date_minor_breaks As String
            Get
                Return m_date_minor_breaks
            End Get
            Set(ByVal value As String)
                m_date_minor_breaks = value
            End Set
        End Property

        ''' <summary>
        ''' Verbatim R expression, for example a function name or a c() vector of label strings.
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
        ''' Verbatim. A format string must include its surrounding quotes.
        ''' </summary>
        Private m_date_labels As String = ""
        Public Property date_labels As String
            Get
                Return m_date_labels
            End Get
            Set(ByVal value As String)
                m_date_labels = value
            End Set
        End Property

        ''' <summary>
        ''' Holds "" or a value that starts with "c(" and ends with ")". The setter below enforces
        ''' this.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                ' Normalises the value into an R vector. "a, b" becomes c(a, b), while c(a, b)
                ' stays as it is. The check only looks at the ends, so "c(1) + (2)" is kept
                ' unchanged. A Nothing value throws here, so callers pass "" to clear the limits.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                ElseIf value = "" Then
                    m_limits = value
                Else
                    ' Wraps a bare list, so "x, y" is stored as c(x, y), ready to be pasted after
                    ' "limits=".
                    m_limits = "c(" & value & ")"
                End If
            End Set
        End Property

        ''' <summary>
        ''' Verbatim R expression, such as a c() of padding values.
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
        ''' Defaults to "left", the usual side for a y axis. RCode adds the quotes. Setting ""
        ''' removes the argument from the call.
        ''' </summary>
        Private m_position As String = "left"
        Public Property position As String
            Get
                Return m_position
            End Get
            Set(ByVal value As String)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Verbatim. A zone name must carry its own quotes.
        ''' </summary>
        Private m_timezone As String = ""
        Public Property timezone As String
            Get
                Return m_timezone
            End Get
            Set(ByVal value As String)
                m_timezone = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the R call text from the current settings. Every property is read through its
        ''' getter, in the order listed, and each non-empty value adds "arg=value, ". With only the
        ''' default position set, the result is scale_y_date(position="left") + followed by a
        ''' newline.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim rs As String = ""

                ' The opening parenthesis comes first, so the trim step further down only ever
                ' removes a separator that an argument added.
                rs = rs & "scale_y_date("

                ' name and position are the only arguments here that the code quotes itself. All
                ' the others are expected to be ready-made R.
                If Not name = "" Then rs = rs & "name=""" & name & """, "
                If Not breaks = "" Then rs = rs & "breaks=" & breaks & ", "
                If Not date_breaks = "" Then rs = rs & "date_breaks=" & date_breaks & ", "
                If Not minor_breaks = "" Then rs = rs & "minor_breaks=" & minor_breaks & ", "
                If Not date_minor_breaks = "" Then rs = rs & "date_minor_breaks=" & date_minor_breaks & ", "
                If Not labels = "" Then rs = rs & "labels=" & labels & ", "
                If Not date_labels = "" Then rs = rs & "date_labels=" & date_labels & ", "
                ' limits already contains its c() wrapper because of the setter, so it is not
                ' wrapped again here.
                If Not limits = "" Then rs = rs & "limits=" & limits & ", "
                If Not expand = "" Then rs = rs & "expand=" & expand & ", "
                If Not position = "" Then rs = rs & "position=""" & position & """, "
                If Not timezone = "" Then rs = rs & "timezone=" & timezone & ", "

                ' Removes the ", " left by the last argument written. If no argument was written,
                ' the text is still just scale_y_date( and nothing is removed, so the call becomes
                ' scale_y_date().
                If rs.EndsWith(", ") Then rs = rs.Substring(0, rs.Length - 2)

                ' The trailing " + " lets the next fragment continue the same ggplot expression.
                ' The newline keeps each scale on its own line of the generated script.
                rs = rs & ") + " & vbNewLine

                Return rs
            End Get

        End Property

    End Class
    ''' <summary>
    ''' Settings for a ggplot2 scale_x_datetime call. It mirrors scale_y_date argument for argument,
    ''' but writes a different function name and defaults to the bottom axis.
    ''' </summary>
    <Serializable()>
    Public Class scale_x_datetime

        ''' <summary>
        ''' Owning Plot reference. It is not read here but is serialized with the object.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Enabled by default. RCode ignores this flag.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "scale_x_datetime"
            End Get
        End Property
        ''' <summary>
        ''' Shares its image with scale_x_time, so the two look the same in any list that shows
        ''' Image.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ''' <summary>
        ''' The help text says "date" even though the function works with date-times. Only RCode
        ''' decides which function is called.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Position date scale"
            End Get
        End Property

        ''' <summary>
        ''' Quoted by RCode without escaping, so the value must not contain a double quote.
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

        ''' <summary>
        ''' Verbatim R. Strings such as an interval description need their own quote characters.
        ''' </summary>
        Private m_date_breaks As String = ""
        Public Property date_breaks As String
            Get
                Return m_date_breaks
            End Get
            Set(ByVal value As String)
                m_date_breaks = value
            End Set
        End Property

        Private m_minor_breaks As String = ""
        Public Property minor_breaks As String
            Get
                Return m_minor_breaks
            End Get
            Set(ByVal value As String)
                m_minor_breaks = value
            End Set
        End Property

        Private m_date_minor_breaks As String = ""
        Public Property date_minor_breaks As String
            Get
                Return m_date_minor_breaks
            End Get
            Set(ByVal value As String)
                m_date_minor_breaks = value
            End Set
        End Property

        ''' <summary>
        ''' Verbatim R expression for the tick labels.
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
        ''' Verbatim. A format string must arrive already quoted.
        ''' </summary>
        Private m_date_labels As String = ""
        Public Property date_labels As String
            Get
                Return m_date_labels
            End Get
            Set(ByVal value As String)
                m_date_labels = value
            End Set
        End Property

        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                ' Same normalisation as the other positional scales: "" stays empty, c(...) is
                ' kept, and anything else is wrapped, so "lo, hi" becomes c(lo, hi). A Nothing
                ' value throws.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                ElseIf value = "" Then
                    m_limits = value
                Else
                    m_limits = "c(" & value & ")"
                End If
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
        ''' Defaults to "bottom". RCode quotes it, and "" leaves out the position argument.
        ''' </summary>
        Private m_position As String = "bottom"
        Public Property position As String
            Get
                Return m_position
            End Get
            Set(ByVal value As String)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Verbatim R, so a zone name must include its own quotes.
        ''' </summary>
        Private m_timezone As String = ""
        Public Property timezone As String
            Get
                Return m_timezone
            End Get
            Set(ByVal value As String)
                m_timezone = value
            End Set
        End Property

        ''' <summary>
        ''' Same construction as scale_y_date.RCode, with the function name scale_x_datetime. With
        ''' defaults the output is scale_x_datetime(position="bottom") + and a newline.
        ''' </summary>
        ReadOnly Property RCode As String
            Get

                Dim rs As String = ""

                rs = rs & "scale_x_datetime("

                If Not name = "" Then rs = rs & "name=""" & name & """, "
                If Not breaks = "" Then rs = rs & "breaks=" & breaks & ", "
                If Not date_breaks = "" Then rs = rs & "date_breaks=" & date_breaks & ", "
                If Not minor_breaks = "" Then rs = rs & "minor_breaks=" & minor_breaks & ", "
                If Not date_minor_breaks = "" Then rs = rs & "date_minor_breaks=" & date_minor_breaks & ", "
                If Not labels = "" Then rs = rs & "labels=" & labels & ", "
                If Not date_labels = "" Then rs = rs & "date_labels=" & date_labels & ", "
                If Not limits = "" Then rs = rs & "limits=" & limits & ", "
                If Not expand = "" Then rs = rs & "expand=" & expand & ", "
                If Not position = "" Then rs = rs & "position=""" & position & """, "
                If Not timezone = "" Then rs = rs & "timezone=" & timezone & ", "

                ' Removes only the separator left by the last argument. An all-empty object gives
                ' scale_x_datetime().
                If rs.EndsWith(", ") Then rs = rs.Substring(0, rs.Length - 2)

                ' Ends with " + " so that further layers can follow in the joined expression.
                rs = rs & ") + " & vbNewLine

                Return rs

            End Get

        End Property

    End Class
    ''' <summary>
    ''' Settings for a ggplot2 scale_y_datetime call: the y-axis twin of scale_x_datetime,
    ''' defaulting to the left side.
    ''' </summary>
    <Serializable()>
    Public Class scale_y_datetime

        ''' <summary>
        ''' Owning Plot. It is serialized with the object but not used in RCode.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "scale_y_datetime"
            End Get
        End Property
        ''' <summary>
        ''' Uses the same y-axis image as the other vertical scales.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Position date scale"
            End Get
        End Property

        ''' <summary>
        ''' Axis title, written inside double quotes with no escaping.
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

        ''' <summary>
        ''' Verbatim R. An interval string must carry its quotes.
        ''' </summary>
        Private m_date_breaks As String = ""
        Public Property date_breaks As String
            Get
                Return m_date_breaks
            End Get
            Set(ByVal value As String)
                m_date_breaks = value
            End Set
        End Property

        Private m_minor_breaks As String = ""
        Public Property minor_breaks As String
            Get
                Return m_minor_breaks
            End Get
            Set(ByVal value As String)
                m_minor_breaks = value
            End Set
        End Property

        Private m_date_minor_breaks As String = ""
        Public Property date_minor_breaks As String
            Get
                Return m_date_minor_breaks
            End Get
            Set(ByVal value As String)
                m_date_minor_breaks = value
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

        Private m_date_labels As String = ""
        Public Property date_labels As String
            Get
                Return m_date_labels
            End Get
            Set(ByVal value As String)
                m_date_labels = value
            End Set
        End Property

        ''' <summary>
        ''' Stored value is always "" or starts with "c(" and ends with ")", because the setter
        ''' enforces it.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                ' Example: "0, 100" is stored as c(0, 100), c(0, 100) is kept as it is, and ""
                ' clears the limits. A Nothing value throws on StartsWith.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                ElseIf value = "" Then
                    m_limits = value
                Else
                    m_limits = "c(" & value & ")"
                End If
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
        ''' Defaults to "left". It is quoted when written and left out when empty.
        ''' </summary>
        Private m_position As String = "left"
        Public Property position As String
            Get
                Return m_position
            End Get
            Set(ByVal value As String)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Verbatim R expression for the time zone.
        ''' </summary>
        Private m_timezone As String = ""
        Public Property timezone As String
            Get
                Return m_timezone
            End Get
            Set(ByVal value As String)
                m_timezone = value
            End Set
        End Property

        ''' <summary>
        ''' Writes scale_y_datetime(...) + followed by a newline, using the same argument order,
        ''' quoting rules and trimming as the other date scales.
        ''' </summary>
        ReadOnly Property RCode As String
            Get

                Dim rs As String = ""

                rs = rs & "scale_y_datetime("

                If Not name = "" Then rs = rs & "name=""" & name & """, "
                If Not breaks = "" Then rs = rs & "breaks=" & breaks & ", "
                If Not date_breaks = "" Then rs = rs & "date_breaks=" & date_breaks & ", "
                If Not minor_breaks = "" Then rs = rs & "minor_breaks=" & minor_breaks & ", "
                If Not date_minor_breaks = "" Then rs = rs & "date_minor_breaks=" & date_minor_breaks & ", "
                If Not labels = "" Then rs = rs & "labels=" & labels & ", "
                If Not date_labels = "" Then rs = rs & "date_labels=" & date_labels & ", "
                If Not limits = "" Then rs = rs & "limits=" & limits & ", "
                If Not expand = "" Then rs = rs & "expand=" & expand & ", "
                If Not position = "" Then rs = rs & "position=""" & position & """, "
                If Not timezone = "" Then rs = rs & "timezone=" & timezone & ", "

                ' Only trims a separator that an argument added. The bare opening parenthesis is
                ' never removed.
                If rs.EndsWith(", ") Then rs = rs.Substring(0, rs.Length - 2)

                rs = rs & ") + " & vbNewLine

                Return rs
            End Get

        End Property

    End Class
    ''' <summary>
    ''' Settings for a ggplot2 scale_x_time call. Unlike the date classes it has no date_* or
    ''' timezone arguments, and it adds oob and na_value.
    ''' </summary>
    <Serializable()>
    Public Class scale_x_time

        ''' <summary>
        ''' Owning Plot, kept for serialization only as far as this class is concerned.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Enabled by default. Not consulted by RCode.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "scale_x_time"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ''' <summary>
        ''' Help text that separates the time scales from the date scales in the UI strings.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Position time scale"
            End Get
        End Property

        ''' <summary>
        ''' Axis title. RCode adds the quotes, so the value must not contain a double quote.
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
        ''' Verbatim R expression for the break positions.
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

        Private m_minor_breaks As String = ""
        Public Property minor_breaks As String
            Get
                Return m_minor_breaks
            End Get
            Set(ByVal value As String)
                m_minor_breaks = value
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

        ''' <summary>
        ''' Always "" or a c(...) expression once it has been set.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                ' Wraps a bare list in c(): "a, b" becomes c(a, b), while "" and an existing
                ' c(...) are stored as they are. A Nothing value throws.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                ElseIf value = "" Then
                    m_limits = value
                Else
                    m_limits = "c(" & value & ")"
                End If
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
        ''' Verbatim R, normally the name of an out-of-bounds handling function. Nothing is quoted
        ''' for it.
        ''' </summary>
        Private m_oob As String = ""
        Public Property oob As String
            Get
                Return m_oob
            End Get
            Set(ByVal value As String)
                m_oob = value
            End Set
        End Property

        ''' <summary>
        ''' Written as na.value=, because the R argument name contains a dot that a VB identifier
        ''' cannot. The value is pasted verbatim.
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
        ''' Defaults to "bottom". It is quoted by RCode and left out when empty.
        ''' </summary>
        Private m_position As String = "bottom"
        Public Property position As String
            Get
                Return m_position
            End Get
            Set(ByVal value As String)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Builds scale_x_time(...) + followed by a newline. The arguments are written in the order
        ''' name, breaks, minor_breaks, labels, limits, expand, oob, na.value, position, and only
        ''' when non-empty.
        ''' </summary>
        ReadOnly Property RCode As String
            Get

                Dim rs As String = ""

                rs = rs & "scale_x_time("

                If Not name = "" Then rs = rs & "name=""" & name & """, "
                If Not breaks = "" Then rs = rs & "breaks=" & breaks & ", "
                If Not minor_breaks = "" Then rs = rs & "minor_breaks=" & minor_breaks & ", "
                If Not labels = "" Then rs = rs & "labels=" & labels & ", "
                If Not limits = "" Then rs = rs & "limits=" & limits & ", "
                If Not expand = "" Then rs = rs & "expand=" & expand & ", "
                If Not oob = "" Then rs = rs & "oob=" & oob & ", "
                ' The VB property na_value is written under the R name na.value.
                If Not na_value = "" Then rs = rs & "na.value=" & na_value & ", "
                If Not position = "" Then rs = rs & "position=""" & position & """, "


                ' Trims the final ", ". With only the default position set, the result is
                ' scale_x_time(position="bottom") + followed by a newline.
                If rs.EndsWith(", ") Then rs = rs.Substring(0, rs.Length - 2)

                rs = rs & ") + " & vbNewLine

                Return rs
            End Get

        End Property

    End Class
    ''' <summary>
    ''' Settings for a ggplot2 scale_y_time call: the vertical version of scale_x_time, defaulting
    ''' to the left side.
    ''' </summary>
    <Serializable()>
    Public Class scale_y_time

        ''' <summary>
        ''' Owning Plot reference. It is serialized but not read here.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "scale_y_time"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ''' <summary>
        ''' Shares its help text with scale_x_time.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Position time scale"
            End Get
        End Property

        ''' <summary>
        ''' Quoted without escaping when written, so embedded double quotes are not allowed.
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

        Private m_minor_breaks As String = ""
        Public Property minor_breaks As String
            Get
                Return m_minor_breaks
            End Get
            Set(ByVal value As String)
                m_minor_breaks = value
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

        ''' <summary>
        ''' Holds "" or a c(...) expression, as enforced by the setter.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(ByVal value As String)
                ' Same rule as the other positional scales: "min, max" becomes c(min, max), and ""
                ' or c(...) are kept. A Nothing value throws.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                ElseIf value = "" Then
                    m_limits = value
                Else
                    m_limits = "c(" & value & ")"
                End If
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
        ''' Verbatim R expression naming how out-of-range values are handled.
        ''' </summary>
        Private m_oob As String = ""
        Public Property oob As String
            Get
                Return m_oob
            End Get
            Set(ByVal value As String)
                m_oob = value
            End Set
        End Property

        ''' <summary>
        ''' Pasted verbatim after na.value=. A string value must include its own quotes.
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
        ''' Defaults to "left". It is quoted when written.
        ''' </summary>
        Private m_position As String = "left"
        Public Property position As String
            Get
                Return m_position
            End Get
            Set(ByVal value As String)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Writes scale_y_time(...) + followed by a newline, with the same argument order and rules
        ''' as scale_x_time.RCode.
        ''' </summary>
        ReadOnly Property RCode As String
            Get

                Dim rs As String = ""

                rs = rs & "scale_y_time("

                If Not name = "" Then rs = rs & "name=""" & name & """, "
                If Not breaks = "" Then rs = rs & "breaks=" & breaks & ", "
                If Not minor_breaks = "" Then rs = rs & "minor_breaks=" & minor_breaks & ", "
                If Not labels = "" Then rs = rs & "labels=" & labels & ", "
                If Not limits = "" Then rs = rs & "limits=" & limits & ", "
                If Not expand = "" Then rs = rs & "expand=" & expand & ", "
                If Not oob = "" Then rs = rs & "oob=" & oob & ", "
                If Not na_value = "" Then rs = rs & "na.value=" & na_value & ", "
                If Not position = "" Then rs = rs & "position=""" & position & """, "


                ' Removes the trailing separator. If every argument is empty, the call becomes
                ' scale_y_time().
                If rs.EndsWith(", ") Then rs = rs.Substring(0, rs.Length - 2)

                rs = rs & ") + " & vbNewLine

                Return rs
            End Get

        End Property

    End Class
    ''' <summary>
    ''' Settings for a ggplot2 scale_colour_gradient call. Unlike the positional scales, its
    ''' defaults fill in low, high, na_value and guide, so a new object already writes a complete
    ''' two-colour gradient.
    ''' </summary>
    <Serializable()>
    Public Class scale_colour_gradient

        ''' <summary>
        ''' Owning Plot, serialized with the object.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_gradient"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' Image shared with scale_colour_gradient2.
                Return "/Norvetix;component/Images/scales/scale_colour.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Smooth gradient between two colours"
            End Get
        End Property

        ''' <summary>
        ''' The default keeps the R quote characters inside the string, because RCode writes low
        ''' verbatim. A replacement value must include quotes in the same way, for example "red"
        ''' with the quotes rather than red.
        ''' </summary>
        Private m_low As String = """#132B43"""
        Public Property low As String
            Get
                Return m_low
            End Get
            Set(ByVal value As String)
                m_low = value
            End Set
        End Property

        ''' <summary>
        ''' Stored quoted for the same reason as low.
        ''' </summary>
        Private m_high As String = """#56B1F7"""
        Public Property high As String
            Get
                Return m_high
            End Get
            Set(ByVal value As String)
                m_high = value
            End Set
        End Property

        ''' <summary>
        ''' Stored with its quotes and written as na.value=. Clearing it to "" leaves the argument
        ''' out.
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
        ''' Stored without quotes, because RCode wraps guide in double quotes itself. Adding quotes
        ''' here would produce doubled quotes.
        ''' </summary>
        Private m_guide As String = "colourbar"
        Public Property guide As String
            Get
                Return m_guide
            End Get
            Set(ByVal value As String)
                m_guide = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted by RCode without escaping.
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

        ''' <summary>
        ''' Unlike the positional scales, this setter does not add a c() wrapper, so a caller must
        ''' supply the full R vector.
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
        ''' Verbatim R expression.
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
        ''' With defaults the result is scale_colour_gradient(low=…, high=…, na.value=…,
        ''' guide="colourbar") + followed by a newline, with the three colour values written exactly
        ''' as stored. Empty settings are skipped.
        ''' </summary>
        ReadOnly Property RCode As String
            Get

                Dim rs As String = ""

                rs = rs & "scale_colour_gradient("

                If Not low = "" Then rs = rs & "low=" & low & ", "
                If Not high = "" Then rs = rs & "high=" & high & ", "
                If Not na_value = "" Then rs = rs & "na.value=" & na_value & ", "
                ' guide and name are the only arguments here that the code quotes itself.
                If Not guide = "" Then rs = rs & "guide=""" & guide & """, "
                If Not name = "" Then rs = rs & "name=""" & name & """, "
                If Not breaks = "" Then rs = rs & "breaks=" & breaks & ", "
                If Not labels = "" Then rs = rs & "labels=" & labels & ", "
                If Not limits = "" Then rs = rs & "limits=" & limits & ", "
                If Not expand = "" Then rs = rs & "expand=" & expand & ", "

                ' Removes the ", " left by the last argument written.
                If rs.EndsWith(", ") Then rs = rs.Substring(0, rs.Length - 2)

                rs = rs & ") + " & vbNewLine

                Return rs
            End Get

        End Property

    End Class
    ''' <summary>
    ''' Settings for a ggplot2 scale_fill_gradient call. It is identical to scale_colour_gradient
    ''' except for the function name, image and Text.
    ''' </summary>
    <Serializable()>
    Public Class scale_fill_gradient

        ''' <summary>
        ''' Owning Plot, serialized with the object.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "scale_fill_gradient"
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
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Smooth gradient between two colours"
            End Get
        End Property

        ''' <summary>
        ''' Holds a quoted R colour string that is pasted verbatim, so replacements must keep their
        ''' quote characters.
        ''' </summary>
        Private m_low As String = """#132B43"""
        Public Property low As String
            Get
                Return m_low
            End Get
            Set(ByVal value As String)
                m_low = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted R string, for the same reason as low.
        ''' </summary>
        Private m_high As String = """#56B1F7"""
        Public Property high As String
            Get
                Return m_high
            End Get
            Set(ByVal value As String)
                m_high = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted R value, written under the name na.value.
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
        ''' Left unquoted because RCode adds the quotes for guide.
        ''' </summary>
        Private m_guide As String = "colourbar"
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

        ''' <summary>
        ''' No c() wrapping here, so a caller passes a complete R vector or "".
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
        ''' Builds scale_fill_gradient(...) + followed by a newline, with the same argument order
        ''' and quoting as scale_colour_gradient.RCode.
        ''' </summary>
        ReadOnly Property RCode As String
            Get

                Dim rs As String = ""

                rs = rs & "scale_fill_gradient("

                If Not low = "" Then rs = rs & "low=" & low & ", "
                If Not high = "" Then rs = rs & "high=" & high & ", "
                If Not na_value = "" Then rs = rs & "na.value=" & na_value & ", "
                If Not guide = "" Then rs = rs & "guide=""" & guide & """, "
                If Not name = "" Then rs = rs & "name=""" & name & """, "
                If Not breaks = "" Then rs = rs & "breaks=" & breaks & ", "
                If Not labels = "" Then rs = rs & "labels=" & labels & ", "
                If Not limits = "" Then rs = rs & "limits=" & limits & ", "
                If Not expand = "" Then rs = rs & "expand=" & expand & ", "

                ' The trim only ever removes a separator added by an argument.
                If rs.EndsWith(", ") Then rs = rs.Substring(0, rs.Length - 2)

                rs = rs & ") + " & vbNewLine

                Return rs
            End Get

        End Property

    End Class
    <Serializable()>
    Partial Public Class scale_colour_gradient2

        ''' <summary>
        ''' Owning Plot, serialized with the object.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property Text As String
            Get
                Return "scale_colour_gradient2"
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
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Smooth gradient between three colours"
            End Get
        End Property

        ''' <summary>
        ''' Stored with its R quote characters, like the colour fields of the two-colour classes.
        ''' </summary>
        Private m_low As String = """red"""
        Public Property low As String
            Get
                Return m_low
            End Get
            Set(ByVal value As String)
                m_low = value
            End Set
        End Property

        ''' <summary>
        ''' Middle colour, also stored already quoted.
        ''' </summary>
        Private m_mid As String = """white"""
        Public Property mid As String
            Get
                Return m_mid
            End Get
            Set(ByVal value As String)
                m_mid = value
            End Set
        End Property

        Private m_high As String = """blue"""
        Public Property high As String
            Get
                Return m_high
            End Get
            Set(ByVal value As String)
                m_high = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as an unquoted R number, unlike the colour defaults, which carry their own quotes.
        ''' </summary>
        Private m_midpoint As String = "0"
        ''' <summary>
        ''' Stored quoted, in the same way as na_value in scale_colour_gradient, whose RCode writes
        ''' it verbatim.
        ''' </summary>
        Private m_na_value As String = """grey50"""
        ''' <summary>
        ''' Stored unquoted, matching scale_colour_gradient, whose RCode adds the quotes around
        ''' guide.
        ''' </summary>
        Private m_guide As String = "colourbar"
        Private m_name As String = ""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        Private m_limits As String = ""
        Private m_expand As String = ""

    End Class

#End Region

End Class
