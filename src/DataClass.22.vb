' Generates the R source for ggplot2 layer calls for the summary stats and stat_unique, with one
' nested class per layer, along with the stat_ydensity members and the stat_summary code builder
' that belong to this part of their partial classes. Each class holds user choices as strings and
' booleans, a stat_geom in m_geom for the drawing geom, and a ggPosition for the position
' adjustment. Reading RCode concatenates these into a single R call such as
' stat_summary_bin(data=..., aes(...), geom="pointrange", ...). The call ends in ") + " and a
' newline, so several layers can be chained with +. Text values are pasted in unchanged unless the
' builder adds quotes, so they must already be valid R. The constructors shown set m_geom and the
' computed-variable names, and RCode depends on m_geom being set before it is read.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Partial Public Class DataClass


    Partial Public Class stat_summary

        ''' <summary>
        ''' Builds the stat_summary(...) call in a fixed argument order: data, aes, geom extras,
        ''' geom, position, the fun.* arguments, na.rm, show.legend, and inherit.aes. Optional parts
        ''' are added only when their string is non-empty. Every part ends in ", ", and one trim at
        ''' the end removes the final separator.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' The call text is built by plain string concatenation, so each read of RCode
                ' rebuilds it from the current property values.
                Dim RCodeCommand As String = ""
                RCodeCommand = RCodeCommand & "stat_summary("

                ' Only Data decides whether data= is written. A DataFilter set without Data never
                ' appears in the output, because DataFinal is reached only through this branch.
                If Data <> "" Then
                    RCodeCommand = RCodeCommand & "data=" & DataFinal & ", "
                End If
                ' aes(...) is opened only when at least one mapping exists, so a layer with no
                ' mappings passes no aes argument and takes its mappings from the plot. With Or,
                ' both sides are evaluated, so GetAESProperties is called here and again below.
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aesStr = "aes("
                    If x <> "" Then aesStr = aesStr & "x=" & x & ", "
                    If y <> "" Then aesStr = aesStr & "y=" & y & ", "
                    ' Geom mappings come after x and y, so the order inside aes is always x, y,
                    ' then whatever text the geom returns.
                    If m_geom.GetAESProperties <> "" Then
                        aesStr = aesStr & m_geom.GetAESProperties()
                    End If
                    ' This removes the separator left by the last mapping. For example, x="wt"
                    ' with nothing else gives "aes(x=wt, ", which becomes "aes(x=wt" and then
                    ' "aes(x=wt), ". If the geom text does not end in ", ", nothing is cut.
                    If aesStr.EndsWith(", ") Then
                        aesStr = aesStr.Substring(0, aesStr.Length - 2)
                    End If
                    aesStr = aesStr & "), "
                    RCodeCommand = RCodeCommand & aesStr
                End If
                ' The geom's non-aes text is appended with no separator added here, so it must
                ' supply its own trailing ", " to stay apart from the geom= argument that follows.
                If m_geom.GetNonAESProperties <> "" Then
                    RCodeCommand = RCodeCommand & m_geom.GetNonAESProperties()
                End If

                ' The geom name is always written and always quoted, for example
                ' geom="pointrange", so it is passed to R as a string rather than a function
                ' object.
                RCodeCommand = RCodeCommand & "geom=""" & m_geom.Name & """, "
                ' The position text is appended as is, with no comma inserted. Whatever
                ' ggPosition.RCode returns must therefore end in its own separator, or be empty.
                RCodeCommand = RCodeCommand & position.RCode

                ' Function names are wrapped in double quotes, so R receives names like
                ' "mean_cl_normal" as strings. A value that already contains quotes would end up
                ' double-quoted.
                If fun_data <> "" Then RCodeCommand = RCodeCommand & "fun.data=""" & fun_data & """, "
                If fun_y <> "" Then RCodeCommand = RCodeCommand & "fun.y=""" & fun_y & """, "
                If fun_ymin <> "" Then RCodeCommand = RCodeCommand & "fun.ymin=""" & fun_ymin & """, "
                If fun_ymax <> "" Then RCodeCommand = RCodeCommand & "fun.ymax=""" & fun_ymax & """, "
                ' fun.args is not quoted but wrapped in list(...). The stored text must therefore
                ' be R argument syntax, such as "mult = 1" giving fun.args=list(mult = 1).
                If fun_args <> "" Then RCodeCommand = RCodeCommand & "fun.args=list(" & fun_args & "), "

                ' na.rm is written explicitly in both states, so R's own default is never relied
                ' on.
                If na_rm = True Then
                    RCodeCommand = RCodeCommand & "na.rm=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "na.rm=FALSE, "
                End If
                ' show_legend is pasted unquoted, so it must be an R value such as TRUE, FALSE or
                ' NA. An empty string leaves the argument out.
                If show_legend <> "" Then
                    RCodeCommand = RCodeCommand & "show.legend=" & show_legend & ", "
                End If
                ' inherit.aes is always the last argument written. Because it always ends in ", ",
                ' the trim below always fires for this builder.
                If inherit_aes = True Then
                    RCodeCommand = RCodeCommand & "inherit.aes=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "inherit.aes=FALSE, "
                End If
                ' This drops the final ", ". For example, "... inherit.aes=TRUE, " becomes "...
                ' inherit.aes=TRUE".
                If RCodeCommand.EndsWith(", ") Then
                    RCodeCommand = RCodeCommand.Substring(0, RCodeCommand.Length - 2)
                End If
                ' The call ends with " + " and a newline, so this text expects another ggplot2
                ' term after it when pasted into a script.
                RCodeCommand = RCodeCommand & ") + " & vbNewLine
                Return RCodeCommand
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One stat_summary_bin layer. It has the same layout of data, mapping and common layer options
    ''' as the other classes here, with four function names plus fun_args for the summaries. It
    ''' draws with "pointrange" unless m_geom is replaced.
    ''' </summary>
    <System.Serializable()> Public Class stat_summary_bin
        ''' <summary>
        ''' The Plot holding this layer. Nothing in this class assigns it, so the code that creates
        ''' the layer must set it.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' New layers start enabled.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The label shown for this layer, the same as the R function name that RCode writes.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_summary_bin"
            End Get
        End Property
        ''' <summary>
        ''' Resource path of the icon, which every stat class in this file shares.
        ''' </summary>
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
        ''' <summary>
        ''' Hover text, a one-line summary of the R stat.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Summarise y values at binned x."
            End Get
        End Property
        ''' <summary>
        ''' An R logical expression used as the second argument of subset(). Empty means no
        ''' filtering.
        ''' </summary>
        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        ''' <summary>
        ''' The R expression naming the data frame for this layer alone. Empty means the layer uses
        ''' the plot's data.
        ''' </summary>
        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Wraps Data in subset() when a filter is present. For example, Data="df" and
        ''' DataFilter="age &gt; 30" give "subset(df, age &gt; 30)", while an empty filter returns
        ''' "df" unchanged.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim f As String
                If DataFilter = "" Then
                    f = m_Data
                Else
                    ' Line breaks in the filter are turned into spaces, so a filter typed over
                    ' several lines still gives a single-line R argument.
                    f = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return f
            End Get
        End Property
        Private m_x As String = "" ' x values.
        ''' <summary>
        ''' Written unquoted into aes(x=...), so the value must be an R column name or expression.
        ''' </summary>
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = "" '  y values, may be a function of both.
        ''' <summary>
        ''' Written unquoted into aes(y=...), and left out when empty.
        ''' </summary>
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        '  Grouping method for this layer.
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' Position adjustment. A new instance starts as ggPosition("identity"), and RCode writes
        ''' its RCode text as is.
        ''' </summary>
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property
        Private m_na_rm As Boolean = False '  If false (the default), the rows with missing values are silently removed.
        ''' <summary>
        ''' Backs na.rm, which RCode always writes as TRUE or FALSE.
        ''' </summary>
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        '  Should this layer be included in legends? "auto" means that the layer is included if any mappings are added and not included otherwise.
        Private m_show_legend As String = ""
        ''' <summary>
        ''' Backs show.legend, which is written unquoted, so the text must be valid R.
        ''' </summary>
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        '  If FALSE, overrides the default aesthetics, rather than combining with them. This is most useful for helper functions that define both data and aesthetics and shouldn't inherit behaviour from the default plot specification, e.g. borders().
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Backs inherit.aes. It defaults to True, which makes RCode write inherit.aes=TRUE.
        ''' </summary>
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' The drawing geom. RCode reads its Name, its aes text and its non-aes text, so it must be
        ''' non-null before RCode runs. The constructor makes sure of this.
        ''' </summary>
        Public m_geom As stat_geom
        ''' <summary>
        ''' Names of the variables the stat computes, in ggplot2's ..name.. form, so they can be
        ''' offered as mapping choices.
        ''' </summary>
        Public ComputedVariables As New List(Of String)
        'Name of function for computing min and max. Should return data frame with variables named y, ymin and ymax.
        Private m_fun_data As String = ""
        'Name of function to summarise the data (should return a of data frame with one row, with variable y containing the summary value for each group.) 
        Private m_fun_y As String = ""
        'Name of function for computing min value.
        Private m_fun_ymin As String = ""
        'Name of function for computing max value.
        Private m_fun_ymax As String = ""
        'Optional additional arguments passed on to the functions.
        Private m_fun_args As String = ""

        ''' <summary>
        ''' Sets the default geom to "pointrange" and records which axes it uses. Only x and y
        ''' apply, because this stat has no z.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("pointrange")
            ' These flags are read by stat_geom, not by the code here. They mark x and y as used
            ' and z as unused for this layer.
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False
            ' stat_summary_bin produces y, ymin and ymax per bin, so those three are listed in
            ' that order.
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..ymin..")
            ComputedVariables.Add("..ymax..")
        End Sub
        ''' <summary>
        ''' Name of a function returning y, ymin and ymax together. RCode quotes it as
        ''' fun.data="...".
        ''' </summary>
        Public Property fun_data As String
            Get
                Return m_fun_data
            End Get
            Set(value As String)
                m_fun_data = value
            End Set
        End Property
        ''' <summary>
        ''' Summary function for y, written as fun.y="..." when set.
        ''' </summary>
        Public Property fun_y As String
            Get
                Return m_fun_y
            End Get
            Set(value As String)
                m_fun_y = value
            End Set
        End Property
        ''' <summary>
        ''' Function for ymin, written as fun.ymin="..." when set.
        ''' </summary>
        Public Property fun_ymin As String
            Get
                Return m_fun_ymin
            End Get
            Set(value As String)
                m_fun_ymin = value
            End Set
        End Property
        ''' <summary>
        ''' Function for ymax, written as fun.ymax="..." when set.
        ''' </summary>
        Public Property fun_ymax As String
            Get
                Return m_fun_ymax
            End Get
            Set(value As String)
                m_fun_ymax = value
            End Set
        End Property
        ''' <summary>
        ''' Extra arguments, wrapped in list() and not quoted, so the text must be valid R
        ''' arguments.
        ''' </summary>
        Public Property fun_args As String
            Get
                Return m_fun_args
            End Get
            Set(value As String)
                m_fun_args = value
            End Set
        End Property
        ''' <summary>
        ''' Builds stat_summary_bin(...) with the same argument order and trimming as stat_summary,
        ''' only with a different function name. With nothing set, the result is
        ''' stat_summary_bin(geom="pointrange", followed by the position text, na.rm=FALSE,
        ''' inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim RCodeCommand As String = ""
                RCodeCommand = RCodeCommand & "stat_summary_bin("

                ' data= appears only when Data is set, and then as DataFinal, which may wrap it in
                ' subset().
                If Data <> "" Then
                    RCodeCommand = RCodeCommand & "data=" & DataFinal & ", "
                End If
                ' The aes block is skipped entirely when x, y and the geom's aes text are all
                ' empty.
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aesStr = "aes("
                    If x <> "" Then aesStr = aesStr & "x=" & x & ", "
                    If y <> "" Then aesStr = aesStr & "y=" & y & ", "
                    If m_geom.GetAESProperties <> "" Then
                        aesStr = aesStr & m_geom.GetAESProperties()
                    End If
                    ' Removes the ", " left by the last mapping before the parenthesis is closed.
                    If aesStr.EndsWith(", ") Then
                        aesStr = aesStr.Substring(0, aesStr.Length - 2)
                    End If
                    aesStr = aesStr & "), "
                    RCodeCommand = RCodeCommand & aesStr
                End If
                ' Appended with no separator of its own, just before geom=.
                If m_geom.GetNonAESProperties <> "" Then
                    RCodeCommand = RCodeCommand & m_geom.GetNonAESProperties()
                End If

                ' The geom name is quoted as an R string.
                RCodeCommand = RCodeCommand & "geom=""" & m_geom.Name & """, "
                RCodeCommand = RCodeCommand & position.RCode

                ' The four function names are quoted, while fun_args below is wrapped in list(),
                ' in a fixed order: fun.data, fun.y, fun.ymin, fun.ymax.
                If fun_data <> "" Then RCodeCommand = RCodeCommand & "fun.data=""" & fun_data & """, "
                If fun_y <> "" Then RCodeCommand = RCodeCommand & "fun.y=""" & fun_y & """, "
                If fun_ymin <> "" Then RCodeCommand = RCodeCommand & "fun.ymin=""" & fun_ymin & """, "
                If fun_ymax <> "" Then RCodeCommand = RCodeCommand & "fun.ymax=""" & fun_ymax & """, "
                If fun_args <> "" Then RCodeCommand = RCodeCommand & "fun.args=list(" & fun_args & "), "

                ' na.rm is always written as TRUE or FALSE.
                If na_rm = True Then
                    RCodeCommand = RCodeCommand & "na.rm=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "na.rm=FALSE, "
                End If
                ' show.legend is written only when set, and unquoted.
                If show_legend <> "" Then
                    RCodeCommand = RCodeCommand & "show.legend=" & show_legend & ", "
                End If
                ' inherit.aes is always written last, so the trim below always finds a trailing ",
                ' ".
                If inherit_aes = True Then
                    RCodeCommand = RCodeCommand & "inherit.aes=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "inherit.aes=FALSE, "
                End If
                ' Removes the final separator. For example, "inherit.aes=FALSE, " becomes
                ' "inherit.aes=FALSE".
                If RCodeCommand.EndsWith(", ") Then
                    RCodeCommand = RCodeCommand.Substring(0, RCodeCommand.Length - 2)
                End If
                ' A trailing + and a newline let the next layer follow straight on.
                RCodeCommand = RCodeCommand & ") + " & vbNewLine
                Return RCodeCommand
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One stat_summary_hex layer. It adds a z mapping and a single summary function fun, with
    ''' bins, binwidth and drop settings, and draws with the "hex" geom by default.
    ''' </summary>
    <System.Serializable()> Public Class stat_summary_hex
        ''' <summary>
        ''' The owning Plot. Nothing here assigns it, so the code that creates the layer does.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Layers start enabled.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Display label, the same as the R function name.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_summary_hex"
            End Get
        End Property
        ''' <summary>
        ''' Icon resource path, the same one the other stats here use.
        ''' </summary>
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
        ''' <summary>
        ''' Hover text for the layer.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Bin and summarise in 2d hexagons."
            End Get
        End Property
        Private m_DataFilter As String = ""
        ''' <summary>
        ''' An R condition passed to subset(). It is used only when Data is also set.
        ''' </summary>
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Private m_Data As String = ""
        ''' <summary>
        ''' The layer's own data frame expression. Empty falls back to the plot's data.
        ''' </summary>
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Wraps Data in subset(Data, filter) with line breaks flattened to spaces. With no filter,
        ''' it returns Data as is.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim f As String
                If DataFilter = "" Then
                    f = m_Data
                Else
                    f = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return f
            End Get
        End Property
        Private m_x As String = "" ' x values.
        ''' <summary>
        ''' Mapped as aes(x=...) without quotes.
        ''' </summary>
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = "" '  y values, may be a function of both.
        ''' <summary>
        ''' Mapped as aes(y=...) without quotes.
        ''' </summary>
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Private m_z As String = "" '  z values.
        ''' <summary>
        ''' Mapped as aes(z=...), the variable that fun summarises in each hexagon.
        ''' </summary>
        Public Property z As String
            Get
                Return m_z
            End Get
            Set(value As String)
                m_z = value
            End Set
        End Property

        '  Grouping method for this layer.
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' Starts as ggPosition("identity"), and its RCode text is written with nothing added.
        ''' </summary>
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property
        Private m_na_rm As Boolean = False '  If false (the default), the rows with missing values are silently removed.
        ''' <summary>
        ''' Always written as na.rm=TRUE or na.rm=FALSE.
        ''' </summary>
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        '  Should this layer be included in legends? "auto" means that the layer is included if any mappings are added and not included otherwise.
        Private m_show_legend As String = ""
        ''' <summary>
        ''' Written unquoted as show.legend= when non-empty.
        ''' </summary>
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        '  If FALSE, overrides the default aesthetics, rather than combining with them. This is most useful for helper functions that define both data and aesthetics and shouldn't inherit behaviour from the default plot specification, e.g. borders().
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Always written, with a default of TRUE.
        ''' </summary>
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Drawing geom, created as "hex" in the constructor and read by RCode.
        ''' </summary>
        Public m_geom As stat_geom
        ''' <summary>
        ''' Filled by the constructor with the three computed variables of this stat.
        ''' </summary>
        Public ComputedVariables As New List(Of String)

        'Name function to summarise the data (should return a of data frame with one row, with variable y containing the summary value for each group.) 
        Private m_fun As String = "mean"
        'Optional additional arguments passed on to the functions.
        Private m_fun_args As String = ""

        '  Number of bins in each direction. Ignored If BINWIDTH Is specified.
        Private m_bins As String = "30"

        '  Width of bins in each direction (vector of length two) in data coordinates.
        Private m_binwidth As String = ""

        '  Should factor combinations with no observations be dropped? If FALSE, all factor levels will be shown, regardless of whether or not they appear in the data.
        Private m_drop As Boolean = True

        ''' <summary>
        ''' Sets the geom to "hex" and marks all of x, y and z as used, since this stat summarises z
        ''' over a grid of x and y.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("hex")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            ' Unlike the one-dimensional summaries, z is applied here, which matches the
            ' aes(z=...) that RCode can write.
            m_geom.is_Z_applied = True
            ' The stat yields x, y and value per hexagon, listed as ..x.., ..y.. and ..value...
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..value..")
        End Sub

        ''' <summary>
        ''' Summary function name, "mean" by default. It is quoted as fun="..." and left out only
        ''' when cleared to empty.
        ''' </summary>
        Public Property fun As String
            Get
                Return m_fun
            End Get
            Set(value As String)
                m_fun = value
            End Set
        End Property
        ''' <summary>
        ''' Extra arguments, wrapped in list() and not quoted.
        ''' </summary>
        Public Property fun_args As String
            Get
                Return m_fun_args
            End Get
            Set(value As String)
                m_fun_args = value
            End Set
        End Property
        ''' <summary>
        ''' Bin count as R text, "30" by default, so bins=30 is written unless the value is cleared.
        ''' </summary>
        Public Property bins As String
            Get
                Return m_bins
            End Get
            Set(value As String)
                m_bins = value
            End Set
        End Property
        ''' <summary>
        ''' Bin width as R text, pasted unquoted, for example "c(0.5, 1)". Both bins and binwidth
        ''' are written when both are set.
        ''' </summary>
        Public Property binwidth As String
            Get
                Return m_binwidth
            End Get
            Set(value As String)
                m_binwidth = value
            End Set
        End Property
        ''' <summary>
        ''' Backs the drop argument, which is always written. It defaults to True.
        ''' </summary>
        Public Property drop As Boolean
            Get
                Return m_drop
            End Get
            Set(value As Boolean)
                m_drop = value
            End Set
        End Property
        ''' <summary>
        ''' Builds stat_summary_hex(...). The order is data, aes (x, y, z, then geom mappings), geom
        ''' extras, geom, position, fun, fun.args, bins, binwidth, drop, na.rm, show.legend and
        ''' inherit.aes, with the same trailing-separator trim and "+" ending as the other builders.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim RCodeCommand As String = ""
                RCodeCommand = RCodeCommand & "stat_summary_hex("

                ' data= appears only when Data is non-empty.
                If Data <> "" Then
                    RCodeCommand = RCodeCommand & "data=" & DataFinal & ", "
                End If
                ' z counts as a mapping too, so setting only z still opens aes(...).
                If x <> "" Or y <> "" Or z <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aesStr = "aes("
                    If x <> "" Then aesStr = aesStr & "x=" & x & ", "
                    If y <> "" Then aesStr = aesStr & "y=" & y & ", "
                    ' z follows x and y inside aes.
                    If z <> "" Then aesStr = aesStr & "z=" & z & ", "
                    If m_geom.GetAESProperties <> "" Then
                        aesStr = aesStr & m_geom.GetAESProperties()
                    End If
                    ' For example, x="a", y="b" and z="c" give "aes(x=a, y=b, z=c, ", which is
                    ' trimmed to "aes(x=a, y=b, z=c" before ")" is added.
                    If aesStr.EndsWith(", ") Then
                        aesStr = aesStr.Substring(0, aesStr.Length - 2)
                    End If
                    aesStr = aesStr & "), "
                    RCodeCommand = RCodeCommand & aesStr
                End If
                ' Geom extras are appended without a separator of their own.
                If m_geom.GetNonAESProperties <> "" Then
                    RCodeCommand = RCodeCommand & m_geom.GetNonAESProperties()
                End If

                ' The geom is written as a quoted name, for example geom="hex".
                RCodeCommand = RCodeCommand & "geom=""" & m_geom.Name & """, "
                RCodeCommand = RCodeCommand & position.RCode

                ' fun is quoted. With the default, this writes fun="mean".
                If fun <> "" Then RCodeCommand = RCodeCommand & "fun=""" & fun & """, "
                If fun_args <> "" Then RCodeCommand = RCodeCommand & "fun.args=list(" & fun_args & "), "
                ' bins and binwidth are both unquoted R text. With the defaults, only bins=30
                ' appears.
                If bins <> "" Then RCodeCommand = RCodeCommand & "bins=" & bins & ", "
                If binwidth <> "" Then RCodeCommand = RCodeCommand & "binwidth=" & binwidth & ", "

                ' drop is written explicitly in both states.
                If drop = True Then
                    RCodeCommand = RCodeCommand & "drop=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "drop=FALSE, "
                End If

                ' na.rm is always written.
                If na_rm = True Then
                    RCodeCommand = RCodeCommand & "na.rm=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "na.rm=FALSE, "
                End If
                ' show.legend is written only when set.
                If show_legend <> "" Then
                    RCodeCommand = RCodeCommand & "show.legend=" & show_legend & ", "
                End If
                ' inherit.aes is always the last argument.
                If inherit_aes = True Then
                    RCodeCommand = RCodeCommand & "inherit.aes=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "inherit.aes=FALSE, "
                End If
                ' Trims the final ", " before the closing parenthesis.
                If RCodeCommand.EndsWith(", ") Then
                    RCodeCommand = RCodeCommand.Substring(0, RCodeCommand.Length - 2)
                End If
                ' Ends with " + " and a newline so the next layer can be added.
                RCodeCommand = RCodeCommand & ") + " & vbNewLine
                Return RCodeCommand
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One stat_summary_2d layer. Its members and builder match stat_summary_hex, except for the R
    ''' function name and the default "tile" geom, which bins into rectangles instead of hexagons.
    ''' </summary>
    <System.Serializable()> Public Class stat_summary_2d
        ''' <summary>
        ''' The owning Plot. It is not assigned in this class.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Layers start enabled.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Display label, the same as the R function name.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_summary_2d"
            End Get
        End Property
        ''' <summary>
        ''' Shared icon resource path.
        ''' </summary>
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
        ''' <summary>
        ''' Hover text for the layer.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Bin and summarise in 2d rectangles."
            End Get
        End Property
        Private m_DataFilter As String = ""
        ''' <summary>
        ''' The subset() condition, used only when Data is set.
        ''' </summary>
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Private m_Data As String = ""
        ''' <summary>
        ''' The layer-specific data frame expression.
        ''' </summary>
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' For example, Data="df" and DataFilter="x &gt; 0" give "subset(df, x &gt; 0)". With an
        ''' empty filter, it gives just "df".
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim f As String
                If DataFilter = "" Then
                    f = m_Data
                Else
                    f = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return f
            End Get
        End Property
        Private m_x As String = "" ' x values.
        ''' <summary>
        ''' Written unquoted as aes(x=...).
        ''' </summary>
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = "" '  y values, may be a function of both.
        ''' <summary>
        ''' Written unquoted as aes(y=...).
        ''' </summary>
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Private m_z As String = "" '  z values.
        ''' <summary>
        ''' Written unquoted as aes(z=...), the value summarised in each rectangle.
        ''' </summary>
        Public Property z As String
            Get
                Return m_z
            End Get
            Set(value As String)
                m_z = value
            End Set
        End Property

        '  Grouping method for this layer.
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' Defaults to identity, and its text is appended with no separator added here.
        ''' </summary>
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property
        Private m_na_rm As Boolean = False '  If false (the default), the rows with missing values are silently removed.
        ''' <summary>
        ''' Always written as na.rm=TRUE or na.rm=FALSE.
        ''' </summary>
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        '  Should this layer be included in legends? "auto" means that the layer is included if any mappings are added and not included otherwise.
        Private m_show_legend As String = ""
        ''' <summary>
        ''' Written unquoted when non-empty.
        ''' </summary>
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        '  If FALSE, overrides the default aesthetics, rather than combining with them. This is most useful for helper functions that define both data and aesthetics and shouldn't inherit behaviour from the default plot specification, e.g. borders().
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Always written, with a default of TRUE.
        ''' </summary>
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Drawing geom, set to "tile" by the constructor.
        ''' </summary>
        Public m_geom As stat_geom
        ''' <summary>
        ''' Holds ..x.., ..y.. and ..value.. after construction.
        ''' </summary>
        Public ComputedVariables As New List(Of String)

        'Name function to summarise the data (should return a of data frame with one row, with variable y containing the summary value for each group.) 
        Private m_fun As String = "mean"
        'Optional additional arguments passed on to the functions.
        Private m_fun_args As String = ""

        '  Number of bins in each direction. Ignored If BINWIDTH Is specified.
        Private m_bins As String = "30"

        '  Width of bins in each direction (vector of length two) in data coordinates.
        Private m_binwidth As String = ""

        '  Should factor combinations with no observations be dropped? If FALSE, all factor levels will be shown, regardless of whether or not they appear in the data.
        Private m_drop As Boolean = True

        ''' <summary>
        ''' Uses the "tile" geom and applies x, y and z, the same flags as the hex summary.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("tile")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = True
            ' The same three computed variables as stat_summary_hex, in the same order.
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..value..")
        End Sub

        ''' <summary>
        ''' Quoted as fun="..." and "mean" by default, so the argument is present unless cleared.
        ''' </summary>
        Public Property fun As String
            Get
                Return m_fun
            End Get
            Set(value As String)
                m_fun = value
            End Set
        End Property
        ''' <summary>
        ''' Wrapped in list() and not quoted.
        ''' </summary>
        Public Property fun_args As String
            Get
                Return m_fun_args
            End Get
            Set(value As String)
                m_fun_args = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to "30", which gives bins=30 in the output.
        ''' </summary>
        Public Property bins As String
            Get
                Return m_bins
            End Get
            Set(value As String)
                m_bins = value
            End Set
        End Property
        ''' <summary>
        ''' Unquoted R text. Empty leaves binwidth out.
        ''' </summary>
        Public Property binwidth As String
            Get
                Return m_binwidth
            End Get
            Set(value As String)
                m_binwidth = value
            End Set
        End Property
        ''' <summary>
        ''' Always written as drop=TRUE or drop=FALSE.
        ''' </summary>
        Public Property drop As Boolean
            Get
                Return m_drop
            End Get
            Set(value As Boolean)
                m_drop = value
            End Set
        End Property
        ''' <summary>
        ''' Builds stat_summary_2d(...) in the same order as stat_summary_hex. With nothing set, the
        ''' result is stat_summary_2d(geom="tile", the position text, fun="mean", bins=30,
        ''' drop=TRUE, na.rm=FALSE, inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim RCodeCommand As String = ""
                RCodeCommand = RCodeCommand & "stat_summary_2d("

                ' A filter without Data is never written, because data= depends only on Data.
                If Data <> "" Then
                    RCodeCommand = RCodeCommand & "data=" & DataFinal & ", "
                End If
                ' aes is opened if any of x, y, z or the geom's aes text is non-empty.
                If x <> "" Or y <> "" Or z <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aesStr = "aes("
                    If x <> "" Then aesStr = aesStr & "x=" & x & ", "
                    If y <> "" Then aesStr = aesStr & "y=" & y & ", "
                    If z <> "" Then aesStr = aesStr & "z=" & z & ", "
                    If m_geom.GetAESProperties <> "" Then
                        aesStr = aesStr & m_geom.GetAESProperties()
                    End If
                    ' Cuts the separator left by the last mapping.
                    If aesStr.EndsWith(", ") Then
                        aesStr = aesStr.Substring(0, aesStr.Length - 2)
                    End If
                    aesStr = aesStr & "), "
                    RCodeCommand = RCodeCommand & aesStr
                End If
                ' Added without a comma of its own, so the geom text supplies one.
                If m_geom.GetNonAESProperties <> "" Then
                    RCodeCommand = RCodeCommand & m_geom.GetNonAESProperties()
                End If

                ' Quoted geom name, for example geom="tile".
                RCodeCommand = RCodeCommand & "geom=""" & m_geom.Name & """, "
                RCodeCommand = RCodeCommand & position.RCode

                ' fun is quoted, while fun_args, bins and binwidth are pasted as R text.
                If fun <> "" Then RCodeCommand = RCodeCommand & "fun=""" & fun & """, "
                If fun_args <> "" Then RCodeCommand = RCodeCommand & "fun.args=list(" & fun_args & "), "
                If bins <> "" Then RCodeCommand = RCodeCommand & "bins=" & bins & ", "
                If binwidth <> "" Then RCodeCommand = RCodeCommand & "binwidth=" & binwidth & ", "

                ' drop is written explicitly in both states.
                If drop = True Then
                    RCodeCommand = RCodeCommand & "drop=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "drop=FALSE, "
                End If

                ' na.rm is always written.
                If na_rm = True Then
                    RCodeCommand = RCodeCommand & "na.rm=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "na.rm=FALSE, "
                End If
                ' show.legend appears only when non-empty.
                If show_legend <> "" Then
                    RCodeCommand = RCodeCommand & "show.legend=" & show_legend & ", "
                End If
                ' inherit.aes is always written last.
                If inherit_aes = True Then
                    RCodeCommand = RCodeCommand & "inherit.aes=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "inherit.aes=FALSE, "
                End If
                ' Strips the trailing ", " left by inherit.aes.
                If RCodeCommand.EndsWith(", ") Then
                    RCodeCommand = RCodeCommand.Substring(0, RCodeCommand.Length - 2)
                End If
                ' A trailing + and a newline let the next term follow.
                RCodeCommand = RCodeCommand & ") + " & vbNewLine
                Return RCodeCommand
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One stat_unique layer. It has only the common data, mapping and layer options, with no
    ''' summary functions and no computed variables, and draws points by default.
    ''' </summary>
    <System.Serializable()> Public Class stat_unique
        ''' <summary>
        ''' The owning Plot, which nothing in this class assigns.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Layers start enabled.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Display label, the same as the R function name.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_unique"
            End Get
        End Property
        ''' <summary>
        ''' Shared icon resource path.
        ''' </summary>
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
        ''' <summary>
        ''' Hover text for the layer.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Remove duplicates."
            End Get
        End Property
        Private m_DataFilter As String = ""
        ''' <summary>
        ''' The subset() condition, used only when Data is set.
        ''' </summary>
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        Private m_Data As String = ""
        ''' <summary>
        ''' The layer's own data frame expression.
        ''' </summary>
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' For example, Data="df" with no filter returns "df". With a filter "g == 1", it returns
        ''' "subset(df, g == 1)".
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim f As String
                If DataFilter = "" Then
                    f = m_Data
                Else
                    f = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return f
            End Get
        End Property
        Private m_x As String = "" ' x values.
        ''' <summary>
        ''' Written unquoted as aes(x=...).
        ''' </summary>
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = "" '  y values, may be a function of both.
        ''' <summary>
        ''' Written unquoted as aes(y=...).
        ''' </summary>
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        '  Grouping method for this layer.
        Private m_position As ggPosition = New ggPosition("identity")
        ''' <summary>
        ''' Defaults to identity, and its text is appended as is.
        ''' </summary>
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property
        Private m_na_rm As Boolean = False '  If false (the default), the rows with missing values are silently removed.
        ''' <summary>
        ''' Always written as na.rm=TRUE or na.rm=FALSE.
        ''' </summary>
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        '  Should this layer be included in legends? "auto" means that the layer is included if any mappings are added and not included otherwise.
        Private m_show_legend As String = ""
        ''' <summary>
        ''' Written unquoted when non-empty.
        ''' </summary>
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        '  If FALSE, overrides the default aesthetics, rather than combining with them. This is most useful for helper functions that define both data and aesthetics and shouldn't inherit behaviour from the default plot specification, e.g. borders().
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Always written, with a default of TRUE.
        ''' </summary>
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Drawing geom, set to "point" by the constructor.
        ''' </summary>
        Public m_geom As stat_geom
        ''' <summary>
        ''' Left empty, because the constructor adds no computed variables for this stat.
        ''' </summary>
        Public ComputedVariables As New List(Of String)
        ''' <summary>
        ''' Sets the "point" geom with x and y applied and z not applied, and adds no entries to
        ''' ComputedVariables.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False
        End Sub
        ''' <summary>
        ''' Builds stat_unique(...). The order is data, aes, geom extras, geom, position, na.rm,
        ''' show.legend and inherit.aes, with no stat-specific arguments, and the same trim and "+"
        ''' ending as the other builders.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim RCodeCommand As String = ""
                RCodeCommand = RCodeCommand & "stat_unique("

                ' data= is written only when Data is non-empty.
                If Data <> "" Then
                    RCodeCommand = RCodeCommand & "data=" & DataFinal & ", "
                End If
                ' aes is skipped when there are no x, y or geom mappings.
                If x <> "" Or y <> "" Or m_geom.GetAESProperties <> "" Then
                    Dim aesStr = "aes("
                    If x <> "" Then aesStr = aesStr & "x=" & x & ", "
                    If y <> "" Then aesStr = aesStr & "y=" & y & ", "
                    If m_geom.GetAESProperties <> "" Then
                        aesStr = aesStr & m_geom.GetAESProperties()
                    End If
                    ' Removes the last mapping's separator before ")" is added.
                    If aesStr.EndsWith(", ") Then
                        aesStr = aesStr.Substring(0, aesStr.Length - 2)
                    End If
                    aesStr = aesStr & "), "
                    RCodeCommand = RCodeCommand & aesStr
                End If
                ' Appended as is, before geom=.
                If m_geom.GetNonAESProperties <> "" Then
                    RCodeCommand = RCodeCommand & m_geom.GetNonAESProperties()
                End If

                ' Quoted geom name, for example geom="point".
                RCodeCommand = RCodeCommand & "geom=""" & m_geom.Name & """, "
                RCodeCommand = RCodeCommand & position.RCode

                ' With no stat-specific arguments, na.rm follows position directly.
                If na_rm = True Then
                    RCodeCommand = RCodeCommand & "na.rm=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "na.rm=FALSE, "
                End If
                ' show.legend appears only when set.
                If show_legend <> "" Then
                    RCodeCommand = RCodeCommand & "show.legend=" & show_legend & ", "
                End If
                ' inherit.aes is always written last.
                If inherit_aes = True Then
                    RCodeCommand = RCodeCommand & "inherit.aes=TRUE, "
                Else
                    RCodeCommand = RCodeCommand & "inherit.aes=FALSE, "
                End If
                ' Removes the final ", ".
                If RCodeCommand.EndsWith(", ") Then
                    RCodeCommand = RCodeCommand.Substring(0, RCodeCommand.Length - 2)
                End If
                ' Ends the layer with " + " and a newline.
                RCodeCommand = RCodeCommand & ") + " & vbNewLine
                Return RCodeCommand
            End Get
        End Property

    End Class

    <System.Serializable()> Partial Public Class stat_ydensity

        ''' <summary>
        ''' The owning Plot for the stat_ydensity layer.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Display label, the same as the R function name.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_ydensity"
            End Get
        End Property
        ''' <summary>
        ''' Shared icon resource path.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property
        ''' <summary>
        ''' Backed by m_IsEnabled, which is declared in another part of this partial class.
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
        ''' Hover text for the layer.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "1d kernel density estimate along y axis, for violin plot."
            End Get
        End Property
        ''' <summary>
        ''' An R condition that DataFinal places inside subset().
        ''' </summary>
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(value As String)
                m_DataFilter = value
            End Set
        End Property

        ''' <summary>
        ''' The layer-specific data frame expression used by DataFinal.
        ''' </summary>
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(value As String)
                m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' The same subset() wrapping as the other classes. For example, Data="df" and
        ''' DataFilter="g &gt; 2" give "subset(df, g &gt; 2)", and an empty filter gives "df".
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                Dim f As String
                If DataFilter = "" Then
                    f = m_Data
                Else
                    ' Line breaks become spaces, so the filter stays on one R line.
                    f = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return f
            End Get
        End Property

        ''' <summary>
        ''' The x mapping text, stored in m_x.
        ''' </summary>
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        ''' <summary>
        ''' The y mapping text, stored in m_y.
        ''' </summary>
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        '  Grouping method for this layer.
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Backs the na.rm choice for this layer.
        ''' </summary>
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        '  Should this layer be included in legends? "auto" means that the layer is included if any mappings are added and not included otherwise.
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        '  If FALSE, overrides the default aesthetics, rather than combining with them. This is most useful for helper functions that define both data and aesthetics and shouldn't inherit behaviour from the default plot specification, e.g. borders().
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Drawing geom for the violin layer. Its creation is not part of the code here.
        ''' </summary>
        Public m_geom As stat_geom

    End Class


End Class
