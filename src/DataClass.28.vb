' Builds R source text for qqplotr and ggforce statistical layers that are added to a ggplot2
' plot. Each nested class stores user-set layer arguments, mostly as strings that hold R
' expressions. Its read-only RCode property assembles them into one package-qualified call that
' ends in " + " and a newline, so successive layers can be chained. DataFinal wraps the data
' expression in subset() when a filter is present. Each constructor creates the stat_geom that
' RCode reads, so an instance must be built through New before RCode is used.
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class DataClass

#Region "qqplotr"

    Partial Public Class stat_pp_point
        ''' <summary>
        ''' Backing fields for a qqplotr P-P point layer. String fields hold R expressions that
        ''' RCode inserts verbatim, so a value meant as an R string must carry its own quotes, as
        ''' the distribution default does.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_sample As String = ""
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' The doubled quotes make the stored text "norm" with its quotes, so RCode emits
        ''' distribution="norm". Setting the field to an empty string drops the argument from the
        ''' call entirely.
        ''' </summary>
        Private m_distribution As String = """norm"""
        ''' <summary>
        ''' Emitted as dparams=list() by default. An empty string omits the argument.
        ''' </summary>
        Private m_dparams As String = "list()"
        ''' <summary>
        ''' Unlike the string fields, this Boolean is always emitted, as detrend=TRUE or
        ''' detrend=FALSE.
        ''' </summary>
        Private m_detrend As Boolean = False

#Region "Variables for Autocomplete"
        ''' <summary>
        ''' Computed-variable names in ggplot2's ..name.. form, filled by the constructor for
        ''' autocomplete. Each instance gets its own list, so adding to one layer's list does not
        ''' affect another.
        ''' </summary>
        Public ComputedVariables As New List(Of String)()
#End Region

        ''' <summary>
        ''' RCode appends position.RCode without adding any comma of its own. Whatever follows it in
        ''' the call starts directly after that text.
        ''' </summary>
        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Always written, as na.rm=TRUE or na.rm=FALSE, even when left at the default.
        ''' </summary>
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string rather than a Boolean so it can be left empty, which omits show.legend.
        ''' Any R value typed here is inserted unchanged.
        ''' </summary>
        Public Property show_legend() As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal value As String)
                m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Always written as inherit.aes=TRUE or FALSE. Because it is the last argument, the call
        ''' text always ends with ", " before the final trim.
        ''' </summary>
        Public Property inherit_aes() As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        Public Property distribution() As String
            Get
                Return m_distribution
            End Get
            Set(value As String)
                m_distribution = value
            End Set
        End Property

        Public Property dparams() As String
            Get
                Return m_dparams
            End Get
            Set(value As String)
                m_dparams = value
            End Set
        End Property

        Public Property detrend() As Boolean
            Get
                Return m_detrend
            End Get
            Set(value As Boolean)
                m_detrend = value
            End Set
        End Property

        ''' <summary>
        ''' Sets up the geom named point, which RCode writes as geom="point". It also clears the
        ''' geom's five applied flags before any RCode call reads m_geom.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("point")
            m_geom.is_X_Applied = False
            m_geom.is_Y_Applied = False
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False
            ' These two names are what this layer offers to autocomplete. They are added once per
            ' instance.
            ComputedVariables.Add("..theoretical..")
            ComputedVariables.Add("..sample..")
        End Sub

        ''' <summary>
        ''' Builds the call in a fixed order: data, aes, geom properties, geom name, position, stat
        ''' arguments, na.rm, show.legend, inherit.aes. Each part ends in ", " and the last one is
        ''' trimmed at the end.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result & "qqplotr::stat_pp_point ("
                ' The data argument is only written when Data is set. DataFinal may then wrap it
                ' in subset().
                If Not Data = "" Then
                    result = result & "data=" & DataFinal & ", "
                End If
                ' VB's Or evaluates both sides, and GetAESProperties is read again below. It has
                ' to return the same text on each call for this test and the later append to
                ' agree.
                If Not sample = "" Or Not m_geom.GetAESProperties = "" Then
                    Dim aes As String = "aes("
                    If Not sample = "" Then
                        aes = aes & "sample=" & sample & ", "
                    End If
                    If Not m_geom.GetAESProperties = "" Then
                        aes = aes & m_geom.GetAESProperties
                    End If
                    ' Example: with sample="y" and no geom aesthetics, aes is "aes(sample=y, ".
                    ' The trim makes it "aes(sample=y", and the next line gives "aes(sample=y), ".
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes & "), "
                    result = result & aes
                End If
                If Not m_geom.GetNonAESProperties = "" Then
                    result = result & m_geom.GetNonAESProperties
                End If

                ' The geom name is always written, quoted, whatever the other settings are.
                result = result & "geom=""" & m_geom.Name & """, "
                result = result & position.RCode
                If Not distribution = "" Then
                    result = result & "distribution=" & distribution & ", "
                End If
                If Not dparams = "" Then
                    result = result & "dparams=" & dparams & ", "
                End If
                ' Both branches append, so detrend always appears in the output.
                If detrend = True Then
                    result = result & "detrend=TRUE, "
                Else
                    result = result & "detrend=FALSE, "
                End If
                If na_rm = True Then
                    result = result & "na.rm=TRUE, "
                Else
                    result = result & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    result = result & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes = True Then
                    result = result & "inherit.aes=TRUE, "
                Else
                    result = result & "inherit.aes=FALSE, "
                End If

                ' Since inherit.aes is always appended last, the result always ends in ", " here,
                ' and this trim always removes it before the closing parenthesis.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                ' The trailing " + " and newline let the caller concatenate layer after layer onto
                ' a ggplot expression.
                result = result & ") + " & vbNewLine
                Return result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Qqplotr confidence-band layer. It has the shared layer fields plus the band-specific qtype,
    ''' qprobs, bandType, B, conf, mu and sigma.
    ''' </summary>
    <Serializable()> _
    Public Class stat_qq_band
        Public parent As DataClass.Plot
        ''' <summary>
        ''' Only stored and returned through IsEnabled; RCode does not consult it.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_sample As String = ""
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Private m_distribution As String = """norm"""
        Private m_dparams As String = "list()"
        ''' <summary>
        ''' Sent as qtype=7 unless cleared. The value is passed to R as typed.
        ''' </summary>
        Private m_qtype As String = "7"
        ''' <summary>
        ''' R vector text, emitted unchanged as qprobs=c(0.25, 0.75).
        ''' </summary>
        Private m_qprobs As String = "c(0.25, 0.75)"
        ''' <summary>
        ''' Stored with its R quotes, so RCode emits bandType="normal".
        ''' </summary>
        Private m_bandType As String = """normal"""
        ''' <summary>
        ''' Text, not a number, so an empty string can omit B= from the call. Any R expression is
        ''' accepted.
        ''' </summary>
        Private m_B As String = "1000"
        ''' <summary>
        ''' Emitted as conf=0.95 by default.
        ''' </summary>
        Private m_conf As String = "0.95"
        ''' <summary>
        ''' Empty by default, so mu= and sigma= are left out of the call until a value is entered.
        ''' </summary>
        Private m_mu As String = ""
        Private m_sigma As String = ""
        Private m_detrend As Boolean = False
        ''' <summary>
        ''' Public and created in the constructor. RCode reads its AES properties, non-AES
        ''' properties and Name.
        ''' </summary>
        Public m_geom As stat_geom

#Region "Variables for Autocomplete"
        ''' <summary>
        ''' Filled with ..x.., ..lower.. and ..upper.. by the constructor.
        ''' </summary>
        Public ComputedVariables As New List(Of String)()
#End Region

        ''' <summary>
        ''' A fixed identifier without the qqplotr:: prefix that RCode adds.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return "stat_qq_band"
            End Get
        End Property

        ''' <summary>
        ''' Returns the same image path as the other layer classes with an Image property here.
        ''' </summary>
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed descriptive text; it does not affect the generated R code.
        ''' </summary>
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Quantile-quantile confidence bands"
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
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Example: Data="df" with DataFilter="age &gt; 3" gives "subset(df, age &gt; 3)". With an
        ''' empty filter it returns Data unchanged, even when Data is empty.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                Dim result As String
                If DataFilter = "" Then
                    result = m_Data
                Else
                    ' Only the vbNewLine sequence (carriage return plus line feed) is replaced by
                    ' a space, so a multi-line filter becomes one line inside subset().
                    result = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Written inside aes() as sample=, the only data mapping this layer builds itself.
        ''' </summary>
        Public Property sample() As String
            Get
                Return m_sample
            End Get
            Set(ByVal value As String)
                m_sample = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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

        Public Property distribution() As String
            Get
                Return m_distribution
            End Get
            Set(value As String)
                m_distribution = value
            End Set
        End Property

        Public Property dparams() As String
            Get
                Return m_dparams
            End Get
            Set(value As String)
                m_dparams = value
            End Set
        End Property

        Public Property qtype() As String
            Get
                Return m_qtype
            End Get
            Set(value As String)
                m_qtype = value
            End Set
        End Property

        Public Property qprobs() As String
            Get
                Return m_qprobs
            End Get
            Set(value As String)
                m_qprobs = value
            End Set
        End Property

        Public Property bandType() As String
            Get
                Return m_bandType
            End Get
            Set(value As String)
                m_bandType = value
            End Set
        End Property

        ''' <summary>
        ''' An empty string omits B= from the call. Otherwise the text is written unchanged.
        ''' </summary>
        Public Property B() As String
            Get
                Return m_B
            End Get
            Set(value As String)
                m_B = value
            End Set
        End Property

        Public Property conf() As String
            Get
                Return m_conf
            End Get
            Set(value As String)
                m_conf = value
            End Set
        End Property

        Public Property mu() As String
            Get
                Return m_mu
            End Get
            Set(value As String)
                m_mu = value
            End Set
        End Property

        Public Property sigma() As String
            Get
                Return m_sigma
            End Get
            Set(value As String)
                m_sigma = value
            End Set
        End Property

        Public Property detrend() As Boolean
            Get
                Return m_detrend
            End Get
            Set(value As Boolean)
                m_detrend = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the ribbon geom, which RCode writes as geom="ribbon". The applied flags are cleared
        ''' before any RCode call reads m_geom.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("ribbon")
            m_geom.is_X_Applied = False
            m_geom.is_Y_Applied = False
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..lower..")
            ComputedVariables.Add("..upper..")
        End Sub

        ''' <summary>
        ''' Follows the same argument order as stat_pp_point, inserting the band arguments after
        ''' dparams: qtype, qprobs, bandType, B, conf, mu, sigma, then detrend.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result & "qqplotr::stat_qq_band("
                If Not Data = "" Then
                    result = result & "data=" & DataFinal & ", "
                End If
                ' Opens aes() when either sample or a geom aesthetic is present. With neither set,
                ' no aes() is written at all.
                If Not sample = "" Or Not m_geom.GetAESProperties = "" Then
                    Dim aes As String = "aes("
                    If Not sample = "" Then
                        aes = aes & "sample=" & sample & ", "
                    End If
                    If Not m_geom.GetAESProperties = "" Then
                        aes = aes & m_geom.GetAESProperties
                    End If
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes & "), "
                    result = result & aes
                End If
                ' Geom settings outside aes() are appended as returned. This code adds no
                ' separator, so the next argument follows directly after that text.
                If Not m_geom.GetNonAESProperties = "" Then
                    result = result & m_geom.GetNonAESProperties
                End If

                result = result & "geom=""" & m_geom.Name & """, "
                result = result & position.RCode
                If Not distribution = "" Then
                    result = result & "distribution=" & distribution & ", "
                End If
                If Not dparams = "" Then
                    result = result & "dparams=" & dparams & ", "
                End If
                ' Each optional argument below is skipped when its text is empty, so clearing a
                ' field makes R use its own default.
                If Not qtype = "" Then
                    result = result & "qtype=" & qtype & ", "
                End If
                If Not qprobs = "" Then
                    result = result & "qprobs=" & qprobs & ", "
                End If
                If Not bandType = "" Then
                    result = result & "bandType=" & bandType & ", "
                End If
                If Not B = "" Then
                    result = result & "B=" & B & ", "
                End If
                If Not conf = "" Then
                    result = result & "conf=" & conf & ", "
                End If
                ' With mu="0" and sigma="1", this adds "mu=0, sigma=1, ". With both left empty,
                ' nothing is added.
                If Not mu = "" Then
                    result = result & "mu=" & mu & ", "
                End If
                If Not sigma = "" Then
                    result = result & "sigma=" & sigma & ", "
                End If
                If detrend = True Then
                    result = result & "detrend=TRUE, "
                Else
                    result = result & "detrend=FALSE, "
                End If
                If na_rm = True Then
                    result = result & "na.rm=TRUE, "
                Else
                    result = result & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    result = result & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes = True Then
                    result = result & "inherit.aes=TRUE, "
                Else
                    result = result & "inherit.aes=FALSE, "
                End If

                ' The final ", " comes from inherit.aes, so this trim always applies before ") + "
                ' is appended.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                result = result & ") + " & vbNewLine
                Return result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Qqplotr reference-line layer. Its arguments are those of stat_qq_band without bandType, B,
    ''' conf, mu and sigma.
    ''' </summary>
    <Serializable()> _
    Public Class stat_qq_line
        Public parent As DataClass.Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_sample As String = ""
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Emitted with its R quotes as distribution="norm".
        ''' </summary>
        Private m_distribution As String = """norm"""
        Private m_dparams As String = "list()"
        ''' <summary>
        ''' The defaults 7 and c(0.25, 0.75) are written as qtype=7 and qprobs=c(0.25, 0.75).
        ''' </summary>
        Private m_qtype As String = "7"
        Private m_qprobs As String = "c(0.25, 0.75)"
        Private m_detrend As Boolean = False
        Public m_geom As stat_geom

#Region "Variables for Autocomplete"
        ''' <summary>
        ''' Holds ..xline.. and ..yline.. after construction.
        ''' </summary>
        Public ComputedVariables As New List(Of String)()
#End Region

        Public ReadOnly Property Text() As String
            Get
                Return "stat_qq_line"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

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
                Return "Quantile-quantile lines"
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
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as stat_qq_band: an empty filter returns Data as is. Otherwise the data goes
        ''' into subset() with line breaks flattened.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                Dim result As String
                If DataFilter = "" Then
                    result = m_Data
                Else
                    result = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return result
            End Get
        End Property

        Public Property sample() As String
            Get
                Return m_sample
            End Get
            Set(ByVal value As String)
                m_sample = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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

        Public Property distribution() As String
            Get
                Return m_distribution
            End Get
            Set(value As String)
                m_distribution = value
            End Set
        End Property

        Public Property dparams() As String
            Get
                Return m_dparams
            End Get
            Set(value As String)
                m_dparams = value
            End Set
        End Property

        Public Property qtype() As String
            Get
                Return m_qtype
            End Get
            Set(value As String)
                m_qtype = value
            End Set
        End Property

        Public Property qprobs() As String
            Get
                Return m_qprobs
            End Get
            Set(value As String)
                m_qprobs = value
            End Set
        End Property

        Public Property detrend() As Boolean
            Get
                Return m_detrend
            End Get
            Set(value As Boolean)
                m_detrend = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the path geom, so RCode writes geom="path". All five applied flags are set to
        ''' False.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("path")
            m_geom.is_X_Applied = False
            m_geom.is_Y_Applied = False
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..xline..")
            ComputedVariables.Add("..yline..")
        End Sub

        ''' <summary>
        ''' Unlike stat_qq_band, there is no space between stat_qq_band( and its first argument...
        ''' rather, the prefix here is "qqplotr::stat_qq_line (" with a space before the
        ''' parenthesis, which R accepts.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result & "qqplotr::stat_qq_line ("
                If Not Data = "" Then
                    result = result & "data=" & DataFinal & ", "
                End If
                ' The sample mapping and any geom aesthetics share one aes() call. The sample
                ' mapping always comes first.
                If Not sample = "" Or Not m_geom.GetAESProperties = "" Then
                    Dim aes As String = "aes("
                    If Not sample = "" Then
                        aes = aes & "sample=" & sample & ", "
                    End If
                    If Not m_geom.GetAESProperties = "" Then
                        aes = aes & m_geom.GetAESProperties
                    End If
                    ' Removes only a single trailing ", ". If the geom aesthetics text ends
                    ' differently, it is kept as is.
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes & "), "
                    result = result & aes
                End If
                If Not m_geom.GetNonAESProperties = "" Then
                    result = result & m_geom.GetNonAESProperties
                End If

                result = result & "geom=""" & m_geom.Name & """, "
                result = result & position.RCode
                If Not distribution = "" Then
                    result = result & "distribution=" & distribution & ", "
                End If
                If Not dparams = "" Then
                    result = result & "dparams=" & dparams & ", "
                End If
                ' Stat arguments are written in the order qtype then qprobs, each only when
                ' non-empty.
                If Not qtype = "" Then
                    result = result & "qtype=" & qtype & ", "
                End If
                If Not qprobs = "" Then
                    result = result & "qprobs=" & qprobs & ", "
                End If
                If detrend = True Then
                    result = result & "detrend=TRUE, "
                Else
                    result = result & "detrend=FALSE, "
                End If
                If na_rm = True Then
                    result = result & "na.rm=TRUE, "
                Else
                    result = result & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    result = result & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes = True Then
                    result = result & "inherit.aes=TRUE, "
                Else
                    result = result & "inherit.aes=FALSE, "
                End If

                ' The trailing ", " always comes from inherit.aes, so it is always removed here.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                result = result & ") + " & vbNewLine
                Return result
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Qqplotr Q-Q point layer. It has the same fields as stat_qq_line and the same computed
    ''' variables as stat_pp_point.
    ''' </summary>
    <Serializable()> _
    Public Class stat_qq_point
        Public parent As DataClass.Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_sample As String = ""
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Private m_distribution As String = """norm"""
        Private m_dparams As String = "list()"
        Private m_qtype As String = "7"
        Private m_qprobs As String = "c(0.25, 0.75)"
        ''' <summary>
        ''' Always emitted as detrend=TRUE or FALSE.
        ''' </summary>
        Private m_detrend As Boolean = False
        Public m_geom As stat_geom

#Region "Variables for Autocomplete"
        ''' <summary>
        ''' Holds ..theoretical.. and ..sample.. after construction.
        ''' </summary>
        Public ComputedVariables As New List(Of String)()
#End Region

        Public ReadOnly Property Text() As String
            Get
                Return "stat_qq_point"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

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
                Return "Quantile-quantile points"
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
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Example: Data="d", DataFilter="g == 1" &amp; vbNewLine &amp; "&amp; v &gt; 0" gives
        ''' "subset(d, g == 1 &amp; v &gt; 0)".
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                Dim result As String
                If DataFilter = "" Then
                    result = m_Data
                Else
                    result = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return result
            End Get
        End Property

        Public Property sample() As String
            Get
                Return m_sample
            End Get
            Set(ByVal value As String)
                m_sample = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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

        Public Property distribution() As String
            Get
                Return m_distribution
            End Get
            Set(value As String)
                m_distribution = value
            End Set
        End Property

        Public Property dparams() As String
            Get
                Return m_dparams
            End Get
            Set(value As String)
                m_dparams = value
            End Set
        End Property

        Public Property qtype() As String
            Get
                Return m_qtype
            End Get
            Set(value As String)
                m_qtype = value
            End Set
        End Property

        Public Property qprobs() As String
            Get
                Return m_qprobs
            End Get
            Set(value As String)
                m_qprobs = value
            End Set
        End Property

        Public Property detrend() As Boolean
            Get
                Return m_detrend
            End Get
            Set(value As Boolean)
                m_detrend = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the point geom with every applied flag cleared. RCode relies on m_geom being set
        ''' here.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("point")
            m_geom.is_X_Applied = False
            m_geom.is_Y_Applied = False
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..theoretical..")
            ComputedVariables.Add("..sample..")
        End Sub

        ''' <summary>
        ''' Writes qqplotr::stat_qq_point( with no space, then the arguments in the same order as
        ''' stat_qq_line.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result & "qqplotr::stat_qq_point("
                If Not Data = "" Then
                    result = result & "data=" & DataFinal & ", "
                End If
                ' Both operands of Or are evaluated, so GetAESProperties is called once here and
                ' again at the append. It needs to give the same text each time.
                If Not sample = "" Or Not m_geom.GetAESProperties = "" Then
                    Dim aes As String = "aes("
                    If Not sample = "" Then
                        aes = aes & "sample=" & sample & ", "
                    End If
                    If Not m_geom.GetAESProperties = "" Then
                        aes = aes & m_geom.GetAESProperties
                    End If
                    ' Example: sample="v" and geom aesthetics "colour=g, " give "aes(sample=v,
                    ' colour=g, ". The trim and the closing step turn that into "aes(sample=v,
                    ' colour=g), ".
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes & "), "
                    result = result & aes
                End If
                If Not m_geom.GetNonAESProperties = "" Then
                    result = result & m_geom.GetNonAESProperties
                End If

                ' Writes geom="point". A name containing a double quote would end the R string
                ' early, because no escaping is applied.
                result = result & "geom=""" & m_geom.Name & """, "
                result = result & position.RCode
                If Not distribution = "" Then
                    result = result & "distribution=" & distribution & ", "
                End If
                If Not dparams = "" Then
                    result = result & "dparams=" & dparams & ", "
                End If
                If Not qtype = "" Then
                    result = result & "qtype=" & qtype & ", "
                End If
                If Not qprobs = "" Then
                    result = result & "qprobs=" & qprobs & ", "
                End If
                If detrend = True Then
                    result = result & "detrend=TRUE, "
                Else
                    result = result & "detrend=FALSE, "
                End If
                If na_rm = True Then
                    result = result & "na.rm=TRUE, "
                Else
                    result = result & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    result = result & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes = True Then
                    result = result & "inherit.aes=TRUE, "
                Else
                    result = result & "inherit.aes=FALSE, "
                End If

                ' With defaults, sample="v", no geom properties and no Data, the text before the
                ' position part is qqplotr::stat_qq_point(aes(sample=v), geom="point", . Then
                ' distribution="norm", dparams=list(), qtype=7, qprobs=c(0.25, 0.75),
                ' detrend=FALSE, na.rm=FALSE and inherit.aes=TRUE follow, and this trim ends the
                ' string before ") + ".
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                result = result & ") + " & vbNewLine
                Return result
            End Get
        End Property
    End Class

#End Region

#Region "ggforce"

    ''' <summary>
    ''' Ggforce Bezier curve layer. It maps x and y instead of sample, and its only stat argument is
    ''' n.
    ''' </summary>
    <Serializable()> _
    Public Class stat_bezier
        Public parent As DataClass.Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Emitted as n=100 unless cleared. An empty string omits n=.
        ''' </summary>
        Private m_n As String = "100"
        Public m_geom As stat_geom

#Region "Variables for Autocomplete"
        ''' <summary>
        ''' Holds ..x.., ..y.. and ..index.. after construction.
        ''' </summary>
        Public ComputedVariables As New List(Of String)()
#End Region

        Public ReadOnly Property Text() As String
            Get
                Return "stat_bezier"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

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
                Return "Create quadratic or cubic bezier curves"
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
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Returns Data alone when there is no filter. Otherwise it returns subset(Data, filter),
        ''' with vbNewLine turned into spaces.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                Dim result As String
                If DataFilter = "" Then
                    result = m_Data
                Else
                    result = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Written inside aes() as x= when non-empty.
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
        ''' Written inside aes() as y= when non-empty, after x.
        ''' </summary>
        Public Property y() As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property

        Public Property position() As ggPosition
            Get
                Return m_position
            End Get
            Set(ByVal value As ggPosition)
                m_position = value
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
        ''' Text rather than an integer, so any R expression is passed through, and empty means
        ''' omitted.
        ''' </summary>
        Public Property n() As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the path geom. Unlike the qqplotr layers, it leaves the X and Y applied flags True
        ''' while clearing Ymin, Ymax and Z.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("path")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..index..")
        End Sub

        ''' <summary>
        ''' Assembles ggforce::stat_bezier( in the same overall order as the qqplotr layers, with n
        ''' as the only stat argument.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result & "ggforce::stat_bezier("
                If Not Data = "" Then
                    result = result & "data=" & DataFinal & ", "
                End If
                ' aes() is opened if any of x, y or the geom aesthetics is present. Each piece
                ' added inside it ends with ", " until the trim below.
                If Not x = "" Or Not y = "" Or Not m_geom.GetAESProperties = "" Then
                    Dim aes As String = "aes("
                    If Not x = "" Then
                        aes = aes & "x=" & x & ", "
                    End If
                    If Not y = "" Then
                        aes = aes & "y=" & y & ", "
                    End If
                    If Not m_geom.GetAESProperties = "" Then
                        aes = aes & m_geom.GetAESProperties
                    End If
                    ' Example: x="px", y="" gives "aes(x=px, " which is trimmed to "aes(x=px" and
                    ' then closed as "aes(x=px), ".
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes & "), "
                    result = result & aes
                End If
                If Not m_geom.GetNonAESProperties = "" Then
                    result = result & m_geom.GetNonAESProperties
                End If

                result = result & "geom=""" & m_geom.Name & """, "
                result = result & position.RCode
                ' Only written when n has text. The default gives "n=100, ".
                If Not n = "" Then
                    result = result & "n=" & n & ", "
                End If
                If na_rm = True Then
                    result = result & "na.rm=TRUE, "
                Else
                    result = result & "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    result = result & "show.legend=" & show_legend & ", "
                End If
                If inherit_aes = True Then
                    result = result & "inherit.aes=TRUE, "
                Else
                    result = result & "inherit.aes=FALSE, "
                End If

                ' As in the other layers, inherit.aes always leaves a trailing ", ", which this
                ' line removes.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                result = result & ") + " & vbNewLine
                Return result
            End Get
        End Property
    End Class

    <Serializable()> _
    Partial Public Class stat_bspline
        ''' <summary>
        ''' Ggforce B-spline layer. This part adds display properties, data handling and the x
        ''' mapping.
        ''' </summary>
        Public parent As DataClass.Plot
        Public m_geom As stat_geom

#Region "Variables for Autocomplete"
#End Region

        ''' <summary>
        ''' A fixed identifier that does not include the ggforce:: prefix.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return "stat_bspline"
            End Get
        End Property

        ''' <summary>
        ''' The same image path as the other layer classes in this file.
        ''' </summary>
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' Wraps m_IsEnabled; nothing in this part reads it.
        ''' </summary>
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed descriptive text, separate from any generated R code.
        ''' </summary>
        Public ReadOnly Property ToolTip() As String
            Get
                Return "B-splines based on control points"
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
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' An empty DataFilter returns m_Data as is. Otherwise the result is subset(m_Data, filter)
        ''' with vbNewLine replaced by spaces, the same rule as in the other layers.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                Dim result As String
                If DataFilter = "" Then
                    result = m_Data
                Else
                    result = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbNewLine, " ") & ")"
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Wraps m_x. Like x in stat_bezier, it is the column expression for the horizontal
        ''' aesthetic.
        ''' </summary>
        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

    End Class

#End Region

End Class
