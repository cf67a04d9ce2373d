' Generates the R source for several ggplot2 extension layers: density filtering and fit
' deviations from ggpmisc, and probability-probability bands, lines and points from qqplotr. Each
' one is a serializable class nested in DataClass. Each class keeps its settings as properties,
' mostly strings of R text that are pasted in verbatim, plus a stat_geom in m_geom whose aesthetic
' and non-aesthetic text is merged into the call. In the classes that define RCode, reading that
' property builds one function call with its arguments in a fixed order, trims the final trailing
' comma and appends " + " and a line break, so several layers can be joined into one ggplot
' expression. RCode dereferences m_geom directly, so it relies on the constructor having set it
' first.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ComponentModel
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Imports unvell.ReoGrid
Imports System.Windows.Ink
Imports unvell.ReoGrid.Chart

Partial Public Class DataClass

    ''' <summary>
    ''' Holds the settings for a ggpmisc::stat_dens2d_filter layer and renders them as R code.
    ''' Because the class is Serializable, binary serialization of an instance succeeds only if
    ''' every field type it holds (Plot, ggPosition, stat_geom and the list) can be serialized too.
    ''' </summary>
    <Serializable()> Class stat_dens2d_filter
        ''' <summary>
        ''' Reference back to the owning plot. No member of this class reads it, but it is part of
        ''' the object graph when an instance is serialized.
        ''' </summary>
        Public parent As Plot
        Public ReadOnly Property Text() As String
            Get
                ' Display label, identical to the R function name that RCode emits.
                Return "stat_dens2d_filter"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                ' Resource path in the WPF pack form "/assembly;component/path". Every class here
                ' returns the same icon.
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property
        ''' <summary>
        ''' Only stored and exposed. RCode produces the same text whether this is True or False.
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
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Filter observations in high density regions."
            End Get
        End Property
        ''' <summary>
        ''' An R logical expression used as the second argument of subset(). An empty string means
        ''' the data is not filtered.
        ''' </summary>
        Private m_DataFilter As String = ""
        Public Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property
        ''' <summary>
        ''' Name or R expression of the data frame for this layer. When it is empty, RCode writes no
        ''' data= argument, and ggplot2 then gives the layer the plot's own data.
        ''' </summary>
        Private m_Data As String = ""
        Public Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value0 As String)
                m_Data = value0
            End Set
        End Property
        ''' <summary>
        ''' Returns either the raw Data text or that text wrapped in subset(). RCode reads it only
        ''' after confirming Data is non-empty.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                ' Only DataFilter is tested here. RCode tests Data first, so a filter set while
                ' Data is empty never reaches the output.
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' CRLF pairs become single spaces, so a filter typed over several lines stays
                    ' on one line of R. Example: Data "df" with filter "a > 1" & vbCrLf & "& b <
                    ' 2" yields "subset(df, a > 1 & b < 2)". A lone CR or LF is left untouched.
                    Return "subset(" & m_Data & ", " & (DataFilter.ToString.Replace(vbCrLf, " ")) & ")"
                End If
            End Get
        End Property
        ''' <summary>
        ''' Column name or R expression mapped to the x aesthetic. It is pasted unquoted into aes(),
        ''' so "wt" becomes x=wt.
        ''' </summary>
        Private m_x As String = ""
        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property
        ''' <summary>
        ''' Mapped to the y aesthetic in the same unquoted way as x.
        ''' </summary>
        Private m_y As String = ""
        Public Property y() As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property
        ''' <summary>
        ''' Position adjustment for the layer. RCode concatenates its RCode text into the call
        ''' exactly as returned.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Always written, as either na.rm=TRUE or na.rm=FALSE.
        ''' </summary>
        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        ''' <summary>
        ''' Kept as text rather than Boolean so it can stay empty, which omits the argument, or
        ''' carry any R value such as NA, TRUE or FALSE, which is written unquoted.
        ''' </summary>
        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        ''' <summary>
        ''' Always written as inherit.aes=TRUE or FALSE. Because it is the last argument, it is also
        ''' what the final comma trim in RCode removes the comma from.
        ''' </summary>
        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Kept as R source text, so "0.1" is emitted as keep.fraction=0.1. An empty string drops
        ''' the argument and leaves the R function's default in force.
        ''' </summary>
        Private m_keep_fraction As String = "0.1"
        Public Property keep_fraction() As String
            Get
                Return m_keep_fraction
            End Get
            Set(ByVal value As String)
                m_keep_fraction = value
            End Set
        End Property
        ''' <summary>
        ''' "Inf" is R's infinity literal and is written unquoted, as keep.number=Inf. An empty
        ''' string omits the argument.
        ''' </summary>
        Private m_keep_number As String = "Inf"
        Public Property keep_number() As String
            Get
                Return m_keep_number
            End Get
            Set(ByVal value As String)
                m_keep_number = value
            End Set
        End Property
        ''' <summary>
        ''' Always emitted, as keep.sparse=TRUE or keep.sparse=FALSE.
        ''' </summary>
        Private m_keep_sparse As Boolean = True
        Public Property keep_sparse() As Boolean
            Get
                Return m_keep_sparse
            End Get
            Set(ByVal value As Boolean)
                m_keep_sparse = value
            End Set
        End Property
        ''' <summary>
        ''' Public so callers can adjust the geom directly. It is created in the constructor and
        ''' read on every evaluation of RCode for its name and property text.
        ''' </summary>
        Public m_geom As stat_geom
        ''' <summary>
        ''' Names of the variables this stat computes, in ggplot2's dot-dot notation. The
        ''' constructor fills the list once, and nothing else in the class changes it.
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)

        Public Sub New()

            ' The geom starts as "point". x and y are flagged as applied, while ymin, ymax and z
            ' are not.
            m_geom = New stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..labels..")
        End Sub
        ''' <summary>
        ''' Builds the call in a fixed order: data, aes(), the geom's non-aesthetic text, geom=,
        ''' position, keep.fraction, keep.sparse, keep.number, na.rm, show.legend, inherit.aes.
        ''' Every piece is written with a trailing ", ", and only the last one is trimmed at the
        ''' end.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim s As String = ""
                s = s & "ggpmisc::stat_dens2d_filter("
                ' Data is tested rather than DataFinal, so an empty Data skips the argument even
                ' when DataFilter is set.
                If Not Data = "" Then s = s & "data=" & DataFinal & ", "

                ' The aes() block is written only when at least one of x, y or the geom's
                ' aesthetic text is non-empty. Otherwise no aes() appears, and with
                ' inherit.aes=TRUE the layer takes the plot's mappings.
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aes As String = "aes("
                    If x <> "" Then aes = aes & "x=" & x & ", "
                    If y <> "" Then aes = aes & "y=" & y & ", "

                    ' The geom's aesthetic text is appended without any separator handling here.
                    ' If it ends in ", ", the trim below removes that comma as well.
                    If m_geom.GetAESProperties <> "" Then aes = aes & m_geom.GetAESProperties

                    ' Removes the comma after the last mapping. With x "wt" and y "mpg", the text
                    ' "aes(x=wt, y=mpg, " becomes "aes(x=wt, y=mpg" and is then closed as
                    ' "aes(x=wt, y=mpg), ".
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)

                    aes = aes & "), "
                    s = s & aes
                End If

                ' Non-aesthetic geom text is placed directly before geom=, with no separator added
                ' here.
                If m_geom.GetNonAESProperties <> "" Then s = s & m_geom.GetNonAESProperties
                ' The doubled quotes are VB escapes, so the geom name appears inside R double
                ' quotes. geom= is written on every call.
                s = s & "geom=""" & m_geom.Name & """, "

                ' The position text is concatenated without a separator, so whatever it returns
                ' sits directly in front of keep.fraction.
                s = s & position.RCode

                If Not keep_fraction = "" Then s = s & "keep.fraction=" & keep_fraction & ", "

                ' The two tests are separate, and exactly one of them matches for a Boolean.
                If keep_sparse = True Then s = s & "keep.sparse=TRUE, "
                If keep_sparse = False Then s = s & "keep.sparse=FALSE, "

                If Not keep_number = "" Then s = s & "keep.number=" & keep_number & ", "

                If na_rm = True Then s = s & "na.rm=TRUE, "
                If na_rm = False Then s = s & "na.rm=FALSE, "

                If Not show_legend = "" Then s = s & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then s = s & "inherit.aes=TRUE, "
                If inherit_aes = False Then s = s & "inherit.aes=FALSE, "

                ' The text always ends with ", " at this point because inherit.aes is written
                ' unconditionally, so this trim always applies. Example: with defaults, Data "df",
                ' x "x1", y "y1" and empty geom and position text, the call reads
                ' ggpmisc::stat_dens2d_filter(data=df, aes(x=x1, y=y1), geom="...",
                ' keep.fraction=0.1, keep.sparse=TRUE, keep.number=Inf, na.rm=FALSE,
                ' inherit.aes=TRUE).
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                ' The trailing " + " and CRLF let the strings of several layers be concatenated
                ' into one ggplot expression, one layer per line.
                s = s & ") + " & vbCrLf

                Return s
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Has the same settings, defaults and code generation as stat_dens2d_filter. Only Text,
    ''' ToolTip and the emitted function name ggpmisc::stat_dens2d_filter_g differ.
    ''' </summary>
    <Serializable()> Class stat_dens2d_filter_g
        ''' <summary>
        ''' Back reference to the owning plot. No member here reads it.
        ''' </summary>
        Public parent As Plot
        Public ReadOnly Property Text() As String
            Get
                Return "stat_dens2d_filter_g"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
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
                Return "Filter observations in high density regions. stat_dens2d_filter_g does the filtering by group instead of by panel."
            End Get
        End Property
        Private m_DataFilter As String = ""
        Public Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property
        Private m_Data As String = ""
        Public Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value0 As String)
                m_Data = value0
            End Set
        End Property
        ''' <summary>
        ''' Wraps Data in subset() only when a filter is set, joining a multi-line filter with
        ''' spaces in the same way as the ungrouped class.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    Return "subset(" & m_Data & ", " & (DataFilter.ToString.Replace(vbCrLf, " ")) & ")"
                End If
            End Get
        End Property
        Private m_x As String = ""
        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property
        Private m_y As String = ""
        Public Property y() As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property
        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' "0.1" is written unquoted as keep.fraction=0.1. An empty value drops the argument.
        ''' </summary>
        Private m_keep_fraction As String = "0.1"
        Public Property keep_fraction() As String
            Get
                Return m_keep_fraction
            End Get
            Set(ByVal value As String)
                m_keep_fraction = value
            End Set
        End Property
        ''' <summary>
        ''' R's Inf literal, emitted unquoted.
        ''' </summary>
        Private m_keep_number As String = "Inf"
        Public Property keep_number() As String
            Get
                Return m_keep_number
            End Get
            Set(ByVal value As String)
                m_keep_number = value
            End Set
        End Property
        Private m_keep_sparse As Boolean = True
        Public Property keep_sparse() As Boolean
            Get
                Return m_keep_sparse
            End Get
            Set(ByVal value As Boolean)
                m_keep_sparse = value
            End Set
        End Property
        Public m_geom As stat_geom
        Public ComputedVariables As List(Of String) = New List(Of String)

        Public Sub New()

            ' Starts with the same "point" geom and x/y flags as the ungrouped filter.
            m_geom = New stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..labels..")
        End Sub
        Public ReadOnly Property RCode() As String
            Get
                Dim s As String = ""
                ' This is the only generated text that differs from stat_dens2d_filter.RCode.
                ' Every argument after the function name follows the same order and rules.
                s = s & "ggpmisc::stat_dens2d_filter_g("
                If Not Data = "" Then s = s & "data=" & DataFinal & ", "

                ' aes() is emitted only when x, y or the geom's aesthetic text supplies something
                ' to map.
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aes As String = "aes("
                    If x <> "" Then aes = aes & "x=" & x & ", "
                    If y <> "" Then aes = aes & "y=" & y & ", "

                    If m_geom.GetAESProperties <> "" Then aes = aes & m_geom.GetAESProperties

                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)

                    aes = aes & "), "
                    s = s & aes
                End If

                If m_geom.GetNonAESProperties <> "" Then s = s & m_geom.GetNonAESProperties
                s = s & "geom=""" & m_geom.Name & """, "

                s = s & position.RCode

                ' Argument order here is keep.fraction, keep.sparse, keep.number, matching the
                ' ungrouped class.
                If Not keep_fraction = "" Then s = s & "keep.fraction=" & keep_fraction & ", "

                If keep_sparse = True Then s = s & "keep.sparse=TRUE, "
                If keep_sparse = False Then s = s & "keep.sparse=FALSE, "

                If Not keep_number = "" Then s = s & "keep.number=" & keep_number & ", "

                If na_rm = True Then s = s & "na.rm=TRUE, "
                If na_rm = False Then s = s & "na.rm=FALSE, "

                If Not show_legend = "" Then s = s & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then s = s & "inherit.aes=TRUE, "
                If inherit_aes = False Then s = s & "inherit.aes=FALSE, "

                ' Always trims, because the preceding inherit.aes argument always leaves a
                ' trailing ", ".
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s = s & ") + " & vbCrLf

                Return s
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Builds a ggpmisc::stat_fit_deviations layer. Compared with the density filters, it drops the
    ''' keep.* settings, adds method and formula, and starts with a "segment" geom.
    ''' </summary>
    <Serializable()> Class stat_fit_deviations
        Public parent As Plot
        Public ReadOnly Property Text() As String
            Get
                Return "stat_fit_deviations"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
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
                Return "Plot residuals from fit as segments."
            End Get
        End Property
        Private m_DataFilter As String = ""
        Public Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property
        Private m_Data As String = ""
        Public Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value0 As String)
                m_Data = value0
            End Set
        End Property
        Public ReadOnly Property DataFinal() As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' Same subset() wrapping as the other classes: "df" with filter "g == 1" gives
                    ' "subset(df, g == 1)".
                    Return "subset(" & m_Data & ", " & (DataFilter.ToString.Replace(vbCrLf, " ")) & ")"
                End If
            End Get
        End Property
        Private m_x As String = ""
        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property
        Private m_y As String = ""
        Public Property y() As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property
        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' The default is the VB literal for "lm" including R's quotes, so the output reads
        ''' method="lm". Text without quotes would reach R as an unquoted name.
        ''' </summary>
        Private m_method As String = """lm"""
        Public Property method() As String
            Get
                Return m_method
            End Get
            Set(ByVal value As String)
                m_method = value
            End Set
        End Property
        ''' <summary>
        ''' Empty by default, so no formula= is written. Any text is pasted unquoted, for example y
        ''' ~ poly(x, 2).
        ''' </summary>
        Private m_formula As String = ""
        Public Property formula() As String
            Get
                Return m_formula
            End Get
            Set(ByVal value As String)
                m_formula = value
            End Set
        End Property
        Public m_geom As stat_geom
        Public ComputedVariables As List(Of String) = New List(Of String)

        Public Sub New()

            ' The geom starts as "segment", with x and y flagged as applied and ymin, ymax and z
            ' not.
            m_geom = New stat_geom("segment")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ' Four computed names are listed: the observed ..x.. and ..y.. and the fitted
            ' ..x.fitted.. and ..y.fitted...
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..x.fitted..")
            ComputedVariables.Add("..y.fitted..")
        End Sub
        Public ReadOnly Property RCode() As String
            Get
                Dim s As String = ""
                s = s & "ggpmisc::stat_fit_deviations("
                If Not Data = "" Then s = s & "data=" & DataFinal & ", "

                ' Same aes() rule as the density filters: it is written only when x, y or the
                ' geom's aesthetic text is non-empty.
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aes As String = "aes("
                    If x <> "" Then aes = aes & "x=" & x & ", "
                    If y <> "" Then aes = aes & "y=" & y & ", "

                    If m_geom.GetAESProperties <> "" Then aes = aes & m_geom.GetAESProperties

                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)

                    aes = aes & "), "
                    s = s & aes
                End If

                If m_geom.GetNonAESProperties <> "" Then s = s & m_geom.GetNonAESProperties
                s = s & "geom=""" & m_geom.Name & """, "

                s = s & position.RCode
                ' method and formula come after position and before na.rm. Each is left out only
                ' when its text is empty. With the defaults this yields method="lm" and no
                ' formula.
                If Not method = "" Then s = s & "method=" & method & ", "
                If Not formula = "" Then s = s & "formula=" & formula & ", "

                If na_rm = True Then s = s & "na.rm=TRUE, "
                If na_rm = False Then s = s & "na.rm=FALSE, "

                If Not show_legend = "" Then s = s & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then s = s & "inherit.aes=TRUE, "
                If inherit_aes = False Then s = s & "inherit.aes=FALSE, "

                ' Unconditional trim of the comma left by inherit.aes. The closing ") + " plus
                ' CRLF keeps the layer chainable.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s = s & ") + " & vbCrLf

                Return s
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Builds a qqplotr::stat_pp_band layer. It maps a single sample aesthetic instead of x and y,
    ''' and adds distribution, band and bootstrap settings.
    ''' </summary>
    <Serializable()> Class stat_pp_band
        Public parent As Plot
        Public ReadOnly Property Text() As String
            Get
                Return "stat_pp_band"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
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
                Return "Probability-probability confidence bands"
            End Get
        End Property
        Private m_DataFilter As String = ""
        Public Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property
        Private m_Data As String = ""
        Public Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value0 As String)
                m_Data = value0
            End Set
        End Property
        Public ReadOnly Property DataFinal() As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' Same subset() wrapping of Data by DataFilter, with CRLF replaced by spaces.
                    Return "subset(" & m_Data & ", " & (DataFilter.ToString.Replace(vbCrLf, " ")) & ")"
                End If
            End Get
        End Property
        ''' <summary>
        ''' Column mapped to the sample aesthetic. This is the only mapping the class writes itself.
        ''' </summary>
        Private m_sample As String = ""
        Public Property sample() As String
            Get
                Return m_sample
            End Get
            Set(ByVal value As String)
                m_sample = value
            End Set
        End Property
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property
        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Holds R text that includes the quotes, so the default emits distribution="norm".
        ''' </summary>
        Private m_distribution As String = """norm"""
        Public Property distribution() As String
            Get
                Return m_distribution
            End Get
            Set(ByVal value As String)
                m_distribution = value
            End Set
        End Property
        ''' <summary>
        ''' "list()" is an empty R list, emitted as dparams=list(). An empty string omits the
        ''' argument.
        ''' </summary>
        Private m_dparams As String = "list()"
        Public Property dparams() As String
            Get
                Return m_dparams
            End Get
            Set(ByVal value As String)
                m_dparams = value
            End Set
        End Property
        ''' <summary>
        ''' Quoted R string as with distribution, so the default gives bandType="bs".
        ''' </summary>
        Private m_bandType As String = """bs"""
        Public Property bandType() As String
            Get
                Return m_bandType
            End Get
            Set(ByVal value As String)
                m_bandType = value
            End Set
        End Property
        ''' <summary>
        ''' Written unquoted as a number, so the default emits B=1000.
        ''' </summary>
        Private m_B As String = "1000"
        Public Property B() As String
            Get
                Return m_B
            End Get
            Set(ByVal value As String)
                m_B = value
            End Set
        End Property
        ''' <summary>
        ''' Unquoted numeric text. The default emits conf=0.95.
        ''' </summary>
        Private m_conf As String = "0.95"
        Public Property conf() As String
            Get
                Return m_conf
            End Get
            Set(ByVal value As String)
                m_conf = value
            End Set
        End Property
        ''' <summary>
        ''' Always written, as detrend=TRUE or detrend=FALSE.
        ''' </summary>
        Private m_detrend As Boolean = False
        Public Property detrend() As Boolean
            Get
                Return m_detrend
            End Get
            Set(ByVal value As Boolean)
                m_detrend = value
            End Set
        End Property
        Public m_geom As stat_geom
        Public ComputedVariables As List(Of String) = New List(Of String)

        Public Sub New()

            ' The geom starts as "ribbon" with all five applied flags off, since this class maps
            ' only sample.
            m_geom = New stat_geom("ribbon")
            m_geom.is_X_Applied = False
            m_geom.is_Y_Applied = False
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ' The computed names here are ..x.., ..lower.. and ..upper...
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..lower..")
            ComputedVariables.Add("..upper..")
        End Sub
        Public ReadOnly Property RCode() As String
            Get
                Dim s As String = ""
                s = s & "qqplotr::stat_pp_band("
                If Not Data = "" Then s = s & "data=" & DataFinal & ", "

                ' Only sample and the geom's aesthetic text decide whether aes() is written. With
                ' sample "v" and no geom mapping, the text is "aes(sample=v), ".
                If sample <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aes As String = "aes("
                    If sample <> "" Then aes = aes & "sample=" & sample & ", "

                    If m_geom.GetAESProperties <> "" Then aes = aes & m_geom.GetAESProperties

                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)

                    aes = aes & "), "
                    s = s & aes
                End If

                If m_geom.GetNonAESProperties <> "" Then s = s & m_geom.GetNonAESProperties
                s = s & "geom=""" & m_geom.Name & """, "

                s = s & position.RCode
                ' These settings follow position in a fixed order. The defaults give
                ' distribution="norm", dparams=list(), bandType="bs", B=1000, conf=0.95,
                ' detrend=FALSE, na.rm=FALSE, inherit.aes=TRUE.
                If Not distribution = "" Then s = s & "distribution=" & distribution & ", "
                If Not dparams = "" Then s = s & "dparams=" & dparams & ", "
                If Not bandType = "" Then s = s & "bandType=" & bandType & ", "
                If Not B = "" Then s = s & "B=" & B & ", "
                If Not conf = "" Then s = s & "conf=" & conf & ", "

                If detrend = True Then s = s & "detrend=TRUE, "
                If detrend = False Then s = s & "detrend=FALSE, "

                If na_rm = True Then s = s & "na.rm=TRUE, "
                If na_rm = False Then s = s & "na.rm=FALSE, "

                If Not show_legend = "" Then s = s & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then s = s & "inherit.aes=TRUE, "
                If inherit_aes = False Then s = s & "inherit.aes=FALSE, "

                ' The text always ends with ", " here because inherit.aes is always written, so
                ' the trim always removes that comma.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s = s & ") + " & vbCrLf

                Return s
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Builds a qqplotr::stat_pp_line layer. Like stat_pp_band it maps sample, but its only extra
    ''' settings are ab and detrend, and its geom starts as "path".
    ''' </summary>
    <Serializable()> Class stat_pp_line
        Public parent As Plot
        Public ReadOnly Property Text() As String
            Get
                Return "stat_pp_line"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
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
                Return "Probability-probability lines"
            End Get
        End Property
        Private m_DataFilter As String = ""
        Public Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property
        Private m_Data As String = ""
        Public Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value0 As String)
                m_Data = value0
            End Set
        End Property
        Public ReadOnly Property DataFinal() As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' Data is wrapped in subset() only when a filter is present.
                    Return "subset(" & m_Data & ", " & (DataFilter.ToString.Replace(vbCrLf, " ")) & ")"
                End If
            End Get
        End Property
        ''' <summary>
        ''' Mapped to the sample aesthetic and pasted unquoted.
        ''' </summary>
        Private m_sample As String = ""
        Public Property sample() As String
            Get
                Return m_sample
            End Get
            Set(ByVal value As String)
                m_sample = value
            End Set
        End Property
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property
        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Private m_show_legend As String = ""
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property
        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' R vector text for ab, pasted unquoted, so the default yields ab=c(0, 1). An empty string
        ''' drops the argument.
        ''' </summary>
        Private m_ab As String = "c(0, 1)"
        Public Property ab() As String
            Get
                Return m_ab
            End Get
            Set(ByVal value As String)
                m_ab = value
            End Set
        End Property
        ''' <summary>
        ''' Always emitted, as TRUE or FALSE, after ab.
        ''' </summary>
        Private m_detrend As Boolean = False
        Public Property detrend() As Boolean
            Get
                Return m_detrend
            End Get
            Set(ByVal value As Boolean)
                m_detrend = value
            End Set
        End Property
        Public m_geom As stat_geom
        Public ComputedVariables As List(Of String) = New List(Of String)

        Public Sub New()

            ' The geom starts as "path" with every applied flag off.
            m_geom = New stat_geom("path")
            m_geom.is_X_Applied = False
            m_geom.is_Y_Applied = False
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            ' Only two computed names are listed here, ..xline.. and ..yline...
            ComputedVariables.Add("..xline..")
            ComputedVariables.Add("..yline..")
        End Sub
        Public ReadOnly Property RCode() As String
            Get
                Dim s As String = ""
                s = s & "qqplotr::stat_pp_line("
                If Not Data = "" Then s = s & "data=" & DataFinal & ", "

                ' aes() is written when sample or the geom's aesthetic text is non-empty, and its
                ' trailing comma is trimmed before it is closed.
                If sample <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aes As String = "aes("
                    If sample <> "" Then aes = aes & "sample=" & sample & ", "

                    If m_geom.GetAESProperties <> "" Then aes = aes & m_geom.GetAESProperties

                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)

                    aes = aes & "), "
                    s = s & aes
                End If

                If m_geom.GetNonAESProperties <> "" Then s = s & m_geom.GetNonAESProperties
                s = s & "geom=""" & m_geom.Name & """, "

                s = s & position.RCode
                ' ab comes after position and before detrend, na.rm, show.legend and inherit.aes,
                ' in that order.
                If Not ab = "" Then s = s & "ab=" & ab & ", "

                If detrend = True Then s = s & "detrend=TRUE, "
                If detrend = False Then s = s & "detrend=FALSE, "

                If na_rm = True Then s = s & "na.rm=TRUE, "
                If na_rm = False Then s = s & "na.rm=FALSE, "

                If Not show_legend = "" Then s = s & "show.legend=" & show_legend & ", "

                If inherit_aes = True Then s = s & "inherit.aes=TRUE, "
                If inherit_aes = False Then s = s & "inherit.aes=FALSE, "

                ' Trims the comma after inherit.aes and closes the call with " + " and CRLF,
                ' matching the other layers.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s = s & ") + " & vbCrLf

                Return s
            End Get
        End Property
    End Class

    <Serializable()> Partial Class stat_pp_point
        ''' <summary>
        ''' Settings for a qqplotr stat_pp_point layer. It exposes the same parent, label, icon,
        ''' enable flag, Data, DataFilter and sample members as the other probability-probability
        ''' classes.
        ''' </summary>
        Public parent As Plot
        Public ReadOnly Property Text() As String
            Get
                Return "stat_pp_point"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property
        ''' <summary>
        ''' Only stores the flag. Nothing in this class reads it.
        ''' </summary>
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
                Return "Probability-probability points"
            End Get
        End Property
        Public Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property
        Public Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value0 As String)
                m_Data = value0
            End Set
        End Property
        ''' <summary>
        ''' Returns Data alone when DataFilter is empty. Otherwise it returns subset(Data, filter)
        ''' with CRLF pairs turned into spaces, as in the other classes.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    Return "subset(" & m_Data & ", " & (DataFilter.ToString.Replace(vbCrLf, " ")) & ")"
                End If
            End Get
        End Property
        ''' <summary>
        ''' Column mapped to the sample aesthetic, held as unquoted R text.
        ''' </summary>
        Public Property sample() As String
            Get
                Return m_sample
            End Get
            Set(ByVal value As String)
                m_sample = value
            End Set
        End Property
        ''' <summary>
        ''' Public geom settings object for this layer, declared the same way as m_geom in the other
        ''' classes.
        ''' </summary>
        Public m_geom As stat_geom
    End Class

End Class
