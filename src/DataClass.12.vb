' Holds the settings of several plot layers and turns each into one line of R source that calls a
' layer function from the emojifont or ggforce packages. Each nested class keeps its arguments as
' strings already written as R text, so quoted defaults such as colors carry their own quote
' marks, while an empty string means the argument is left out and R's default applies. The ggforce
' layers build a geom_aes helper in their constructor from a type key and the layer itself, and
' their RCode asks it for the data argument, the aes(...) mapping and the non-mapped settings
' before adding position, stat and the remaining options. Each RCode getter appends "name=value, "
' pieces in a fixed order, cuts a trailing comma and closes the call with ") + " and a line break,
' so fragments can be chained as ggplot2 layer additions.
Imports Microsoft.Win32
Partial Public Class DataClass

    Partial Public Class geom_emoji
        ''' <summary>
        ''' geom_emoji keeps its settings as plain strings that RCode pastes into the R call without
        ''' quoting, so each value must already be valid R text; stat is stored here but the RCode
        ''' below never emits it.
        ''' </summary>
        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property
        ''' <summary>
        ''' Column name or R expression for the horizontal position; RCode prefixes it with
        ''' DataFinal and "$" when a data source exists, otherwise writes it as given.
        ''' </summary>
        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property
        ''' <summary>
        ''' Same rule as x, producing the y= argument.
        ''' </summary>
        Public Property y() As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property
        ''' <summary>
        ''' The leading underscore is needed because Alias is a reserved word in Visual Basic; RCode
        ''' still writes the R argument as alias=.
        ''' </summary>
        Public Property _alias() As String
            Get
                Return m_alias
            End Get
            Set(ByVal value As String)
                m_alias = value
            End Set
        End Property
        ''' <summary>
        ''' Emitted verbatim, so a literal color name must include its own double quotes to reach R
        ''' as a string.
        ''' </summary>
        Public Property color() As String
            Get
                Return m_color
            End Get
            Set(ByVal value As String)
                m_color = value
            End Set
        End Property
        ''' <summary>
        ''' Emitted unquoted, so it is expected to be an R number or expression.
        ''' </summary>
        Public Property size() As String
            Get
                Return m_size
            End Get
            Set(ByVal value As String)
                m_size = value
            End Set
        End Property
        Public Property vjust() As String
            Get
                Return m_vjust
            End Get
            Set(ByVal value As String)
                m_vjust = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the call text piece by piece: x and y first, then size, alias, color and vjust,
        ''' each only when non-empty, regardless of the order in which they were set.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                ' Starts from an empty buffer each time, so reading RCode twice gives the same
                ' text as long as no setting changed in between.
                Dim vScript As String = ""
                'check script
                vScript &= "emojifont::geom_emoji("

                'data
                If DataFinal <> "" Then 'check exist data
                    ' With a data source, columns are addressed as DataFinal$column; for example
                    ' DataFinal "subset(df, g == 1)" and x "a" give x=subset(df, g == 1)$a.
                    If x <> "" Then
                        vScript &= "x=" & DataFinal & "$" & x & ", "
                    End If
                    If y <> "" Then
                        vScript &= "y=" & DataFinal & "$" & y & ", "
                    End If
                Else
                    ' Without a data source, x and y go out exactly as typed and must stand on
                    ' their own as R expressions.
                    If x <> "" Then
                        vScript &= "x=" & x & ", "
                    End If
                    If y <> "" Then
                        vScript &= "y=" & y & ", "
                    End If
                End If
                ' An empty size simply omits the argument; there is no check that the text is
                ' numeric.
                If size <> "" Then
                    vScript &= "size=" & size & ", "
                End If
                If _alias <> "" Then
                    vScript &= "alias=" & _alias & ", "
                End If
                If color <> "" Then
                    vScript &= "color=" & color & ", "
                End If
                If vjust <> "" Then
                    vScript &= "vjust=" & vjust & ", "
                End If

                ' Every piece above ends with ", ", so this cuts the separator after the last
                ' argument; when nothing was set the buffer ends with "(" and is left alone,
                ' giving emojifont::geom_emoji() + .
                If vScript.EndsWith(", ") = True Then
                    vScript = vScript.Substring(0, vScript.Length - 2)
                End If

                ' The trailing plus and line break let this fragment be joined directly after a
                ' preceding ggplot2 expression.
                vScript &= ") + " & vbCrLf

                Return vScript
            End Get
        End Property
    End Class
    <Serializable()> _
    Partial Public Class geom_fontawesome
        ''' <summary>
        ''' Reference to the owning plot, assigned from outside; RCode does not read it.
        ''' </summary>
        Public parent As DataClass.Plot
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' R condition that DataFinal wraps around the data in a subset call; empty means no
        ''' filtering.
        ''' </summary>
        Private m_DataFilter As String = ""
        ''' <summary>
        ''' Name or R expression of the data frame; when DataFinal is empty, RCode writes x and y
        ''' without a data prefix.
        ''' </summary>
        Private m_Data As String = ""
        'setting
        Private m_position As New DataClass.ggPosition("identity")
        ''' <summary>
        ''' Stored for the settings view only; this class's RCode does not emit stat.
        ''' </summary>
        Private m_stat As String = "identity"
        Private m_x As String = ""
        Private m_y As String = ""
        ''' <summary>
        ''' The tripled quotes yield a value that contains its own double quotes, so RCode emits
        ''' alias="fa-wheelchair" as an R string literal.
        ''' </summary>
        Private m_alias As String = """fa-wheelchair"""
        ''' <summary>
        ''' Quoted the same way as the alias, producing color="black".
        ''' </summary>
        Private m_color As String = """black"""
        ''' <summary>
        ''' Kept unquoted because R receives it as a number, giving size=20.
        ''' </summary>
        Private m_size As String = "20"
        ''' <summary>
        ''' Unquoted number, giving vjust=0.25 unless changed.
        ''' </summary>
        Private m_vjust As String = "0.25"

        ''' <summary>
        ''' Matches the R function name that RCode writes after the emojifont:: prefix.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "geom_fontawesome"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                ' This is a WPF resource path into the Norvetix assembly. Renaming the image file
                ' or the assembly breaks the icon.
                Return "/Norvetix;component/Images/geom_fontawesome.png"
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
                Return "wrapper layer for visualizing font awesome"
            End Get
        End Property

        ''' <summary>
        ''' May span several lines; DataFinal replaces each CRLF with a space so the subset call
        ''' stays on one line of the script.
        ''' </summary>
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the bare data when no filter is set; otherwise wraps it, so Data "df" with
        ''' DataFilter "Sex == 'M'" gives subset(df, Sex == 'M').
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' Only the CRLF pair is replaced; a lone line feed passes through unchanged.
                    ' If Data is empty but a filter is set, the result is subset(, filter), which
                    ' is non-empty and therefore makes RCode use the data prefix.
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Defaults to an identity position; this class's RCode does not write it.
        ''' </summary>
        Public Property position() As DataClass.ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As DataClass.ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        Public Property y() As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property

        Public Property _alias() As String
            Get
                Return m_alias
            End Get
            Set(ByVal value As String)
                m_alias = value
            End Set
        End Property

        Public Property color() As String
            Get
                Return m_color
            End Get
            Set(ByVal value As String)
                m_color = value
            End Set
        End Property

        Public Property size() As String
            Get
                Return m_size
            End Get
            Set(ByVal value As String)
                m_size = value
            End Set
        End Property

        Public Property vjust() As String
            Get
                Return m_vjust
            End Get
            Set(ByVal value As String)
                m_vjust = value
            End Set
        End Property


        ''' <summary>
        ''' Follows the same steps as geom_emoji's RCode. With Data "df", x "a", y empty and all
        ''' defaults, it yields emojifont::geom_fontawesome(x=df$a, size=20, alias="fa-wheelchair",
        ''' color="black", vjust=0.25) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim vScript As String = ""
                'check script
                vScript &= "emojifont::geom_fontawesome("

                'data
                If DataFinal <> "" Then 'check exist data
                    ' DataFinal is evaluated once for the test and again for each column, so a
                    ' filter is repeated in full inside both x= and y=.
                    If x <> "" Then
                        vScript &= "x=" & DataFinal & "$" & x & ", "
                    End If
                    If y <> "" Then
                        vScript &= "y=" & DataFinal & "$" & y & ", "
                    End If
                Else
                    If x <> "" Then
                        vScript &= "x=" & x & ", "
                    End If
                    If y <> "" Then
                        vScript &= "y=" & y & ", "
                    End If
                End If
                ' Size, alias, color and vjust all have non-empty defaults, so they are written
                ' unless the user clears them.
                If size <> "" Then
                    vScript &= "size=" & size & ", "
                End If
                If _alias <> "" Then
                    vScript &= "alias=" & _alias & ", "
                End If
                If color <> "" Then
                    vScript &= "color=" & color & ", "
                End If
                If vjust <> "" Then
                    vScript &= "vjust=" & vjust & ", "
                End If

                ' Cuts the separator after vjust or whichever argument came last; with every
                ' setting cleared, the call closes as emojifont::geom_fontawesome().
                If vScript.EndsWith(", ") = True Then
                    vScript = vScript.Substring(0, vScript.Length - 2)
                End If

                ' Ends the fragment with a plus and a line break, ready for the next layer.
                vScript &= ") + " & vbCrLf

                Return vScript
            End Get
        End Property
    End Class

    <Serializable()> _
    Partial Public Class geom_arc
        Public parent As DataClass.Plot 'laength menuju plot temp private
        ''' <summary>
        ''' Starts enabled; the flag is not consulted by RCode.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        'aes
        Private m_aes As DataClass.geom_aes
        'setting
        Private m_position As New DataClass.ggPosition("identity")
        ''' <summary>
        ''' Stored without quotes because RCode adds them when writing stat=, unlike lineend, which
        ''' holds its own quotes.
        ''' </summary>
        Private m_stat As String = "arc"
        ''' <summary>
        ''' Written as n=360 by default; kept as text, so any R expression is accepted without
        ''' checking.
        ''' </summary>
        Private m_n As String = "360"
        ''' <summary>
        ''' Empty means no arrow argument; any value is written verbatim after arrow=, so it must be
        ''' a complete R expression.
        ''' </summary>
        Private m_arrow As String = ""
        ''' <summary>
        ''' Holds its own quotes so it reaches R as lineend="butt".
        ''' </summary>
        Private m_lineend As String = """butt"""

        ''' <summary>
        ''' Boolean rather than text because RCode writes na.rm in both states instead of omitting
        ''' it.
        ''' </summary>
        Private m_na_rm As Boolean = False
        ''' <summary>
        ''' Text so it can stay empty, which omits show.legend, or hold an R value such as TRUE,
        ''' FALSE or NA.
        ''' </summary>
        Private m_show_legend As String = ""
        ''' <summary>
        ''' Written in both states, like na_rm, as inherit.aes=TRUE or FALSE.
        ''' </summary>
        Private m_inherit_aes As Boolean = True


        ''' <summary>
        ''' Builds the geom_aes helper with the key "arc" and a reference to this layer; RCode reads
        ''' aes without a null check, so the layer relies on this constructor having run.
        ''' </summary>
        Public Sub New(ByVal par As DataClass.Plot)
            parent = par
            aes = New DataClass.geom_aes("arc", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_arc"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_arc.png"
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
                Return "Arcs based on radius and radians"
            End Get
        End Property

        ''' <summary>
        ''' Assigning Nothing here makes the next RCode read fail with a NullReferenceException on
        ''' aes.Data.
        ''' </summary>
        Public Property aes() As DataClass.geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As DataClass.geom_aes)
                m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Its RCode text is appended as is between the non-aes settings and stat.
        ''' </summary>
        Public Property position() As DataClass.ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As DataClass.ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Public Property n() As String
            Get
                Return m_n
            End Get
            Set(ByVal value As String)
                m_n = value
            End Set
        End Property

        Public Property arrow() As String
            Get
                Return m_arrow
            End Get
            Set(ByVal value As String)
                m_arrow = value
            End Set
        End Property

        Public Property lineend() As String
            Get
                Return m_lineend
            End Get
            Set(ByVal value As String)
                m_lineend = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Order of arguments: data, aes(...), non-aes settings, position text, then stat, n,
        ''' arrow, lineend, na.rm, show.legend and inherit.aes. With no data, no mappings and
        ''' position text P, the defaults give ggforce::geom_arc(Pstat="arc", n=360, lineend="butt",
        ''' na.rm=FALSE, inherit.aes=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim vScript As String = ""
                'check script
                vScript &= "ggforce::geom_arc("

                'data
                If aes.Data <> "" Then
                    ' The test is on aes.Data, so a layer without a data name writes no data
                    ' argument whatever its filter holds; when a name exists the call receives
                    ' aes.DataFinal instead.
                    vScript &= "data=" & aes.DataFinal & ", "
                End If

                'aes
                Dim vaes As String = aes.GetAESProperties()
                ' The mapping text comes back as "name=value, " pieces, for example "x0=a, y0=b,
                ' ", which becomes aes(x0=a, y0=b), once the inner comma is cut.
                If vaes <> "" Then
                    vScript &= "aes(" & vaes
                    ' Cuts the comma inside the parentheses before closing aes, otherwise R would
                    ' see an empty trailing argument.
                    If vScript.EndsWith(", ") = True Then
                        vScript = vScript.Substring(0, vScript.Length - 2)
                    End If
                    ' Adds its own separator so the next argument can follow directly.
                    vScript &= "), "
                End If
                'non aes
                Dim vNonaes As String = aes.GetNonAESProperties()
                ' Appended as is, with no separator added here, so the helper's text supplies its
                ' own commas.
                If vNonaes <> "" Then
                    vScript &= vNonaes
                End If

                ' Also appended without any separator of its own.
                vScript &= position.RCode
                If stat <> "" Then
                    ' Chr(34) wraps the value in double quotes, so stat "arc" becomes stat="arc".
                    vScript &= "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If n <> "" Then
                    vScript &= "n=" & n & ", "
                End If
                If arrow <> "" Then
                    vScript &= "arrow=" & arrow & ", "
                End If
                If lineend <> "" Then
                    vScript &= "lineend=" & lineend & ", "
                End If

                ' na.rm is written in both states, so the output never depends on R's own default
                ' for it.
                If na_rm = True Then
                    vScript &= "na.rm=TRUE, "
                Else
                    vScript &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then
                    vScript &= "show.legend=" & show_legend & ", "
                End If

                ' inherit.aes is the last piece and is written in both states, so the buffer
                ' reaches the trim below ending in ", ".
                If inherit_aes = True Then
                    vScript &= "inherit.aes=TRUE, "
                Else
                    vScript &= "inherit.aes=FALSE, "
                End If


                ' Because inherit.aes is always present, this trim fires on every call for this
                ' layer.
                If vScript.EndsWith(", ") = True Then
                    vScript = vScript.Substring(0, vScript.Length - 2)
                End If

                ' Closes the call and leaves a plus so another layer can follow on the next line.
                vScript &= ") + " & vbCrLf

                Return vScript
            End Get
        End Property

    End Class

    <Serializable()> _
    Partial Public Class geom_arc_bar
        Public parent As DataClass.Plot 'laength menuju plot temp private
        Private m_IsEnabled As Boolean = True
        'aes
        Private m_aes As DataClass.geom_aes
        'setting
        Private m_position As New DataClass.ggPosition("identity")
        ''' <summary>
        ''' Written quoted by RCode as stat="arc_bar".
        ''' </summary>
        Private m_stat As String = "arc_bar"
        Private m_n As String = "360"
        ''' <summary>
        ''' Written as expand=0 unless cleared; kept as text and not validated.
        ''' </summary>
        Private m_expand As String = "0"
        ''' <summary>
        ''' Written as radius=0 unless cleared, placed after expand in the call.
        ''' </summary>
        Private m_radius As String = "0"

        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        ''' <summary>
        ''' Creates the helper with the key "arc_bar"; RCode needs aes to be non-null before it
        ''' runs.
        ''' </summary>
        Public Sub New(ByVal par As DataClass.Plot)
            parent = par
            aes = New DataClass.geom_aes("arc_bar", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_arc_bar"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_arc_bar.png"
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
                Return "Arcs and wedges as polygons"
            End Get
        End Property

        Public Property aes() As DataClass.geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As DataClass.geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As DataClass.ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As DataClass.ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Public Property n() As String
            Get
                Return m_n
            End Get
            Set(ByVal value As String)
                m_n = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted unquoted after n in RCode.
        ''' </summary>
        Public Property expand() As String
            Get
                Return m_expand
            End Get
            Set(ByVal value As String)
                m_expand = value
            End Set
        End Property


        ''' <summary>
        ''' Emitted unquoted right after expand.
        ''' </summary>
        Public Property radius() As String
            Get
                Return m_radius
            End Get
            Set(ByVal value As String)
                m_radius = value
            End Set
        End Property


        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Same assembly as geom_arc, with expand and radius in place of arrow and lineend. With no
        ''' data, no mappings and position text P, defaults give
        ''' ggforce::geom_arc_bar(Pstat="arc_bar", n=360, expand=0, radius=0, na.rm=FALSE,
        ''' inherit.aes=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim vScript As String = ""
                'check script
                vScript &= "ggforce::geom_arc_bar("

                'data
                If aes.Data <> "" Then
                    ' Uses the helper's DataFinal only when the helper has a data name, as in the
                    ' other ggforce layers.
                    vScript &= "data=" & aes.DataFinal & ", "
                End If

                'aes
                Dim vaes As String = aes.GetAESProperties()
                If vaes <> "" Then
                    vScript &= "aes(" & vaes
                    If vScript.EndsWith(", ") = True Then
                        vScript = vScript.Substring(0, vScript.Length - 2)
                    End If
                    vScript &= "), "
                End If
                'non aes
                Dim vNonaes As String = aes.GetNonAESProperties()
                If vNonaes <> "" Then
                    vScript &= vNonaes
                End If

                vScript &= position.RCode
                If stat <> "" Then
                    vScript &= "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If n <> "" Then
                    vScript &= "n=" & n & ", "
                End If
                ' Expand and radius are each omitted independently when empty.
                If expand <> "" Then
                    vScript &= "expand=" & expand & ", "
                End If
                If radius <> "" Then
                    vScript &= "radius=" & radius & ", "
                End If

                If na_rm = True Then
                    vScript &= "na.rm=TRUE, "
                Else
                    vScript &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then
                    vScript &= "show.legend=" & show_legend & ", "
                End If

                If inherit_aes = True Then
                    vScript &= "inherit.aes=TRUE, "
                Else
                    vScript &= "inherit.aes=FALSE, "
                End If


                ' The mandatory inherit.aes piece guarantees a trailing ", " here, so the cut
                ' always applies.
                If vScript.EndsWith(", ") = True Then
                    vScript = vScript.Substring(0, vScript.Length - 2)
                End If

                vScript &= ") + " & vbCrLf

                Return vScript
            End Get
        End Property

    End Class

    <Serializable()> _
    Partial Public Class geom_bezier
        Public parent As DataClass.Plot 'laength menuju plot temp private
        Private m_IsEnabled As Boolean = True
        'aes
        Private m_aes As DataClass.geom_aes
        'setting
        Private m_position As New DataClass.ggPosition("identity")
        ''' <summary>
        ''' Written quoted as stat="bezier".
        ''' </summary>
        Private m_stat As String = "bezier"
        ''' <summary>
        ''' Written as n=100 unless cleared.
        ''' </summary>
        Private m_n As String = "100"

        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        ''' <summary>
        ''' Helper key is "bezier"; RCode dereferences aes, so this constructor must run before
        ''' RCode is read.
        ''' </summary>
        Public Sub New(ByVal par As DataClass.Plot)
            parent = par
            aes = New DataClass.geom_aes("bezier", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_bezier"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_bezier.png"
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
                Return "Create quadratic or cubic bezier curves"
            End Get
        End Property

        Public Property aes() As DataClass.geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As DataClass.geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As DataClass.ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As DataClass.ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Public Property n() As String
            Get
                Return m_n
            End Get
            Set(ByVal value As String)
                m_n = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Shortest of the ggforce builders: data, aes(...), non-aes settings, position text, stat,
        ''' n, na.rm, optional show.legend and inherit.aes. Defaults with no data, mappings or
        ''' position text give ggforce::geom_bezier(stat="bezier", n=100, na.rm=FALSE,
        ''' inherit.aes=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim vScript As String = ""
                'check script
                vScript &= "ggforce::geom_bezier("

                'data
                If aes.Data <> "" Then
                    vScript &= "data=" & aes.DataFinal & ", "
                End If

                'aes
                Dim vaes As String = aes.GetAESProperties()
                If vaes <> "" Then
                    vScript &= "aes(" & vaes
                    ' Removes the comma left by the last mapping piece before closing aes.
                    If vScript.EndsWith(", ") = True Then
                        vScript = vScript.Substring(0, vScript.Length - 2)
                    End If
                    vScript &= "), "
                End If
                'non aes
                Dim vNonaes As String = aes.GetNonAESProperties()
                If vNonaes <> "" Then
                    vScript &= vNonaes
                End If

                vScript &= position.RCode
                If stat <> "" Then
                    vScript &= "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If n <> "" Then
                    vScript &= "n=" & n & ", "
                End If

                If na_rm = True Then
                    vScript &= "na.rm=TRUE, "
                Else
                    vScript &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then
                    vScript &= "show.legend=" & show_legend & ", "
                End If

                If inherit_aes = True Then
                    vScript &= "inherit.aes=TRUE, "
                Else
                    vScript &= "inherit.aes=FALSE, "
                End If


                ' inherit.aes is always written last, so the trailing separator is always present
                ' and removed here.
                If vScript.EndsWith(", ") = True Then
                    vScript = vScript.Substring(0, vScript.Length - 2)
                End If

                vScript &= ") + " & vbCrLf

                Return vScript
            End Get
        End Property

    End Class

    <Serializable()> _
    Partial Public Class geom_bspline
        Public parent As DataClass.Plot 'laength menuju plot temp private
        Private m_IsEnabled As Boolean = True
        'aes
        Private m_aes As DataClass.geom_aes
        'setting
        Private m_position As New DataClass.ggPosition("identity")
        ''' <summary>
        ''' Written quoted as stat="bspline".
        ''' </summary>
        Private m_stat As String = "bspline"
        Private m_n As String = "100"
        Private m_arrow As String = ""
        ''' <summary>
        ''' Holds its own quotes, so it reaches R as type ="clamped".
        ''' </summary>
        Private m_type As String = """clamped"""
        Private m_lineend As String = """butt"""

        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        ''' <summary>
        ''' Helper key is "bspline"; RCode reads aes unconditionally.
        ''' </summary>
        Public Sub New(ByVal par As DataClass.Plot)
            parent = par
            aes = New DataClass.geom_aes("bspline", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_bspline"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_bspline.png"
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
                Return "B-splines based on control points"
            End Get
        End Property

        Public Property aes() As DataClass.geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As DataClass.geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As DataClass.ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As DataClass.ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Public Property n() As String
            Get
                Return m_n
            End Get
            Set(ByVal value As String)
                m_n = value
            End Set
        End Property

        Public Property arrow() As String
            Get
                Return m_arrow
            End Get
            Set(ByVal value As String)
                m_arrow = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted verbatim after type =, so a string value must carry its own quotes, as the
        ''' default does.
        ''' </summary>
        Public Property type() As String
            Get
                Return m_type
            End Get
            Set(ByVal value As String)
                m_type = value
            End Set
        End Property

        Public Property lineend() As String
            Get
                Return m_lineend
            End Get
            Set(ByVal value As String)
                m_lineend = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Adds arrow, type and lineend after n. Defaults with no data, mappings or position text
        ''' give ggforce::geom_bspline(stat="bspline", n=100, type ="clamped", lineend ="butt",
        ''' na.rm=FALSE, inherit.aes=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim vScript As String = ""
                'check script
                vScript &= "ggforce::geom_bspline("

                'data
                If aes.Data <> "" Then
                    vScript &= "data=" & aes.DataFinal & ", "
                End If

                'aes
                Dim vaes As String = aes.GetAESProperties()
                If vaes <> "" Then
                    vScript &= "aes(" & vaes
                    If vScript.EndsWith(", ") = True Then
                        vScript = vScript.Substring(0, vScript.Length - 2)
                    End If
                    vScript &= "), "
                End If
                'non aes
                Dim vNonaes As String = aes.GetNonAESProperties()
                If vNonaes <> "" Then
                    vScript &= vNonaes
                End If

                vScript &= position.RCode
                If stat <> "" Then
                    vScript &= "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If n <> "" Then
                    vScript &= "n=" & n & ", "
                End If

                ' Skipped while empty, which is the default, so no arrow argument appears unless
                ' one is set.
                If arrow <> "" Then
                    vScript &= "arrow=" & arrow & ", "
                End If

                If type <> "" Then
                    ' The space before the equals sign is accepted by R, so type = and type= mean
                    ' the same argument.
                    vScript &= "type =" & type & ", "
                End If
                If lineend <> "" Then
                    vScript &= "lineend =" & lineend & ", "
                End If

                If na_rm = True Then
                    vScript &= "na.rm=TRUE, "
                Else
                    vScript &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then
                    vScript &= "show.legend=" & show_legend & ", "
                End If

                If inherit_aes = True Then
                    vScript &= "inherit.aes=TRUE, "
                Else
                    vScript &= "inherit.aes=FALSE, "
                End If


                ' Always fires, because inherit.aes is written unconditionally just above.
                If vScript.EndsWith(", ") = True Then
                    vScript = vScript.Substring(0, vScript.Length - 2)
                End If

                vScript &= ") + " & vbCrLf

                Return vScript
            End Get
        End Property


    End Class

    <Serializable()> _
    Partial Public Class geom_bspline_closed
        Public parent As DataClass.Plot 'laength menuju plot temp private
        Private m_IsEnabled As Boolean = True
        'aes
        Private m_aes As DataClass.geom_aes
        'setting
        Private m_position As New DataClass.ggPosition("identity")
        ''' <summary>
        ''' This default is written as stat="bspline" even though the call is geom_bspline_closed.
        ''' </summary>
        Private m_stat As String = "bspline"
        ''' <summary>
        ''' Written as n=100 unless cleared.
        ''' </summary>
        Private m_n As String = "100"

        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        ''' <summary>
        ''' Helper key is "bspline_closed"; RCode dereferences aes without a null check.
        ''' </summary>
        Public Sub New(ByVal par As DataClass.Plot)
            parent = par
            aes = New DataClass.geom_aes("bspline_closed", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_bspline_closed"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_bspline_closed.png"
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
                Return "Create closed b-spline shapes"
            End Get
        End Property

        Public Property aes() As DataClass.geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As DataClass.geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As DataClass.ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As DataClass.ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Public Property n() As String
            Get
                Return m_n
            End Get
            Set(ByVal value As String)
                m_n = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property


        ''' <summary>
        ''' Same steps as geom_bezier's RCode but names ggforce::geom_bspline_closed. Defaults with
        ''' no data, mappings or position text give ggforce::geom_bspline_closed(stat="bspline",
        ''' n=100, na.rm=FALSE, inherit.aes=TRUE) + and a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim vScript As String = ""
                'check script
                vScript &= "ggforce::geom_bspline_closed("

                'data
                If aes.Data <> "" Then
                    vScript &= "data=" & aes.DataFinal & ", "
                End If

                'aes
                Dim vaes As String = aes.GetAESProperties()
                If vaes <> "" Then
                    vScript &= "aes(" & vaes
                    If vScript.EndsWith(", ") = True Then
                        vScript = vScript.Substring(0, vScript.Length - 2)
                    End If
                    vScript &= "), "
                End If
                'non aes
                Dim vNonaes As String = aes.GetNonAESProperties()
                If vNonaes <> "" Then
                    vScript &= vNonaes
                End If

                vScript &= position.RCode
                ' Quoted by Chr(34), so the stored value must not already contain quotes or R
                ' would receive doubled ones.
                If stat <> "" Then
                    vScript &= "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If n <> "" Then
                    vScript &= "n=" & n & ", "
                End If

                If na_rm = True Then
                    vScript &= "na.rm=TRUE, "
                Else
                    vScript &= "na.rm=FALSE, "
                End If

                If show_legend <> "" Then
                    vScript &= "show.legend=" & show_legend & ", "
                End If

                If inherit_aes = True Then
                    vScript &= "inherit.aes=TRUE, "
                Else
                    vScript &= "inherit.aes=FALSE, "
                End If


                ' Removes the separator after inherit.aes, which is always the last piece written.
                If vScript.EndsWith(", ") = True Then
                    vScript = vScript.Substring(0, vScript.Length - 2)
                End If

                vScript &= ") + " & vbCrLf

                Return vScript
            End Get
        End Property

    End Class

    <Serializable()> _
    Partial Public Class geom_link
        Public parent As DataClass.Plot 'laength menuju plot temp private
        Private m_IsEnabled As Boolean = True
        'aes
        Private m_aes As DataClass.geom_aes
        'setting
        Private m_position As New DataClass.ggPosition("identity")
        ''' <summary>
        ''' Stored without quotes, in the same form that the other layers' RCode quotes when writing
        ''' stat=.
        ''' </summary>
        Private m_stat As String = "link"
        ''' <summary>
        ''' Number of points per link, kept as unvalidated text.
        ''' </summary>
        Private m_n As String = "100"
        ''' <summary>
        ''' Empty by default; when set it is a complete R expression.
        ''' </summary>
        Private m_arrow As String = ""
        ''' <summary>
        ''' Holds its own quotes, in the same form as the lineend of geom_arc and geom_bspline.
        ''' </summary>
        Private m_lineend As String = """butt"""

        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True


        ''' <summary>
        ''' Builds the helper with the key "link" and a reference to this layer.
        ''' </summary>
        Public Sub New(ByVal par As DataClass.Plot)
            parent = par
            aes = New DataClass.geom_aes("link", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_link"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_link.png"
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
                Return "Link points with paths"
            End Get
        End Property

        Public Property aes() As DataClass.geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal value As DataClass.geom_aes)
                m_aes = value
            End Set
        End Property

        Public Property position() As DataClass.ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As DataClass.ggPosition)
                m_position = value
            End Set
        End Property

        Public Property stat() As String
            Get
                Return m_stat
            End Get
            Set(ByVal value As String)
                m_stat = value
            End Set
        End Property

        Public Property n() As String
            Get
                Return m_n
            End Get
            Set(ByVal value As String)
                m_n = value
            End Set
        End Property

        Public Property arrow() As String
            Get
                Return m_arrow
            End Get
            Set(ByVal value As String)
                m_arrow = value
            End Set
        End Property

        Public Property lineend() As String
            Get
                Return m_lineend
            End Get
            Set(ByVal value As String)
                m_lineend = value
            End Set
        End Property

        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

    End Class

End Class
