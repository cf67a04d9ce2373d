' Defines seven serializable scale-settings classes nested in the partial DataClass. Each class
' turns user-entered strings into one R scale call. Every class stores its arguments as string
' properties, where an empty string means the argument is left out. Its read-only RCode getter
' walks those properties in a fixed order, appends key=value pairs, trims the last separator, and
' closes with ") + " and a line break so results can be chained into a longer plot expression. The
' limits setter wraps bare values in c(...) when they are stored, so RCode can emit them
' unchanged. The log10, reverse and sqrt x/y pairs differ only in function name, image, tooltip
' and default position, while scale_x_date replaces oob, na_value and sec_axis with date-specific
' arguments.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Math
Imports Xceed.Wpf.AvalonDock.Layout

Partial Public Class DataClass

    ''' <summary>
    ''' scale_x_log10
    ''' </summary>
    ''' 
    <Serializable()> Public Class scale_x_log10
        ''' <summary>
        ''' Reference back to the owning Plot. It is a public field not marked NonSerialized, so
        ''' serializing an instance also serializes the Plot it points to.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' Returns the same identifier that RCode writes as the R function name, so the two must be
        ''' changed together.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "scale_x_log10"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' WPF pack URI. The component path resolves inside the Norvetix assembly.
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property
        ''' <summary>
        ''' Starts True. RCode builds its text whatever this flag holds.
        ''' </summary>
        Public Property IsEnabled As Boolean = True
        ''' <summary>
        ''' Tooltip text is shared with scale_y_log10, so the two log10 classes are told apart by
        ''' Text and Image, not by this string.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Log10 position scale"
            End Get
        End Property
        ''' <summary>
        ''' Axis title. RCode wraps it in double quotes, so it takes plain text rather than an R
        ''' expression.
        ''' </summary>
        Public Property name As String = ""
        ''' <summary>
        ''' breaks, minor_breaks and labels are pasted verbatim as R expressions. For example,
        ''' breaks set to c(1, 10, 100) emits breaks=c(1, 10, 100).
        ''' </summary>
        Public Property breaks As String = ""
        Public Property minor_breaks As String = ""
        Public Property labels As String = ""
        ''' <summary>
        ''' Backing store for limits. It only ever holds an empty string or a value in c(...) form,
        ''' because the setter normalizes every assignment.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                ' A value already in c(...) form is stored as is, so "c(1, 1000)" is not wrapped
                ' twice. A Nothing value makes StartsWith throw, so callers must assign a string,
                ' using "" to clear.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                    Return
                End If
                ' An empty string stays empty, so RCode drops the limits argument entirely.
                If value = "" Then
                    m_limits = value
                    Return
                End If
                ' Anything else is treated as a bare list of bounds, so "1, 1000" is stored as
                ' "c(1, 1000)".
                m_limits = "c(" + value + ")"
            End Set
        End Property
        ''' <summary>
        ''' Non-empty by default, so oob=scales::censor appears in every call unless this is cleared
        ''' to an empty string.
        ''' </summary>
        Public Property oob As String = "scales::censor"
        ''' <summary>
        ''' expand, na_value and sec_axis are inserted verbatim as R expressions. na_value and
        ''' sec_axis are written under R's dotted names na.value and sec.axis.
        ''' </summary>
        Public Property expand As String = ""
        Public Property na_value As String = ""
        Public Property sec_axis As String = ""
        ''' <summary>
        ''' Defaults to bottom. Like name, it is emitted inside quotes.
        ''' </summary>
        Public Property position As String = "bottom"
        Public ReadOnly Property RCode As String
            Get
                ' Appends "key=value, " for each non-empty property in a fixed order. R matches
                ' these arguments by name, so reordering the blocks would not change the call's
                ' meaning.
                Dim R As String = ""
                'scale_x_log10(name=waiver(), breaks=waiver(), minor_breaks=waiver(), labels=waiver(), 
                'limits=NULL, oob=censor, expand=waiver(), na.value=NA_real_, 
                'trans=NULL, position="bottom", sec.axis=waiver())

                R += "scale_x_log10("

                If Not name = "" Then
                    R += "name=""" + name + """, "
                End If
                If Not breaks = "" Then
                    R += "breaks=" + breaks + ", "
                End If
                If Not minor_breaks = "" Then
                    R += "minor_breaks=" + minor_breaks + ", "
                End If
                If Not labels = "" Then
                    R += "labels=" + labels + ", "
                End If
                ' Reads through the limits getter, so the text is already in c(...) form.
                If Not limits = "" Then
                    R += "limits=" + limits + ", "
                End If
                If Not oob = "" Then
                    R += "oob=" + oob + ", "
                End If
                If Not expand = "" Then
                    R += "expand=" + expand + ", "
                End If
                If Not na_value = "" Then
                    R += "na.value=" + na_value + ", "
                End If
                ' position and name are the only two arguments written inside double quotes; every
                ' other value must carry its own R syntax.
                If Not position = "" Then
                    R += "position=""" + position + """, "
                End If
                If Not sec_axis = "" Then
                    R += "sec.axis=" + sec_axis + ", "
                End If
                '---
                If R.EndsWith(", ") Then
                    ' Removes the separator left by the last argument. With defaults,
                    ' "scale_x_log10(oob=scales::censor, position="bottom", " loses its final
                    ' comma and space. If every property is empty, nothing was appended, R ends
                    ' with "(" and this step is skipped.
                    R = R.Substring(0, R.Length - 2)
                End If
                ' Closes the call and adds " + " plus CRLF so another layer can follow. The
                ' default result is scale_x_log10(oob=scales::censor, position="bottom") + and a
                ' line break.
                R += ") + " + vbCrLf

                Return R

            End Get
        End Property
    End Class

    ''' <summary>
    ''' scale_y_log10
    ''' </summary>
    ''' 
    <Serializable()> Public Class scale_y_log10
        ''' <summary>
        ''' Same back-reference as in the x classes, and it is serialized with the instance for the
        ''' same reason.
        ''' </summary>
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_y_log10"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' Every y variant in this partial class returns this same image path.
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Log10 position scale"
            End Get
        End Property
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property minor_breaks As String = ""
        Public Property labels As String = ""
        ''' <summary>
        ''' Holds an empty string or a c(...) vector, kept that way by the setter below.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                ' A c(...) value passes through untouched, which means a value that was read and
                ' assigned back stays stable.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                    Return
                End If
                If value = "" Then
                    m_limits = value
                    Return
                End If
                ' Bare bounds such as "10, 1e4" become "c(10, 1e4)".
                m_limits = "c(" + value + ")"
            End Set
        End Property
        Public Property oob As String = "scales::censor"
        Public Property expand As String = ""
        Public Property na_value As String = ""
        Public Property sec_axis As String = ""
        ''' <summary>
        ''' Defaults to left. This is the only default that differs from scale_x_log10.
        ''' </summary>
        Public Property position As String = "left"
        Public ReadOnly Property RCode As String
            Get
                ' Same argument order and quoting rules as scale_x_log10; only the function name
                ' and position default differ.
                Dim R As String = ""

                R += "scale_y_log10("

                If Not name = "" Then
                    R += "name=""" + name + """, "
                End If
                If Not breaks = "" Then
                    R += "breaks=" + breaks + ", "
                End If
                If Not minor_breaks = "" Then
                    R += "minor_breaks=" + minor_breaks + ", "
                End If
                If Not labels = "" Then
                    R += "labels=" + labels + ", "
                End If
                If Not limits = "" Then
                    R += "limits=" + limits + ", "
                End If
                If Not oob = "" Then
                    R += "oob=" + oob + ", "
                End If
                If Not expand = "" Then
                    R += "expand=" + expand + ", "
                End If
                If Not na_value = "" Then
                    R += "na.value=" + na_value + ", "
                End If
                ' The position value is quoted, so valid inputs are plain words such as left or
                ' right.
                If Not position = "" Then
                    R += "position=""" + position + """, "
                End If
                If Not sec_axis = "" Then
                    R += "sec.axis=" + sec_axis + ", "
                End If
                '---
                If R.EndsWith(", ") Then
                    ' Drops the trailing separator; it only exists when at least one argument was
                    ' written.
                    R = R.Substring(0, R.Length - 2)
                End If
                ' With defaults, this yields scale_y_log10(oob=scales::censor, position="left") +
                ' followed by CRLF.
                R += ") + " + vbCrLf

                Return R

            End Get
        End Property
    End Class

    ''' <summary>
    ''' scale_x_reverse
    ''' </summary>
    ''' 
    <Serializable()> Public Class scale_x_reverse
        ''' <summary>
        ''' Back-reference to the owning Plot. It is serialized along with the instance.
        ''' </summary>
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_x_reverse"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                ' The tooltip is identical for the x and y reverse classes.
                Return "Reverse position scale"
            End Get
        End Property
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property minor_breaks As String = ""
        Public Property labels As String = ""
        ''' <summary>
        ''' Normalized storage for limits: an empty string or c(...).
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                ' Because values in c(...) form pass through, a reversed range such as "c(100, 0)"
                ' is stored exactly as typed.
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                    Return
                End If
                If value = "" Then
                    m_limits = value
                    Return
                End If
                ' A bare pair like "0, 100" is wrapped to "c(0, 100)" before RCode reads it.
                m_limits = "c(" + value + ")"
            End Set
        End Property
        Public Property oob As String = "scales::censor"
        Public Property expand As String = ""
        Public Property na_value As String = ""
        Public Property sec_axis As String = ""
        ''' <summary>
        ''' Defaults to bottom, matching the other x classes.
        ''' </summary>
        Public Property position As String = "bottom"
        Public ReadOnly Property RCode As String
            Get
                ' Builds the scale_x_reverse call using the same property order, quoting and
                ' separator trimming as scale_x_log10.
                Dim R As String = ""

                R += "scale_x_reverse("

                If Not name = "" Then
                    R += "name=""" + name + """, "
                End If
                If Not breaks = "" Then
                    R += "breaks=" + breaks + ", "
                End If
                If Not minor_breaks = "" Then
                    R += "minor_breaks=" + minor_breaks + ", "
                End If
                If Not labels = "" Then
                    R += "labels=" + labels + ", "
                End If
                If Not limits = "" Then
                    R += "limits=" + limits + ", "
                End If
                If Not oob = "" Then
                    R += "oob=" + oob + ", "
                End If
                If Not expand = "" Then
                    R += "expand=" + expand + ", "
                End If
                If Not na_value = "" Then
                    R += "na.value=" + na_value + ", "
                End If
                If Not position = "" Then
                    R += "position=""" + position + """, "
                End If
                If Not sec_axis = "" Then
                    R += "sec.axis=" + sec_axis + ", "
                End If
                '---
                If R.EndsWith(", ") Then
                    ' Trims the last ", " so the closing parenthesis follows the final argument
                    ' directly.
                    R = R.Substring(0, R.Length - 2)
                End If
                ' The default output is scale_x_reverse(oob=scales::censor, position="bottom") +
                ' with a line break.
                R += ") + " + vbCrLf

                Return R

            End Get
        End Property
    End Class

    ''' <summary>
    ''' scale_y_reverse
    ''' </summary>
    ''' 
    <Serializable()> Public Class scale_y_reverse
        ''' <summary>
        ''' Back-reference to the owning Plot, serialized with the instance.
        ''' </summary>
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_y_reverse"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Reverse position scale"
            End Get
        End Property
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property minor_breaks As String = ""
        Public Property labels As String = ""
        ''' <summary>
        ''' Holds an empty string or a c(...) vector after any assignment.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                    Return
                End If
                If value = "" Then
                    m_limits = value
                    Return
                End If
                ' Wraps bare bounds, so "5, 50" becomes "c(5, 50)".
                m_limits = "c(" + value + ")"
            End Set
        End Property
        Public Property oob As String = "scales::censor"
        Public Property expand As String = ""
        Public Property na_value As String = ""
        Public Property sec_axis As String = ""
        ''' <summary>
        ''' Defaults to left for the y axis.
        ''' </summary>
        Public Property position As String = "left"
        Public ReadOnly Property RCode As String
            Get
                ' Same construction as scale_x_reverse, with the y function name.
                Dim R As String = ""

                R += "scale_y_reverse("

                If Not name = "" Then
                    R += "name=""" + name + """, "
                End If
                If Not breaks = "" Then
                    R += "breaks=" + breaks + ", "
                End If
                If Not minor_breaks = "" Then
                    R += "minor_breaks=" + minor_breaks + ", "
                End If
                If Not labels = "" Then
                    R += "labels=" + labels + ", "
                End If
                If Not limits = "" Then
                    R += "limits=" + limits + ", "
                End If
                If Not oob = "" Then
                    R += "oob=" + oob + ", "
                End If
                If Not expand = "" Then
                    R += "expand=" + expand + ", "
                End If
                If Not na_value = "" Then
                    R += "na.value=" + na_value + ", "
                End If
                If Not position = "" Then
                    R += "position=""" + position + """, "
                End If
                If Not sec_axis = "" Then
                    R += "sec.axis=" + sec_axis + ", "
                End If
                '---
                If R.EndsWith(", ") Then
                    R = R.Substring(0, R.Length - 2)
                End If
                ' The default output is scale_y_reverse(oob=scales::censor, position="left") + and
                ' CRLF.
                R += ") + " + vbCrLf

                Return R

            End Get
        End Property
    End Class


    ''' <summary>
    ''' scale_x_sqrt
    ''' </summary>
    ''' 
    <Serializable()> Public Class scale_x_sqrt
        ''' <summary>
        ''' Back-reference to the owning Plot, serialized with the instance.
        ''' </summary>
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_x_sqrt"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Sqrt position scale"
            End Get
        End Property
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property minor_breaks As String = ""
        Public Property labels As String = ""
        ''' <summary>
        ''' Normalized limits storage, as in the other position scales.
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                    Return
                End If
                If value = "" Then
                    m_limits = value
                    Return
                End If
                ' For example, "0, 400" becomes "c(0, 400)".
                m_limits = "c(" + value + ")"
            End Set
        End Property
        Public Property oob As String = "scales::censor"
        Public Property expand As String = ""
        Public Property na_value As String = ""
        Public Property sec_axis As String = ""
        ''' <summary>
        ''' Defaults to bottom.
        ''' </summary>
        Public Property position As String = "bottom"
        Public ReadOnly Property RCode As String
            Get
                ' Emits a scale_x_sqrt call with the shared property order and quoting rules.
                Dim R As String = ""

                R += "scale_x_sqrt("

                If Not name = "" Then
                    R += "name=""" + name + """, "
                End If
                If Not breaks = "" Then
                    R += "breaks=" + breaks + ", "
                End If
                If Not minor_breaks = "" Then
                    R += "minor_breaks=" + minor_breaks + ", "
                End If
                If Not labels = "" Then
                    R += "labels=" + labels + ", "
                End If
                If Not limits = "" Then
                    R += "limits=" + limits + ", "
                End If
                If Not oob = "" Then
                    R += "oob=" + oob + ", "
                End If
                If Not expand = "" Then
                    R += "expand=" + expand + ", "
                End If
                If Not na_value = "" Then
                    R += "na.value=" + na_value + ", "
                End If
                If Not position = "" Then
                    R += "position=""" + position + """, "
                End If
                If Not sec_axis = "" Then
                    R += "sec.axis=" + sec_axis + ", "
                End If
                '---
                If R.EndsWith(", ") Then
                    R = R.Substring(0, R.Length - 2)
                End If
                ' The default output is scale_x_sqrt(oob=scales::censor, position="bottom") +
                ' followed by CRLF.
                R += ") + " + vbCrLf

                Return R

            End Get
        End Property
    End Class

    ''' <summary>
    ''' scale_y_sqrt
    ''' </summary>
    ''' 
    <Serializable()> Public Class scale_y_sqrt
        ''' <summary>
        ''' Back-reference to the owning Plot, serialized with the instance.
        ''' </summary>
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_y_sqrt"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_y.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                Return "Sqrt position scale"
            End Get
        End Property
        Public Property name As String = ""
        Public Property breaks As String = ""
        Public Property minor_breaks As String = ""
        Public Property labels As String = ""
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                    Return
                End If
                If value = "" Then
                    m_limits = value
                    Return
                End If
                ' Bare bounds are wrapped in c(...) before storage.
                m_limits = "c(" + value + ")"
            End Set
        End Property
        Public Property oob As String = "scales::censor"
        Public Property expand As String = ""
        Public Property na_value As String = ""
        Public Property sec_axis As String = ""
        ''' <summary>
        ''' Defaults to left.
        ''' </summary>
        Public Property position As String = "left"
        Public ReadOnly Property RCode As String
            Get
                ' Emits a scale_y_sqrt call; only the function name and position default differ
                ' from scale_x_sqrt.
                Dim R As String = ""

                R += "scale_y_sqrt("

                If Not name = "" Then
                    R += "name=""" + name + """, "
                End If
                If Not breaks = "" Then
                    R += "breaks=" + breaks + ", "
                End If
                If Not minor_breaks = "" Then
                    R += "minor_breaks=" + minor_breaks + ", "
                End If
                If Not labels = "" Then
                    R += "labels=" + labels + ", "
                End If
                If Not limits = "" Then
                    R += "limits=" + limits + ", "
                End If
                If Not oob = "" Then
                    R += "oob=" + oob + ", "
                End If
                If Not expand = "" Then
                    R += "expand=" + expand + ", "
                End If
                If Not na_value = "" Then
                    R += "na.value=" + na_value + ", "
                End If
                If Not position = "" Then
                    R += "position=""" + position + """, "
                End If
                If Not sec_axis = "" Then
                    R += "sec.axis=" + sec_axis + ", "
                End If
                '---
                If R.EndsWith(", ") Then
                    R = R.Substring(0, R.Length - 2)
                End If
                ' The default output is scale_y_sqrt(oob=scales::censor, position="left") + and
                ' CRLF.
                R += ") + " + vbCrLf

                Return R

            End Get
        End Property
    End Class

    ''' <summary>
    ''' scale_x_date
    ''' </summary>
    ''' 
    <Serializable()> Public Class scale_x_date
        ''' <summary>
        ''' Back-reference to the owning Plot, serialized with the instance.
        ''' </summary>
        Public parent As Plot

        Public ReadOnly Property Text As String
            Get
                Return "scale_x_date"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/scales/scale_x.png"
            End Get
        End Property
        Public Property IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip As String
            Get
                ' The only class here whose arguments are date-oriented rather than a position
                ' transform.
                Return "Position date scale"
            End Get
        End Property
        ''' <summary>
        ''' Quoted in the output like name in the other classes.
        ''' </summary>
        Public Property name As String = ""
        Public Property breaks As String = ""
        ''' <summary>
        ''' Inserted verbatim, so the caller supplies R quotes. For example, a value of "1 month"
        ''' including its quote marks emits date_breaks="1 month".
        ''' </summary>
        Public Property date_breaks As String = ""
        Public Property minor_breaks As String = ""
        ''' <summary>
        ''' Verbatim, like date_breaks, so it needs its own quotes.
        ''' </summary>
        Public Property date_minor_breaks As String = ""
        Public Property labels As String = ""
        ''' <summary>
        ''' A strftime-style format string inserted verbatim. A value of "%Y-%m" with quotes emits
        ''' date_labels="%Y-%m".
        ''' </summary>
        Public Property date_labels As String = ""

        ''' <summary>
        ''' Same normalized limits storage as the other classes: an empty string or c(...).
        ''' </summary>
        Private m_limits As String = ""
        Public Property limits As String
            Get
                Return m_limits
            End Get
            Set(value As String)
                If value.StartsWith("c(") And value.EndsWith(")") Then
                    m_limits = value
                    Return
                End If
                If value = "" Then
                    m_limits = value
                    Return
                End If
                ' Date bounds are wrapped too. The text "as.Date(a), as.Date(b)" becomes
                ' c(as.Date(a), as.Date(b)), so each element must already be valid R.
                m_limits = "c(" + value + ")"
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other classes, this one has no oob, na_value or sec_axis, so none of those
        ''' arguments are ever emitted.
        ''' </summary>
        Public Property expand As String = ""
        Public Property position As String = "bottom"
        ''' <summary>
        ''' Written unquoted, unlike position, so a time zone name must include its own quotes.
        ''' </summary>
        Public Property timezone As String = ""
        Public ReadOnly Property RCode As String
            Get
                ' Walks name, breaks, date_breaks, minor_breaks, date_minor_breaks, labels,
                ' date_labels, limits, expand, position and timezone in that order. There is no
                ' oob default here, so the default output is just scale_x_date(position="bottom")
                ' + with a line break.
                Dim R As String = ""
                'scale_x_date(name = waiver(), labels = waiver(), date_breaks = waiver(), date_labels = waiver(), 
                'minor_breaks = waiver(), date_minor_breaks = waiver(), timezone = NULL, limits = NULL, expand = waiver(), position = "bottom", sec.axis = waiver())

                R += "scale_x_date("

                If Not name = "" Then
                    R += "name=""" + name + """, "
                End If
                If Not breaks = "" Then
                    R += "breaks=" + breaks + ", "
                End If
                ' Written immediately after breaks; both can be emitted in the same call if both
                ' are set.
                If Not date_breaks = "" Then
                    R += "date_breaks=" + date_breaks + ", "
                End If
                If Not minor_breaks = "" Then
                    R += "minor_breaks=" + minor_breaks + ", "
                End If
                If Not date_minor_breaks = "" Then
                    R += "date_minor_breaks=" + date_minor_breaks + ", "
                End If
                If Not labels = "" Then
                    R += "labels=" + labels + ", "
                End If
                If Not date_labels = "" Then
                    R += "date_labels=" + date_labels + ", "
                End If
                If Not limits = "" Then
                    R += "limits=" + limits + ", "
                End If
                If Not expand = "" Then
                    R += "expand=" + expand + ", "
                End If
                If Not position = "" Then
                    R += "position=""" + position + """, "
                End If
                ' The last argument checked, so it is the separator from timezone, when set, that
                ' the trim below removes.
                If Not timezone = "" Then
                    R += "timezone=" + timezone + ", "
                End If
                '---
                If R.EndsWith(", ") Then
                    ' If position and every other property are empty, R still ends with "(" and
                    ' the result is scale_x_date() + .
                    R = R.Substring(0, R.Length - 2)
                End If
                R += ") + " + vbCrLf

                Return R

            End Get
        End Property
    End Class

End Class
