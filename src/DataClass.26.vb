' Builds R source text for ggplot2 layers from two time-series packages: ggTimeSeries steamgraph
' and waterfall layers, and ggpmisc layers for peaks, valleys and polynomial-equation labels. Each
' nested class keeps its settings as strings already written in R syntax, plus a stat_geom that
' supplies the geom name and any extra aesthetic and fixed arguments. Its read-only RCode property
' joins all of these into one call. Data and DataFilter are combined through DataFinal into an
' optional subset() call, and x, y and the geom's aesthetics go into an aes() block. Booleans are
' always written, while empty strings are left out so that R's defaults apply, and every RCode
' result ends in ") + " and a line break so further ggplot2 terms can follow.
Imports System.Windows
Imports System.ComponentModel
Imports System.Windows.Controls
Imports FastColoredTextBoxNS
Imports System.Math


Partial Public Class DataClass

#Region "Layers"

    ''' <summary>Function to plot timeseries directly as a steamgraph.</summary>
    ''' <remarks>Layer for the stat_steamgraph function </remarks>
    Partial Public Class stat_steamgraph

        ''' <summary>
        ''' Produces the ggTimeSeries::stat_steamgraph call in a fixed argument order: data,
        ''' mapping, the geom's fixed values, geom, position, na.rm, show.legend and inherit.aes.
        ''' Each value is pasted in as it is stored, so string settings must already be valid R,
        ''' with their own quotes where a string literal is wanted.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                ' tmp collects every argument followed by ", ". The separator left after the last
                ' argument is trimmed just before the closing parenthesis, so no step has to know
                ' whether it is the last one.
                Dim tmp As String = ""

                'Open the layer function
                tmp = tmp & "ggTimeSeries::" & "stat_steamgraph(" 'OK

                'data	
                If Data <> "" Then
                    ' data is passed by name while the aes() block that follows is passed without
                    ' one, so R matches the mapping to the first unnamed parameter of the stat.
                    ' DataFilter only has an effect through DataFinal here; with Data empty, the
                    ' whole data argument, filter included, is left out.
                    tmp = tmp & "data=" & DataFinal & ", " 'OK
                End If

                'mapping	
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim eg_aes = "aes("
                    If x <> "" Then
                        eg_aes = eg_aes & "x=" & x & ", "
                    End If
                    If y <> "" Then
                        eg_aes = eg_aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        eg_aes = eg_aes & m_geom.GetAESProperties()
                    End If
                    ' Example: x="date", y="" and no geom aesthetics give "aes(x=date, ", which is
                    ' trimmed to "aes(x=date" and closed as "aes(x=date), ". The same trim also
                    ' removes a separator that the geom's aesthetic text may end with.
                    If eg_aes.EndsWith(", ") Then eg_aes = eg_aes.Substring(0, eg_aes.Length - 2)
                    eg_aes = eg_aes & "), "
                    tmp = tmp & eg_aes
                End If

                'non-aesthetics (fixed) values
                If m_geom.GetNonAESProperties <> "" Then
                    ' The fixed-value text is appended without any separator being added here, so
                    ' stat_geom must end it with its own ", ". Otherwise it would run straight
                    ' into the "geom=" argument that follows.
                    tmp = tmp & m_geom.GetNonAESProperties
                End If

                'Add default stat 
                tmp = tmp & "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Add position
                tmp = tmp & position.RCode

                'na.rm	

                If na_rm Then
                    ' na.rm is always written out as TRUE or FALSE and is never left to the R
                    ' default.
                    tmp = tmp & "na.rm=TRUE, " 'OK
                Else
                    tmp = tmp & "na.rm=FALSE, " 'OK
                End If

                'show.legend	
                If show_legend <> "" Then
                    ' show_legend is pasted in raw, for example NA, TRUE or FALSE; an empty string
                    ' leaves the argument out.
                    tmp = tmp & "show.legend=" & show_legend & ", " 'OK
                End If

                'inherit.aes	
                If inherit_aes Then
                    ' inherit.aes is always written, and always with a trailing ", ", so the trim
                    ' that follows always removes exactly that separator.
                    tmp = tmp & "inherit.aes=TRUE, " 'OK
                Else
                    tmp = tmp & "inherit.aes=FALSE, " 'OK
                End If


                'Remove extra commas and spaces if applicable
                If tmp.EndsWith(", ") Then tmp = tmp.Substring(0, tmp.Length - 2)
                ' Example result with Data="df", x="date", y="value", an empty geom text and the
                ' position text ending in ", ": ggTimeSeries::stat_steamgraph(data=df, aes(x=date,
                ' y=value), geom="…", <position>, na.rm=FALSE, inherit.aes=TRUE) + followed by a
                ' newline. The trailing plus lets the caller add the next layer or theme term
                ' directly after it.
                tmp = tmp & ") + " & vbNewLine


                Return tmp
            End Get

        End Property
    End Class

    ''' <summary>Function to plot timeseries directly as a waterfall plot.</summary>
    ''' <remarks>Layer for the stat_waterfall function </remarks>
    <Serializable()> _
    Public Class stat_waterfall
        ''' <summary>
        ''' Reference to the owning plot; RCode does not read it.
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        ''' <summary>
        ''' Starts as an identity position. Its RCode text is appended after the geom argument
        ''' without a separator being added, so that text must end in its own ", ".
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Kept as R text; the empty default leaves bandwidth out of the call.
        ''' </summary>
        Private m_bandwidth As String = ""
        ''' <summary>
        ''' Created in the constructor and public so that other code can set the geom's aesthetic
        ''' and fixed properties. RCode reads only its Name, GetAESProperties and
        ''' GetNonAESProperties.
        ''' </summary>
        Public m_geom As stat_geom

        'Layer specific settings
        Public ComputedVariables As New List(Of String)

        ''' <summary>
        ''' Fixed layer name, matching the R function that RCode writes.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_waterfall"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                ' This is a WPF pack-style resource path. It resolves only if the image is part of
                ' the Norvetix assembly's resources.
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' Stored flag only. RCode still produces the full call when it is False, so leaving out
        ''' disabled layers is up to whoever gathers the code.
        ''' </summary>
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
                ' User-facing description text; it has no effect on the generated R.
                Return "Plot a time series as a waterfall plot"
            End Get
        End Property

        ''' <summary>
        ''' Raw R condition used as the second argument of subset(); it has no effect unless Data is
        ''' also set.
        ''' </summary>
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Example: Data="df" with an empty filter returns "df". With DataFilter="value &gt; 0" it
        ''' returns "subset(df, value &gt; 0)", so the filtering happens in R when the plot is
        ''' built.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' Only vbNewLine (CR+LF) pairs are replaced, with one space each, so a filter
                    ' typed over several lines becomes a single line inside the call. A lone LF
                    ' stays as it is.
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Column name or R expression for the x aesthetic, inserted unquoted into aes().
        ''' </summary>
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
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

        Public Property bandwidth As String
            Get
                Return m_bandwidth
            End Get
            Set(value As String)
                m_bandwidth = value
            End Set
        End Property

        ''' <summary>Class constructor</summary>
        Public Sub New()
            ' The waterfall layer is drawn with a "rect" geom. Only the x and y flags are switched
            ' on; ymin, ymax and z are switched off. RCode writes the geom's Name as the geom
            ' argument.
            Me.m_geom = New stat_geom("rect")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            'Default computes variable
            ComputedVariables.Add("..xmin..")
            ' These ggplot2 dotted names stand for values the stat computes for each bar: both x
            ' edges, both y edges and the fill. They are kept in the form used inside aes(), for
            ' example fill=..fill...
            ComputedVariables.Add("..xmax..")
            ComputedVariables.Add("..ymin..")
            ComputedVariables.Add("..ymax..")
            ComputedVariables.Add("..fill..")
        End Sub

        ''' <summary>
        ''' Builds the ggTimeSeries::stat_waterfall call in the same order as the steamgraph layer,
        ''' with bandwidth added after position. It has the same trailing-separator handling and the
        ''' same ") + " ending.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp As String = ""

                'Open the layer function
                tmp = tmp & "ggTimeSeries::" & "stat_waterfall(" 'OK

                'data	
                If Data <> "" Then
                    ' Named data argument; DataFinal turns a filter into a subset() call.
                    tmp = tmp & "data=" & DataFinal & ", " 'OK
                End If

                'mapping	
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim eg_aes = "aes("
                    If x <> "" Then
                        eg_aes = eg_aes & "x=" & x & ", "
                    End If
                    If y <> "" Then
                        eg_aes = eg_aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        eg_aes = eg_aes & m_geom.GetAESProperties()
                    End If
                    ' Example: x="" and y="amount" with no geom aesthetics give "aes(y=amount, ",
                    ' which becomes "aes(y=amount), " before it is appended.
                    If eg_aes.EndsWith(", ") Then eg_aes = eg_aes.Substring(0, eg_aes.Length - 2)
                    eg_aes = eg_aes & "), "
                    tmp = tmp & eg_aes
                End If

                'non-aesthetics (fixed) values
                If m_geom.GetNonAESProperties <> "" Then
                    ' Appended verbatim, so a trailing ", " must come from stat_geom.
                    tmp = tmp & m_geom.GetNonAESProperties
                End If

                'Add default stat 
                tmp = tmp & "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Add position
                tmp = tmp & position.RCode

                'bandwidth
                If bandwidth <> "" Then
                    ' bandwidth is pasted in unquoted, so a numeric text such as 2 becomes
                    ' bandwidth=2. An empty value omits the argument.
                    tmp = tmp & "bandwidth=" & bandwidth & ", " 'OK
                End If

                'na.rm	

                If na_rm Then
                    ' Always present as TRUE or FALSE.
                    tmp = tmp & "na.rm=TRUE, " 'OK
                Else
                    tmp = tmp & "na.rm=FALSE, " 'OK
                End If

                'show.legend	
                If show_legend <> "" Then
                    ' Written only when it is non-empty and taken as raw R text.
                    tmp = tmp & "show.legend=" & show_legend & ", " 'OK
                End If

                'inherit.aes	
                If inherit_aes Then
                    tmp = tmp & "inherit.aes=TRUE, " 'OK
                Else
                    tmp = tmp & "inherit.aes=FALSE, " 'OK
                End If


                'Remove extra commas and spaces if applicable
                If tmp.EndsWith(", ") Then tmp = tmp.Substring(0, tmp.Length - 2)
                ' The earlier inherit.aes step always leaves ", " at the end, so the trim always
                ' fires before the call is closed.
                tmp = tmp & ") + " & vbNewLine


                Return tmp
            End Get

        End Property
    End Class


    ''' <summary>Function to label peaks on timeseries.</summary>
    ''' <remarks>Layer for the stat_peaks function </remarks>
    <Serializable()> _
    Public Class stat_peaks
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' The defaults are R literals stored as text: span "5" and ignore_threshold "0" are
        ''' written unquoted as numbers.
        ''' </summary>
        Private m_span As String = "5"
        Private m_ignore_threshold As String = "0"
        ''' <summary>
        ''' Written as strict=TRUE or strict=FALSE in every call.
        ''' </summary>
        Private m_strict As Boolean = False
        ''' <summary>
        ''' Stored with its own double quotes, so the default reaches R as the string literal
        ''' "%.4g".
        ''' </summary>
        Private m_label_fmt As String = Chr(34) & "%.4g" & Chr(34)
        ''' <summary>
        ''' Left empty by default, so x.label.fmt is omitted unless it is set.
        ''' </summary>
        Private m_x_label_fmt As String = ""
        ''' <summary>
        ''' Stored without quotes, so R reads label.fmt as an expression rather than as a string
        ''' literal.
        ''' </summary>
        Private m_y_label_fmt As String = "label.fmt"
        ''' <summary>
        ''' Set to a point geom in the constructor; RCode draws its geom name and extra arguments
        ''' from it.
        ''' </summary>
        Public m_geom As stat_geom

        'Layer specific settings
        Public ComputedVariables As New List(Of String)

        ''' <summary>
        ''' Fixed layer name, the same as the ggpmisc function written by RCode.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_peaks"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' Not consulted by RCode; a disabled layer still returns its full call text.
        ''' </summary>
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
                Return "Find And Label Local Maxima (Peaks)"
            End Get
        End Property

        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as the other layers: no filter returns Data unchanged, and otherwise the
        ''' result is "subset(&lt;Data&gt;, &lt;filter&gt;)" with CR+LF pairs turned into spaces.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Replacing the position also replaces the text that RCode appends after the geom
        ''' argument.
        ''' </summary>
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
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

        Public Property span As String
            Get
                Return m_span
            End Get
            Set(value As String)
                m_span = value
            End Set
        End Property

        Public Property ignore_threshold As String
            Get
                Return m_ignore_threshold
            End Get
            Set(value As String)
                m_ignore_threshold = value
            End Set
        End Property

        Public Property strict As Boolean
            Get
                Return m_strict
            End Get
            Set(value As Boolean)
                m_strict = value
            End Set
        End Property

        Public Property label_fmt As String
            Get
                Return m_label_fmt
            End Get
            Set(value As String)
                m_label_fmt = value
            End Set
        End Property

        Public Property x_label_fmt As String
            Get
                Return m_x_label_fmt
            End Get
            Set(value As String)
                m_x_label_fmt = value
            End Set
        End Property

        Public Property y_label_fmt As String
            Get
                Return m_y_label_fmt
            End Get
            Set(value As String)
                m_y_label_fmt = value
            End Set
        End Property

        ''' <summary>Class constructor</summary>
        Public Sub New()
            ' The peaks layer uses a "point" geom with x and y applied, and with ymin, ymax and z
            ' not applied.
            Me.m_geom = New stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            'Default computes variable
            ComputedVariables.Add("..x..")
            ' Along with the x and y of each peak, the stat provides the formatted x and y label
            ' texts under these dotted names.
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..x.label..")
            ComputedVariables.Add("..y.label..")
        End Sub

        ''' <summary>
        ''' Writes the ggpmisc::stat_peaks call. After position come span, ignore_threshold, strict,
        ''' label.fmt, x.label.fmt and y.label.fmt, then the shared na.rm, show.legend and
        ''' inherit.aes arguments.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp As String = ""

                'Open the layer function
                tmp = tmp & "ggpmisc::" & "stat_peaks(" 'OK

                'data	
                If Data <> "" Then
                    ' data is named so that the unnamed aes() block can bind positionally.
                    tmp = tmp & "data=" & DataFinal & ", " 'OK
                End If

                'mapping	
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim eg_aes = "aes("
                    If x <> "" Then
                        eg_aes = eg_aes & "x=" & x & ", "
                    End If
                    If y <> "" Then
                        eg_aes = eg_aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        eg_aes = eg_aes & m_geom.GetAESProperties()
                    End If
                    ' This removes the last separator inside aes() only; the separator after the
                    ' closing parenthesis is added on the next line.
                    If eg_aes.EndsWith(", ") Then eg_aes = eg_aes.Substring(0, eg_aes.Length - 2)
                    eg_aes = eg_aes & "), "
                    tmp = tmp & eg_aes
                End If

                'non-aesthetics (fixed) values
                If m_geom.GetNonAESProperties <> "" Then
                    tmp = tmp & m_geom.GetNonAESProperties
                End If

                'Add default stat 
                tmp = tmp & "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Add position
                tmp = tmp & position.RCode


                'Span
                If span <> "" Then
                    ' Example: span="7" writes "span=7, ". Clearing the property to "" drops the
                    ' argument, so R's own default is used instead of the value 5 set here.
                    tmp = tmp & "span=" & span & ", " 'OK
                End If

                'Ignore_threhold
                If ignore_threshold <> "" Then
                    ' Pasted in unquoted; the default "0" is written as ignore_threshold=0.
                    tmp = tmp & "ignore_threshold=" & ignore_threshold & ", " 'OK
                End If

                'Strict
                If strict Then
                    ' Unlike the string settings, strict is never left out.
                    tmp = tmp & "strict=TRUE, " 'OK
                Else
                    tmp = tmp & "strict=FALSE, " 'OK
                End If

                'lable.fmt
                If label_fmt <> "" Then
                    ' With the default, this writes label.fmt="%.4g", because the quotes are part
                    ' of the stored value.
                    tmp = tmp & "label.fmt=" & label_fmt & ", " 'OK
                End If

                'x.label.fmt
                If x_label_fmt <> "" Then
                    ' Any value must already be a valid R expression or quoted string; it is
                    ' inserted without change.
                    tmp = tmp & "x.label.fmt=" & x_label_fmt & ", " 'OK
                End If

                'y.label.fmt
                If y_label_fmt <> "" Then
                    ' The default writes y.label.fmt=label.fmt, passing the label.fmt argument's
                    ' name as an unquoted R expression.
                    tmp = tmp & "y.label.fmt=" & y_label_fmt & ", " 'OK
                End If


                'na.rm	

                If na_rm Then
                    tmp = tmp & "na.rm=TRUE, " 'OK
                Else
                    tmp = tmp & "na.rm=FALSE, " 'OK
                End If

                'show.legend	
                If show_legend <> "" Then
                    tmp = tmp & "show.legend=" & show_legend & ", " 'OK
                End If

                'inherit.aes	
                If inherit_aes Then
                    tmp = tmp & "inherit.aes=TRUE, " 'OK
                Else
                    tmp = tmp & "inherit.aes=FALSE, " 'OK
                End If


                'Remove extra commas and spaces if applicable
                If tmp.EndsWith(", ") Then tmp = tmp.Substring(0, tmp.Length - 2)
                ' The always-present inherit.aes separator is trimmed, the call is closed and " +
                ' " and a newline are added for chaining.
                tmp = tmp & ") + " & vbNewLine


                Return tmp
            End Get

        End Property
    End Class

    ''' <summary>Function to label valleys on timeseries.</summary>
    ''' <remarks>Layer for the stat_valleys function </remarks>
    <Serializable()> _
    Public Class stat_valleys
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Same defaults as the peaks layer: "5" and "0" as unquoted R numbers.
        ''' </summary>
        Private m_span As String = "5"
        Private m_ignore_threshold As String = "0"
        Private m_strict As Boolean = False
        ''' <summary>
        ''' The quotes are stored with the value so that R receives a string literal.
        ''' </summary>
        Private m_label_fmt As String = Chr(34) & "%.4g" & Chr(34)
        Private m_x_label_fmt As String = ""
        ''' <summary>
        ''' Unquoted on purpose in the stored text, so R evaluates it as the expression label.fmt.
        ''' </summary>
        Private m_y_label_fmt As String = "label.fmt"
        Public m_geom As stat_geom

        'Layer specific settings
        Public ComputedVariables As New List(Of String)

        Public ReadOnly Property Text As String
            Get
                Return "stat_valleys"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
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
                ' Tooltip text only; it does not affect RCode.
                Return "Find And Label Local Minima (Valleys)"
            End Get
        End Property

        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' Example: Data="ts_df" and DataFilter="site == 'A'" give "subset(ts_df, site
                    ' == 'A')".
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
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

        Public Property span As String
            Get
                Return m_span
            End Get
            Set(value As String)
                m_span = value
            End Set
        End Property

        Public Property ignore_threshold As String
            Get
                Return m_ignore_threshold
            End Get
            Set(value As String)
                m_ignore_threshold = value
            End Set
        End Property

        Public Property strict As Boolean
            Get
                Return m_strict
            End Get
            Set(value As Boolean)
                m_strict = value
            End Set
        End Property

        Public Property label_fmt As String
            Get
                Return m_label_fmt
            End Get
            Set(value As String)
                m_label_fmt = value
            End Set
        End Property

        Public Property x_label_fmt As String
            Get
                Return m_x_label_fmt
            End Get
            Set(value As String)
                m_x_label_fmt = value
            End Set
        End Property

        Public Property y_label_fmt As String
            Get
                Return m_y_label_fmt
            End Get
            Set(value As String)
                m_y_label_fmt = value
            End Set
        End Property

        ''' <summary>Class constructor</summary>
        Public Sub New()
            ' Minima are marked with a "point" geom, set up the same way as for the peaks layer.
            Me.m_geom = New stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            'Default computes variable
            ComputedVariables.Add("..x..")
            ' Dotted names for the stat's computed positions and label strings, in the form usable
            ' inside aes().
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..x.label..")
            ComputedVariables.Add("..y.label..")
        End Sub

        ''' <summary>
        ''' Writes ggpmisc::stat_valleys with the same argument order and rules as stat_peaks; only
        ''' the function name differs.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp As String = ""

                'Open the layer function
                tmp = tmp & "ggpmisc::" & "stat_valleys(" 'OK

                'data	
                If Data <> "" Then
                    tmp = tmp & "data=" & DataFinal & ", " 'OK
                End If

                'mapping	
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim eg_aes = "aes("
                    If x <> "" Then
                        eg_aes = eg_aes & "x=" & x & ", "
                    End If
                    If y <> "" Then
                        eg_aes = eg_aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        eg_aes = eg_aes & m_geom.GetAESProperties()
                    End If
                    ' Example: x="t", y="v" and no geom aesthetics give "aes(t… — precisely
                    ' "aes(x=t, y=v, ", trimmed and closed to "aes(x=t, y=v), ".
                    If eg_aes.EndsWith(", ") Then eg_aes = eg_aes.Substring(0, eg_aes.Length - 2)
                    eg_aes = eg_aes & "), "
                    tmp = tmp & eg_aes
                End If

                'non-aesthetics (fixed) values
                If m_geom.GetNonAESProperties <> "" Then
                    tmp = tmp & m_geom.GetNonAESProperties
                End If

                'Add default stat 
                tmp = tmp & "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Add position
                tmp = tmp & position.RCode


                'Span
                If span <> "" Then
                    ' Omitted when it is empty; otherwise the value is pasted as written, for
                    ' example span=9.
                    tmp = tmp & "span=" & span & ", " 'OK
                End If

                'Ignore_threhold
                If ignore_threshold <> "" Then
                    tmp = tmp & "ignore_threshold=" & ignore_threshold & ", " 'OK
                End If

                'Strict
                If strict Then
                    tmp = tmp & "strict=TRUE, " 'OK
                Else
                    ' Always emitted, so strict=FALSE appears even when it is not changed.
                    tmp = tmp & "strict=FALSE, " 'OK
                End If

                'lable.fmt
                If label_fmt <> "" Then
                    tmp = tmp & "label.fmt=" & label_fmt & ", " 'OK
                End If

                'x.label.fmt
                If x_label_fmt <> "" Then
                    tmp = tmp & "x.label.fmt=" & x_label_fmt & ", " 'OK
                End If

                'y.label.fmt
                If y_label_fmt <> "" Then
                    ' Written as y.label.fmt=label.fmt with the default.
                    tmp = tmp & "y.label.fmt=" & y_label_fmt & ", " 'OK
                End If


                'na.rm	

                If na_rm Then
                    tmp = tmp & "na.rm=TRUE, " 'OK
                Else
                    tmp = tmp & "na.rm=FALSE, " 'OK
                End If

                'show.legend	
                If show_legend <> "" Then
                    tmp = tmp & "show.legend=" & show_legend & ", " 'OK
                End If

                'inherit.aes	
                If inherit_aes Then
                    tmp = tmp & "inherit.aes=TRUE, " 'OK
                Else
                    tmp = tmp & "inherit.aes=FALSE, " 'OK
                End If


                'Remove extra commas and spaces if applicable
                If tmp.EndsWith(", ") Then tmp = tmp.Substring(0, tmp.Length - 2)
                ' Closes the call after the final separator has been trimmed; the trailing " + "
                ' expects a further term to follow.
                tmp = tmp & ") + " & vbNewLine


                Return tmp
            End Get

        End Property
    End Class

    ''' <summary>Function to label polynomial fit timeseries.</summary>
    ''' <remarks>Layer for the stat_poly_eq function </remarks>
    <Serializable()> _
    Public Class stat_poly_eq
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        Private m_position As ggPosition = New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' An empty formula leaves the argument out so that ggpmisc's default applies. Otherwise it
        ''' is raw R, such as y ~ poly(x, 2, raw = TRUE).
        ''' </summary>
        Private m_formula As String = ""
        ''' <summary>
        ''' Stored as a quoted R string holding plotmath text; the surrounding Chr(34) characters
        ''' become its quotes in the call.
        ''' </summary>
        Private m_eq_with_lhs As String = Chr(34) & "italic(y)~`=`~" & Chr(34)
        Private m_eq_x_rhs As String = ""
        ''' <summary>
        ''' The digit counts are text and are written unquoted, for example coef.digits=3 and
        ''' rr.digits=2.
        ''' </summary>
        Private m_coef_digits As String = "3"
        Private m_rr_digits As String = "2"
        ''' <summary>
        ''' The npc positions default to the quoted strings "left" and "top". Numeric values such as
        ''' 0.9 may be stored unquoted instead.
        ''' </summary>
        Private m_label_x_npc As String = Chr(34) & "left" & Chr(34)
        Private m_label_y_npc As String = Chr(34) & "top" & Chr(34)
        ''' <summary>
        ''' Empty by default, so label.x and label.y are omitted and only the npc positions are
        ''' passed.
        ''' </summary>
        Private m_label_x As String = ""
        Private m_label_y As String = ""
        ''' <summary>
        ''' Includes quotes, so the default writes output.type="expression".
        ''' </summary>
        Private m_output_type As String = Chr(34) & "expression" & Chr(34)
        Public m_geom As stat_geom

        'Layer specific settings
        Public ComputedVariables As New List(Of String)

        Public ReadOnly Property Text As String
            Get
                Return "stat_poly_eq"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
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
                Return "Add a label for a fitted linear model to a plot"
            End Get
        End Property

        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property

        Public ReadOnly Property DataFinal As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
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

        Public Property formula As String
            Get
                Return m_formula
            End Get
            Set(value As String)
                m_formula = value
            End Set
        End Property

        Public Property eq_with_lhs As String
            Get
                Return m_eq_with_lhs
            End Get
            Set(value As String)
                m_eq_with_lhs = value
            End Set
        End Property

        Public Property eq_x_rhs As String
            Get
                Return m_eq_x_rhs
            End Get
            Set(value As String)
                m_eq_x_rhs = value
            End Set
        End Property

        Public Property coef_digits As String
            Get
                Return m_coef_digits
            End Get
            Set(value As String)
                m_coef_digits = value
            End Set
        End Property

        Public Property rr_digits As String
            Get
                Return m_rr_digits
            End Get
            Set(value As String)
                m_rr_digits = value
            End Set
        End Property

        Public Property label_x_npc As String
            Get
                Return m_label_x_npc
            End Get
            Set(value As String)
                m_label_x_npc = value
            End Set
        End Property

        Public Property label_y_npc As String
            Get
                Return m_label_y_npc
            End Get
            Set(value As String)
                m_label_y_npc = value
            End Set
        End Property

        Public Property label_x As String
            Get
                Return m_label_x
            End Get
            Set(value As String)
                m_label_x = value
            End Set
        End Property

        Public Property label_y As String
            Get
                Return m_label_y
            End Get
            Set(value As String)
                m_label_y = value
            End Set
        End Property

        Public Property output_type As String
            Get
                Return m_output_type
            End Get
            Set(value As String)
                m_output_type = value
            End Set
        End Property


        ''' <summary>Class constructor</summary>
        Public Sub New()
            ' A "text" geom draws the equation labels. Only the x and y flags are applied.
            Me.m_geom = New stat_geom("text")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False

            'Default computes variable
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..eq.label..")
            ComputedVariables.Add("..rr.label..")
            ComputedVariables.Add("..adj.rr.label..")
            ComputedVariables.Add("..AIC.label..")
            ComputedVariables.Add("..BIC.label..")
            ' Names of the stat's computed label texts (equation, R², adjusted R², AIC, BIC) and
            ' of its justification, in dotted ggplot2 form.
            ComputedVariables.Add("..hjust..")



        End Sub

        ''' <summary>
        ''' Writes ggpmisc::stat_poly_eq. After position it writes formula, eq.with.lhs, eq.x.rhs,
        ''' coef.digits, rr.digits, the four label placement settings and output.type, each only
        ''' when non-empty, then the shared trailing arguments.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get

                Dim tmp As String = ""

                'Open the layer function
                tmp = tmp & "ggpmisc::" & "stat_poly_eq(" 'OK

                'data	
                If Data <> "" Then
                    ' Named data; a filter turns it into a subset() call through DataFinal.
                    tmp = tmp & "data=" & DataFinal & ", " 'OK
                End If

                'mapping	
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim eg_aes = "aes("
                    If x <> "" Then
                        eg_aes = eg_aes & "x=" & x & ", "
                    End If
                    If y <> "" Then
                        eg_aes = eg_aes & "y=" & y & ", "
                    End If
                    If m_geom.GetAESProperties <> "" Then
                        eg_aes = eg_aes & m_geom.GetAESProperties()
                    End If
                    ' Example: x="x", y="y" and a geom aesthetic text of "label=..eq.label.., "
                    ' give "aes(x=x, y=y, label=..eq.label..", which is then closed with "), ".
                    If eg_aes.EndsWith(", ") Then eg_aes = eg_aes.Substring(0, eg_aes.Length - 2)
                    eg_aes = eg_aes & "), "
                    tmp = tmp & eg_aes
                End If

                'non-aesthetics (fixed) values
                If m_geom.GetNonAESProperties <> "" Then
                    ' stat_geom's fixed-value text must end with ", " itself, because none is
                    ' inserted here.
                    tmp = tmp & m_geom.GetNonAESProperties
                End If

                'Add default stat 
                tmp = tmp & "geom=" & Chr(34) & m_geom.Name & Chr(34) & ", "

                'Add position
                tmp = tmp & position.RCode


                'formula
                If formula <> "" Then
                    ' Example: formula="y ~ x" writes "formula=y ~ x, ".
                    tmp = tmp & "formula=" & formula & ", " 'OK
                End If

                'eq.with.lhs
                If eq_with_lhs <> "" Then
                    ' The default writes eq.with.lhs="italic(y)~`=`~", a quoted plotmath prefix
                    ' for the equation.
                    tmp = tmp & "eq.with.lhs=" & eq_with_lhs & ", " 'OK
                End If

                'eq.x.rhs
                If eq_x_rhs <> "" Then
                    ' Empty by default, so eq.x.rhs is not passed.
                    tmp = tmp & "eq.x.rhs=" & eq_x_rhs & ", " 'OK
                End If

                'coef.digits
                If coef_digits <> "" Then
                    tmp = tmp & "coef.digits=" & coef_digits & ", " 'OK
                End If


                'rr.digits
                If rr_digits <> "" Then
                    ' The default writes rr.digits=2.
                    tmp = tmp & "rr.digits=" & rr_digits & ", " 'OK
                End If


                'label.x.npc	
                If label_x_npc <> "" Then
                    ' The defaults place the label with label.x.npc="left" and label.y.npc="top".
                    tmp = tmp & "label.x.npc=" & label_x_npc & ", " 'OK
                End If

                'label.y.npc	
                If label_y_npc <> "" Then
                    tmp = tmp & "label.y.npc=" & label_y_npc & ", " 'OK
                End If

                'label.x	
                If label_x <> "" Then
                    ' Data-unit positions, written only when set and pasted unquoted.
                    tmp = tmp & "label.x=" & label_x & ", " 'OK
                End If

                'label.y	
                If label_y <> "" Then
                    tmp = tmp & "label.y=" & label_y & ", " 'OK
                End If

                'output.type	
                If output_type <> "" Then
                    ' The default writes output.type="expression".
                    tmp = tmp & "output.type=" & output_type & ", " 'OK
                End If

                'na.rm	

                If na_rm Then
                    ' na.rm is always written.
                    tmp = tmp & "na.rm=TRUE, " 'OK
                Else
                    tmp = tmp & "na.rm=FALSE, " 'OK
                End If

                'show.legend	
                If show_legend <> "" Then
                    tmp = tmp & "show.legend=" & show_legend & ", " 'OK
                End If

                'inherit.aes	
                If inherit_aes Then
                    ' inherit.aes is always written with a separator, which the trim below then
                    ' removes.
                    tmp = tmp & "inherit.aes=TRUE, " 'OK
                Else
                    tmp = tmp & "inherit.aes=FALSE, " 'OK
                End If


                'Remove extra commas and spaces if applicable
                If tmp.EndsWith(", ") Then tmp = tmp.Substring(0, tmp.Length - 2)
                ' Closes the stat_poly_eq call and appends " + " and a newline so the next ggplot2
                ' term can follow.
                tmp = tmp & ") + " & vbNewLine


                Return tmp
            End Get

        End Property
    End Class


#End Region


End Class
