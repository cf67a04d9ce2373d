' Builds ggplot2 statistic-layer calls as R source text from settings held in string and boolean
' properties. Each stat class owns a stat_geom in m_geom and a ggPosition in position. Its RCode
' getter concatenates "name=value, " fragments in a fixed order: data, an aes(...) block, m_geom's
' non-aes properties, the quoted geom name, position.RCode, stat-specific arguments, then na.rm,
' show.legend and inherit.aes. The final ", " is cut and ") + " plus a newline is appended. The
' constructors in stat_qq, stat_quantile, stat_smooth, stat_sum and stat_summary create m_geom and
' fill ComputedVariables. They must run before RCode is read, because RCode dereferences m_geom on
' every call.
Partial Public Class DataClass
    Partial Public Class stat_identity
        ''' <summary>
        ''' Public and replaceable at any time. RCode reads GetAESProperties, GetNonAESProperties
        ''' and Name from whatever instance is here at the moment of the call, so a Nothing value
        ''' makes the getter throw NullReferenceException.
        ''' </summary>
        Public m_geom As stat_geom

        ''' <summary>
        ''' Example: with x "wt", y "mpg", Data empty and both geom property strings empty, the
        ''' result is "stat_identity(aes(x=wt, y=mpg), geom=" plus the quoted geom name, then
        ''' position.RCode, then "na.rm=FALSE, inherit.aes=TRUE) + " and a newline, assuming default
        ''' na_rm and inherit_aes.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str &= "stat_identity("

                ' The test is on Data, not DataFinal, so a DataFilter with an empty Data writes no
                ' data argument at all. It does not write a subset of nothing.
                If (Data <> "") Then
                    str &= "data=" & DataFinal & ", "
                End If

                ' The aes block is written only when at least one mapping is non-empty, so a layer
                ' with no mappings gets no "aes()" at all. GetAESProperties is called separately
                ' in this test and again on the append, so each call must return the same text.
                If (x <> "") Or (y <> "") Or (m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (x <> "") Then
                        aes &= "x=" & x & ", "
                    End If

                    If (y <> "") Then
                        aes &= "y=" & y & ", "
                    End If

                    If (m_geom.GetAESProperties <> "") Then
                        aes &= m_geom.GetAESProperties
                    End If
                    ' This cuts the separator left by the last mapping before the paren closes.
                    ' For example, "aes(x=wt, y=mpg, " becomes "aes(x=wt, y=mpg" and then
                    ' "aes(x=wt, y=mpg), ". If GetAESProperties ends without ", ", nothing is cut.
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes &= "), "

                    str &= aes
                End If

                'Non-aes properties
                If (m_geom.GetNonAESProperties <> "") Then
                    ' This is appended outside the aes block and before geom=, so these geom
                    ' settings become top-level arguments of the stat call rather than mappings.
                    str &= m_geom.GetNonAESProperties
                End If

                ' The geom name is always written and wrapped in double quotes, so Name must be a
                ' bare geom name without its own quotes.
                str &= "geom=""" & m_geom.Name & """, "

                'position
                str &= position.RCode

                ' Both branches write the argument, so na.rm appears in every call even at its
                ' default of false.
                If (na_rm = True) Then
                    str &= "na.rm=TRUE, "
                Else
                    str &= "na.rm=FALSE, "
                End If

                ' show_legend is a string inserted unquoted, so it must already be valid R text.
                ' An empty value leaves the argument out entirely.
                If (show_legend <> "") Then
                    str &= "show.legend=" & show_legend & ", "
                End If

                ' inherit.aes is always the last fragment written, so the trim that follows always
                ' finds and removes its trailing ", ".
                If (inherit_aes = True) Then
                    str &= "inherit.aes=TRUE, "
                Else
                    str &= "inherit.aes=FALSE, "
                End If

                'remove last 2 chars
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                ' The closing paren, a plus and a newline leave the text ready to be followed by
                ' another layer term.
                str &= ") + " & vbNewLine
                Return str
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Serializable includes every field in the serialized graph, including parent, m_geom,
    ''' m_position and ComputedVariables, so those types must be serializable too.
    ''' </summary>
    <Serializable()> _
    Public Class stat_qq
        Public parent As Plot

        ''' <summary>
        ''' Defaults to enabled. No code in this class reads IsEnabled while building RCode, so
        ''' toggling it leaves the generated text unchanged.
        ''' </summary>
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "stat_qq"
            End Get
        End Property


        Public ReadOnly Property Image As String
            Get
                ' Every class in this file that defines Image returns this same resource path.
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
                Return "Calculation for quantile-quantile plot."
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property


        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property


        ''' <summary>
        ''' This wraps the data expression in subset() when a filter is set, and turns newlines in
        ''' the filter into spaces. For example, Data "df" with a two-line filter "cyl == 4 &amp;" /
        ''' "gear == 3" yields "subset(df, cyl == 4 &amp; gear == 3)". The call stays on one line.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If (DataFilter = "") Then
                    Return m_Data
                Else
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        ''' <summary>
        ''' sample is the only column mapping stat_qq writes. This class has no x or y, and RCode
        ''' puts sample inside aes() unquoted, so it must be an R expression such as a column name.
        ''' </summary>
        Private m_sample As String = ""
        Public Property sample As String
            Get
                Return m_sample
            End Get
            Set(value As String)
                m_sample = value
            End Set
        End Property


        ''' <summary>
        ''' Each instance gets its own ggPosition built with "identity". RCode appends that
        ''' position's RCode text unchanged, right after the geom name.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property


        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        Public m_geom As stat_geom

        ''' <summary>
        ''' The initializer gives each instance its own list, so entries added to one layer never
        ''' appear in another.
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' m_geom is created here before any RCode read. All three flags are cleared, unlike the
        ''' other constructors in this file, which set is_X_Applied and is_Y_Applied to True. The
        ''' computed-variable names are stored in their dotted ..name.. form.
        ''' </summary>
        Public Sub New()
            'geom
            m_geom = New DataClass.stat_geom("point")
            m_geom.is_X_Applied = False
            m_geom.is_Y_Applied = False
            m_geom.is_Z_applied = False

            'Computed variables
            ComputedVariables.Add("..sample..")
            ComputedVariables.Add("..theoretical..")
        End Sub

        ''' <summary>
        ''' The value is written unquoted, so it is passed to R as an expression. The default
        ''' "stats::qnorm" refers to the function through its namespace. Setting it to empty drops
        ''' the distribution argument.
        ''' </summary>
        Private m_distribution As String = "stats::qnorm"
        Public Property distribution As String
            Get
                Return m_distribution
            End Get
            Set(value As String)
                m_distribution = value
            End Set
        End Property

        ''' <summary>
        ''' This holds only the inside of a list() call, so RCode adds the wrapper itself.
        ''' </summary>
        Private m_dparams As String = ""
        Public Property dparams As String
            Get
                Return m_dparams
            End Get
            Set(value As String)
                m_dparams = value
            End Set
        End Property

        ''' <summary>
        ''' Trace with defaults and empty geom property strings: "stat_qq(geom=" plus the quoted
        ''' geom name, then position.RCode, then "distribution=stats::qnorm, na.rm=FALSE,
        ''' inherit.aes=TRUE) + ", where the trailing ", " after inherit.aes has been cut.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str &= "stat_qq("

                If (Data <> "") Then
                    str &= "data=" & DataFinal & ", "
                End If

                ' The aes block is opened when either sample or the geom's aes properties are
                ' non-empty. With both empty, no aes() is written.
                If (sample <> "") Or (m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (sample <> "") Then
                        aes &= "sample=" & sample & ", "
                    End If

                    If (m_geom.GetAESProperties <> "") Then
                        aes &= m_geom.GetAESProperties
                    End If
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes &= "), "

                    str &= aes
                End If

                'Non-aes properties
                If (m_geom.GetNonAESProperties <> "") Then
                    str &= m_geom.GetNonAESProperties
                End If

                str &= "geom=""" & m_geom.Name & """, "

                'position
                str &= position.RCode

                ' distribution and dparams are placed after the position text and before na.rm.
                ' Each is skipped when empty.
                If (distribution <> "") Then
                    str &= "distribution=" & distribution & ", "
                End If

                If (dparams <> "") Then
                    ' For example, dparams "mean=0, sd=1" becomes "dparams=list(mean=0, sd=1), ".
                    str &= "dparams=list(" & dparams & "), "
                End If

                If (na_rm = True) Then
                    str &= "na.rm=TRUE, "
                Else
                    str &= "na.rm=FALSE, "
                End If

                If (show_legend <> "") Then
                    str &= "show.legend=" & show_legend & ", "
                End If

                If (inherit_aes = True) Then
                    str &= "inherit.aes=TRUE, "
                Else
                    str &= "inherit.aes=FALSE, "
                End If

                'remove last 2 chars
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine
                Return str
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class stat_quantile
        ''' <summary>
        ''' Holds a reference to a Plot. Because the class is Serializable, that Plot is serialized
        ''' with the layer.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "stat_quantile"
            End Get
        End Property


        Public ReadOnly Property Image As String
            Get
                ' Same resource path as the other stat classes in this file.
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
                Return "Add quantile lines from a quantile regression."
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property


        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property


        Public ReadOnly Property DataFinal As String
            Get
                If (DataFilter = "") Then
                    Return m_Data
                Else
                    ' Same subset() wrapping as the other DataFinal getters. A filter "x > 0" on
                    ' Data "df" gives "subset(df, x > 0)".
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        ''' <summary>
        ''' x and y are written inside aes() unquoted, so each must be an R expression. An empty
        ''' value omits that mapping.
        ''' </summary>
        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        Public m_geom As stat_geom

        ''' <summary>
        ''' Separate per-instance list. The constructor adds a single name, "..quantile..".
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' This creates a "quantile" geom and sets is_X_Applied and is_Y_Applied to True, as
        ''' stat_smooth, stat_sum and stat_summary do. stat_qq leaves them False.
        ''' </summary>
        Public Sub New()
            'geom
            m_geom = New DataClass.stat_geom("quantile")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

            'Computed variables
            ComputedVariables.Add("..quantile..")
        End Sub

        ''' <summary>
        ''' This is stored as R vector source text and written unquoted. With the default, RCode
        ''' writes "quantiles=c(0.25, 0.5, 0.75), ". Clearing it omits the argument.
        ''' </summary>
        Private m_quantiles As String = "c(0.25, 0.5, 0.75)"
        Public Property quantiles As String
            Get
                Return m_quantiles
            End Get
            Set(value As String)
                m_quantiles = value
            End Set
        End Property

        ''' <summary>
        ''' The formula is written unquoted as an R formula, so the default produces "formula=y ~ x,
        ''' ".
        ''' </summary>
        Private m_formula As String = "y ~ x"
        Public Property formula As String
            Get
                Return m_formula
            End Get
            Set(value As String)
                m_formula = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike quantiles and formula, the method is wrapped in double quotes. The default
        ''' produces "method=\"rq\", ", so the value must be a bare name.
        ''' </summary>
        Private m_method As String = "rq"
        Public Property method As String
            Get
                Return m_method
            End Get
            Set(value As String)
                m_method = value
            End Set
        End Property

        ''' <summary>
        ''' This is the inner text of a list() call. For example, "weights=w" is written as
        ''' "method.args=list(weights=w), ".
        ''' </summary>
        Private m_method_args As String = ""
        Public Property method_args As String
            Get
                Return m_method_args
            End Get
            Set(value As String)
                m_method_args = value
            End Set
        End Property

        ''' <summary>
        ''' Stat-specific arguments come after position in the order quantiles, formula, method,
        ''' method.args. With defaults and empty geom strings the tail reads "quantiles=c(0.25, 0.5,
        ''' 0.75), formula=y ~ x, method=\"rq\", na.rm=FALSE, inherit.aes=TRUE) + ".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str &= "stat_quantile("

                If (Data <> "") Then
                    str &= "data=" & DataFinal & ", "
                End If

                ' Same rule as the other aes blocks: aes() appears only if x, y or the geom's aes
                ' properties give it content.
                If (x <> "") Or (y <> "") Or (m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (x <> "") Then
                        aes &= "x=" & x & ", "
                    End If

                    If (y <> "") Then
                        aes &= "y=" & y & ", "
                    End If

                    If (m_geom.GetAESProperties <> "") Then
                        aes &= m_geom.GetAESProperties
                    End If
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes &= "), "

                    str &= aes
                End If

                'Non-aes properties
                If (m_geom.GetNonAESProperties <> "") Then
                    str &= m_geom.GetNonAESProperties
                End If

                str &= "geom=""" & m_geom.Name & """, "

                'position
                str &= position.RCode

                If (quantiles <> "") Then
                    str &= "quantiles=" & quantiles & ", "
                End If

                If (formula <> "") Then
                    str &= "formula=" & formula & ", "
                End If

                If (method <> "") Then
                    ' Any non-empty method is quoted without further checks, so a value that
                    ' already contains quotes ends up double-quoted.
                    str &= "method=""" & method & """, "
                End If

                If (method_args <> "") Then
                    str &= "method.args=list(" & method_args & "), "
                End If

                If (na_rm = True) Then
                    str &= "na.rm=TRUE, "
                Else
                    str &= "na.rm=FALSE, "
                End If

                If (show_legend <> "") Then
                    str &= "show.legend=" & show_legend & ", "
                End If

                If (inherit_aes = True) Then
                    str &= "inherit.aes=TRUE, "
                Else
                    str &= "inherit.aes=FALSE, "
                End If

                'remove last 2 chars
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine
                Return str
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class stat_smooth
        ''' <summary>
        ''' Plot reference held by the layer and serialized with it.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "stat_smooth"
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
                ' This is a fixed tooltip string. No code in this class reads it.
                Return "Add a smoothed conditional mean."
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property


        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property


        Public ReadOnly Property DataFinal As String
            Get
                If (DataFilter = "") Then
                    Return m_Data
                Else
                    ' This builds the same subset(Data, filter) text as the other classes.
                    ' Newlines in the filter become single spaces.
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' Each smooth layer starts with its own "identity" ggPosition. Replacing it swaps the text
        ''' that RCode inserts after the geom name.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property


        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property


        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        Public m_geom As stat_geom

        ''' <summary>
        ''' Separate per-instance list. The constructor fills it with four names.
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' This creates a "smooth" geom with the X and Y flags set. It registers ..y.., ..ymin..,
        ''' ..ymax.. and ..se.. as computed variables.
        ''' </summary>
        Public Sub New()
            'geom
            m_geom = New DataClass.stat_geom("smooth")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

            'Computed variables
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..ymin..")
            ComputedVariables.Add("..ymax..")
            ComputedVariables.Add("..se..")
        End Sub

        ''' <summary>
        ''' This is empty by default, so no method argument is written and ggplot2 chooses the
        ''' smoother itself. When set, it is quoted like the quantile method, except rlm (see RCode).
        ''' </summary>
        Private m_method As String = ""
        Public Property method As String
            Get
                Return m_method
            End Get
            Set(value As String)
                m_method = value
            End Set
        End Property

        ''' <summary>
        ''' The formula is written unquoted, so the default appears as "formula=y ~ x, " whether or
        ''' not method is set.
        ''' </summary>
        Private m_formula As String = "y ~ x"
        Public Property formula As String
            Get
                Return m_formula
            End Get
            Set(value As String)
                m_formula = value
            End Set
        End Property

        ''' <summary>
        ''' A boolean, so RCode always writes se=TRUE or se=FALSE. It is never left out.
        ''' </summary>
        Private m_se As Boolean = True
        Public Property se As Boolean
            Get
                Return m_se
            End Get
            Set(value As Boolean)
                m_se = value
            End Set
        End Property

        ''' <summary>
        ''' n, span and level are strings written unquoted. Their non-empty defaults mean all three
        ''' appear in the default output. Clearing one removes only that argument.
        ''' </summary>
        Private m_n As String = "80"
        Public Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property

        ''' <summary>
        ''' This is written as "span=0.75, " by default. Any R numeric text is accepted as is.
        ''' </summary>
        Private m_span As String = "0.75"
        Public Property span As String
            Get
                Return m_span
            End Get
            Set(value As String)
                m_span = value
            End Set
        End Property

        ''' <summary>
        ''' Always written, as fullrange=TRUE or fullrange=FALSE.
        ''' </summary>
        Private m_fullrange As Boolean = False
        Public Property fullrange As Boolean
            Get
                Return m_fullrange
            End Get
            Set(value As Boolean)
                m_fullrange = value
            End Set
        End Property

        ''' <summary>
        ''' The default "0.95" is written as "level=0.95, ". It follows fullrange in the generated
        ''' call.
        ''' </summary>
        Private m_level As String = "0.95"
        Public Property level As String
            Get
                Return m_level
            End Get
            Set(value As String)
                m_level = value
            End Set
        End Property

        ''' <summary>
        ''' This is the inner text of list(). RCode writes it after level, as
        ''' "method.args=list(...)".
        ''' </summary>
        Private m_method_args As String = ""
        Public Property method_args As String
            Get
                Return m_method_args
            End Get
            Set(value As String)
                m_method_args = value
            End Set
        End Property

        ''' <summary>
        ''' The smoothing layer call puts method and formula right after the position. The smoother
        ''' options follow, then method.args wrapped in list(), and then the na.rm, legend and
        ''' inherit settings.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str &= "stat_smooth("

                If (Data <> "") Then
                    str &= "data=" & DataFinal & ", "
                End If

                ' The mapping block is built exactly as in stat_quantile: x, then y, then the
                ' geom's aes properties. A trailing ", " is cut before the closing paren.
                If (x <> "") Or (y <> "") Or (m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (x <> "") Then
                        aes &= "x=" & x & ", "
                    End If

                    If (y <> "") Then
                        aes &= "y=" & y & ", "
                    End If

                    If (m_geom.GetAESProperties <> "") Then
                        aes &= m_geom.GetAESProperties
                    End If
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes &= "), "

                    str &= aes
                End If

                'Non-aes properties
                If (m_geom.GetNonAESProperties <> "") Then
                    str &= m_geom.GetNonAESProperties
                End If

                ' The geom name is quoted and placed before the position text, ahead of every
                ' smoother option.
                str &= "geom=""" & m_geom.Name & """, "

                'position
                str &= position.RCode

                ' rlm lives in MASS, which the session doesn't attach, so it is written
                ' namespace-qualified, as geom_smooth writes it (method=MASS::rlm).
                If (method = "rlm") Then
                    str &= "method=MASS::rlm, "
                ElseIf (method <> "") Then
                    str &= "method=""" & method & """, "
                End If

                If (formula <> "") Then
                    str &= "formula=" & formula & ", "
                End If

                ' With defaults, the text after the position reads "formula=y ~ x, se=TRUE, n=80,
                ' span=0.75, fullrange=FALSE, level=0.95, na.rm=FALSE, inherit.aes=TRUE". The
                ' method is absent because it is empty by default.
                If (se = True) Then
                    str &= "se=TRUE, "
                Else
                    str &= "se=FALSE, "
                End If

                If (n <> "") Then
                    str &= "n=" & n & ", "
                End If

                If (span <> "") Then
                    str &= "span=" & span & ", "
                End If

                If (fullrange = True) Then
                    str &= "fullrange=TRUE, "
                Else
                    str &= "fullrange=FALSE, "
                End If

                If (level <> "") Then
                    str &= "level=" & level & ", "
                End If

                ' Skipped when empty, so no empty "method.args=list()" is ever produced.
                If (method_args <> "") Then
                    str &= "method.args=list(" & method_args & "), "
                End If

                If (na_rm = True) Then
                    str &= "na.rm=TRUE, "
                Else
                    str &= "na.rm=FALSE, "
                End If

                If (show_legend <> "") Then
                    str &= "show.legend=" & show_legend & ", "
                End If

                If (inherit_aes = True) Then
                    str &= "inherit.aes=TRUE, "
                Else
                    str &= "inherit.aes=FALSE, "
                End If

                'remove last 2 chars
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                ' inherit.aes is always the last fragment, so the trim above always removes its
                ' separator before ") + " and the newline are added.
                str &= ") + " & vbNewLine
                Return str
            End Get
        End Property
    End Class

    <Serializable()> _
    Public Class stat_sum
        ''' <summary>
        ''' Plot reference kept by the layer and included in serialization.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "stat_sum"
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
                ' This is a fixed description string, returned unchanged.
                Return "Count the number of observations at each location."
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property


        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property


        Public ReadOnly Property DataFinal As String
            Get
                If (DataFilter = "") Then
                    Return m_Data
                Else
                    ' This builds the same subset() expression as the other DataFinal getters,
                    ' with filter newlines flattened to spaces.
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' A fresh "identity" ggPosition for each instance. Its RCode is inserted between the geom
        ''' name and na.rm.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        Public m_geom As stat_geom

        ''' <summary>
        ''' Separate per-instance list. The constructor adds ..n.. and ..prop...
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' This uses a "point" geom like stat_qq, but sets the X and Y flags to True because this
        ''' class maps x and y.
        ''' </summary>
        Public Sub New()
            'geom
            m_geom = New DataClass.stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

            'Computed variables
            ComputedVariables.Add("..n..")
            ComputedVariables.Add("..prop..")
        End Sub

        ''' <summary>
        ''' There are no stat-specific arguments, so the position text is followed directly by
        ''' na.rm. Example with x "cty", y "hwy" and empty geom strings: "stat_sum(aes(x=cty,
        ''' y=hwy), geom=" plus the quoted name, the position text, then "na.rm=FALSE,
        ''' inherit.aes=TRUE) + ".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim str As String = ""
                str &= "stat_sum("

                If (Data <> "") Then
                    str &= "data=" & DataFinal & ", "
                End If

                If (x <> "") Or (y <> "") Or (m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (x <> "") Then
                        aes &= "x=" & x & ", "
                    End If

                    If (y <> "") Then
                        aes &= "y=" & y & ", "
                    End If

                    If (m_geom.GetAESProperties <> "") Then
                        aes &= m_geom.GetAESProperties
                    End If
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes &= "), "

                    str &= aes
                End If

                'Non-aes properties
                If (m_geom.GetNonAESProperties <> "") Then
                    str &= m_geom.GetNonAESProperties
                End If

                str &= "geom=""" & m_geom.Name & """, "

                'position
                str &= position.RCode

                If (na_rm = True) Then
                    str &= "na.rm=TRUE, "
                Else
                    str &= "na.rm=FALSE, "
                End If

                ' An empty show_legend writes nothing. Any other value is inserted unquoted.
                If (show_legend <> "") Then
                    str &= "show.legend=" & show_legend & ", "
                End If

                If (inherit_aes = True) Then
                    str &= "inherit.aes=TRUE, "
                Else
                    str &= "inherit.aes=FALSE, "
                End If

                'remove last 2 chars
                If str.EndsWith(", ") Then str = str.Substring(0, str.Length - 2)
                str &= ") + " & vbNewLine
                Return str
            End Get
        End Property
    End Class

    <Serializable()> _
    Partial Public Class stat_summary
        ''' <summary>
        ''' Plot reference held by the summary layer. It is serialized because the class is
        ''' Serializable.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property Text As String
            Get
                Return "stat_summary"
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
                ' This is a fixed tooltip text.
                Return "Summarise y values at unique x."
            End Get
        End Property

        Private m_DataFilter As String = ""
        Public Property DataFilter As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property


        Private m_Data As String = ""
        Public Property Data As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property


        Public ReadOnly Property DataFinal As String
            Get
                If (DataFilter = "") Then
                    Return m_Data
                Else
                    ' Same rule as elsewhere: an empty DataFilter returns Data unchanged,
                    ' otherwise it returns "subset(Data, filter)" on one line.
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
            End Get
        End Property

        Private m_x As String = ""
        Public Property x As String
            Get
                Return m_x
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property

        ''' <summary>
        ''' A per-instance "identity" ggPosition, created by the field initializer before the
        ''' constructor body runs.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")
        Public Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Private m_na_rm As Boolean = False
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = ""
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        Public m_geom As stat_geom

        ''' <summary>
        ''' Separate per-instance list. The constructor adds three names.
        ''' </summary>
        Public ComputedVariables As List(Of String) = New List(Of String)

        ''' <summary>
        ''' This creates a "pointrange" geom with the X and Y flags set. It registers ..y..,
        ''' ..ymin.. and ..ymax.. as computed variables.
        ''' </summary>
        Public Sub New()
            'geom
            m_geom = New DataClass.stat_geom("pointrange")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

            'Computed variables
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..ymin..")
            ComputedVariables.Add("..ymax..")
        End Sub

        ''' <summary>
        ''' fun_data and the fun_ settings below all start empty. Their setters store the text
        ''' exactly as given, with no checks.
        ''' </summary>
        Private m_fun_data As String = ""
        Public Property fun_data As String
            Get
                Return m_fun_data
            End Get
            Set(value As String)
                m_fun_data = value
            End Set
        End Property

        Private m_fun_y As String = ""
        Public Property fun_y As String
            Get
                Return m_fun_y
            End Get
            Set(value As String)
                m_fun_y = value
            End Set
        End Property

        Private m_fun_ymin As String = ""
        Public Property fun_ymin As String
            Get
                Return m_fun_ymin
            End Get
            Set(value As String)
                m_fun_ymin = value
            End Set
        End Property

        Private m_fun_ymax As String = ""
        Public Property fun_ymax As String
            Get
                Return m_fun_ymax
            End Get
            Set(value As String)
                m_fun_ymax = value
            End Set
        End Property

        ''' <summary>
        ''' This is a plain string with an empty default, kept like the other fun_ settings.
        ''' </summary>
        Private m_fun_args As String = ""
        Public Property fun_args As String
            Get
                Return m_fun_args
            End Get
            Set(value As String)
                m_fun_args = value
            End Set
        End Property
    End Class


End Class
