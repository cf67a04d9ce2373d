' Defines two point-layer classes whose RCode produces calls to ggbeeswarm::geom_beeswarm and
' ggbeeswarm::geom_quasirandom. Each constructor links a new geom_aes to its layer. RCode
' concatenates data, aes mapping, fixed aesthetics, stat, the layer's own options, and then na.rm,
' show.legend and inherit.aes as "name=value, " fragments. It trims the last separator and ends
' with ") + " and a newline. Option strings are R source: text literals carry their own quotes,
' numbers and NULL are bare, and an empty string drops the argument.
Imports System
Imports System.Math
Imports System.ComponentModel

Partial Public Class DataClass
#Region "Plot Layers"

    ''' <summary>
    ''' Settings and R code generation for one ggbeeswarm::geom_beeswarm layer.
    ''' </summary>
    <Serializable()>
    Public Class geom_beeswarm
        Public parent As Plot
        Sub New(ByVal par As Plot)
            MyBase.New()
            parent = par
            ' Gives the aes helper the key "beeswarm" and this layer. RCode dereferences aes, so
            ' it must stay non-null.
            aes = New geom_aes("beeswarm", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_beeswarm"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_beeswarm.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Points, jittered to reduce overplotting using the beeswarm package"
            End Get
        End Property
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
        End Property
        Private m_aes As geom_aes
        Public Property position As ggPosition 'Position adjustment, either as a string, or the result of a call to a position adjustment function.
            Get
                Return m_position
            End Get
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
        End Property
        ''' <summary>
        ''' The position starts from an empty name rather than the "identity" used by the mark
        ''' layers.
        ''' </summary>
        Private m_position As New ggPosition("")
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal Value As String)
                m_stat = Value
            End Set
        End Property
        ''' <summary>
        ''' A bare name that RCode wraps in quotes, producing stat="identity".
        ''' </summary>
        Private m_stat As String = "identity"
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
        End Property
        Private m_na_rm As Boolean = False
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
        End Property
        Private m_show_legend As String = ""
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
        End Property
        Private m_inherit_aes As Boolean = True
        Public Property priority As String
            Get
                Return m_priority
            End Get
            Set(ByVal Value As String)
                m_priority = Value
            End Set
        End Property
        ''' <summary>
        ''' The doubled quotes are VB escapes, so the stored text is "ascending" with its quotes.
        ''' RCode writes priority="ascending" without adding any, and a bare word here would be read
        ''' by R as a variable.
        ''' </summary>
        Private m_priority As String = """ascending"""
        Public Property cex As String
            Get
                Return m_cex
            End Get
            Set(ByVal Value As String)
                m_cex = Value
            End Set
        End Property
        ''' <summary>
        ''' A numeric literal written as cex=1.
        ''' </summary>
        Private m_cex As String = "1"
        Public Property groupOnX As String
            Get
                Return m_groupOnX
            End Get
            Set(ByVal Value As String)
                m_groupOnX = Value
            End Set
        End Property
        ''' <summary>
        ''' Empty, so groupOnX is left out of the call and the R default applies.
        ''' </summary>
        Private m_groupOnX As String = ""
        Public Property dodge_width As String
            Get
                Return m_dodge_width
            End Get
            Set(ByVal Value As String)
                m_dodge_width = Value
            End Set
        End Property
        ''' <summary>
        ''' Emitted as dodge.width: the underscore in the property name becomes a dot in the R
        ''' argument, as with na_rm and show_legend.
        ''' </summary>
        Private m_dodge_width As String = "0"
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String
                '------------------------------------------ Determine geom
                R = ""
                ' With defaults and empty aes text, the call becomes
                ' ggbeeswarm::geom_beeswarm(stat="identity", priority="ascending", cex=1,
                ' dodge.width=0, na.rm=FALSE, inherit.aes=TRUE) followed by " + " and a newline.
                R &= "ggbeeswarm::geom_beeswarm("
                '------------------------------------------ Aes
                If aes.Data <> "" Then R &= "data=" & aes.DataFinal & ", "
                Dim AESProp As String = aes.GetAESProperties
                If AESProp <> "" Then
                    R &= "aes(" & AESProp
                    ' Removes the separator the aes text ends with, so "x=g, y=v, " is closed as
                    ' "aes(x=g, y=v), ".
                    If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                    R &= "), "
                End If
                ' Fixed aesthetic text sits between aes(...) and stat=, so it must end in ", " to
                ' keep those arguments apart.
                Dim noAESProp As String = aes.GetNonAESProperties
                If noAESProp <> "" Then R &= noAESProp

                '------------------------------------------ Stat
                If stat <> "" Then R &= "stat=""" & stat & """, "

                '------------------------------------------ Geom Specific
                If priority <> "" Then R &= "priority=" & priority & ", "
                If cex <> "" Then R &= "cex=" & cex & ", "
                If groupOnX <> "" Then R &= "groupOnX=" & groupOnX & ", "
                If dodge_width <> "" Then R &= "dodge.width=" & dodge_width & ", "
                '------------------------------------------ Misc
                If na_rm = True Then
                    R &= "na.rm=TRUE, "
                Else
                    R &= "na.rm=FALSE, "
                End If
                If show_legend <> "" Then R &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then
                    R &= "inherit.aes=TRUE, "
                Else
                    R &= "inherit.aes=FALSE, "
                End If
                ' inherit.aes is always the final fragment, so this strips its trailing ", "
                ' before the call is closed.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R &= ") + " & vbNewLine
                Return R
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings and R code generation for one ggbeeswarm::geom_quasirandom layer.
    ''' </summary>
    <Serializable()>
    Public Class geom_quasirandom
        Public parent As Plot
        Sub New(ByVal par As Plot)
            MyBase.New()
            parent = par
            ' Gives the aes helper the key "quasirandom" and this layer. RCode dereferences aes,
            ' so it must stay non-null.
            aes = New geom_aes("quasirandom", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_quasirandom"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_quasirandom.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_IsEnabled = Value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Points, jittered to reduce overplotting using the vipor package"
            End Get
        End Property
        Public Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(ByVal Value As geom_aes)
                m_aes = Value
            End Set
        End Property
        Private m_aes As geom_aes
        Public Property position As ggPosition 'Position adjustment, either as a string, or the result of a call to a position adjustment function.
            Get
                Return m_position
            End Get
            Set(ByVal Value As ggPosition)
                m_position = Value
            End Set
        End Property
        ''' <summary>
        ''' Like geom_beeswarm, the position starts from an empty name.
        ''' </summary>
        Private m_position As New ggPosition("")
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal Value As String)
                m_stat = Value
            End Set
        End Property
        Private m_stat As String = "identity"
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
        End Property
        Private m_na_rm As Boolean = False
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
        End Property
        Private m_show_legend As String = ""
        Public Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(ByVal Value As Boolean)
                m_inherit_aes = Value
            End Set
        End Property
        Private m_inherit_aes As Boolean = True
        Public Property varwidth As Boolean
            Get
                Return m_varwidth
            End Get
            Set(ByVal Value As Boolean)
                m_varwidth = Value
            End Set
        End Property
        ''' <summary>
        ''' A Boolean, so unlike the string options it is always written, as TRUE or FALSE.
        ''' </summary>
        Private m_varwidth As Boolean = False
        Public Property bandwidth As String
            Get
                Return m_bandwidth
            End Get
            Set(ByVal Value As String)
                m_bandwidth = Value
            End Set
        End Property
        ''' <summary>
        ''' Numeric R text, written as bandwidth=0.5 by default.
        ''' </summary>
        Private m_bandwidth As String = "0.5"
        Public Property nbins As String
            Get
                Return m_nbins
            End Get
            Set(ByVal Value As String)
                m_nbins = Value
            End Set
        End Property
        ''' <summary>
        ''' Empty by default, so nbins is omitted. Text such as 10 would be written unquoted as
        ''' nbins=10.
        ''' </summary>
        Private m_nbins As String = ""
        Public Property method As String 'def=quasirandom, Type of logic to use for thinning the distribution of points within a bin of the categorical axis. Should be one of "tukey", "quasirandom", "pseudorandom", or "smiley".
            Get
                Return m_method
            End Get
            Set(ByVal Value As String)
                m_method = Value
            End Set
        End Property
        ''' <summary>
        ''' Holds its own quotes, so RCode writes method="quasirandom" without adding any. A
        ''' replacement value must also be a quoted R literal.
        ''' </summary>
        Private m_method As String = """quasirandom"""
        Public Property groupOnX As String 'def=NULL
            Get
                Return m_groupOnX
            End Get
            Set(ByVal Value As String)
                m_groupOnX = Value
            End Set
        End Property
        ''' <summary>
        ''' The literal R NULL. Unlike the empty groupOnX in geom_beeswarm, this option is therefore
        ''' written as groupOnX=NULL rather than left out.
        ''' </summary>
        Private m_groupOnX As String = "NULL"
        Public Property dodge_width As String
            Get
                Return m_dodge_width
            End Get
            Set(ByVal Value As String)
                m_dodge_width = Value
            End Set
        End Property
        Private m_dodge_width As String = "0"
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String
                '------------------------------------------ Determine geom
                R = ""
                ' With defaults and empty aes text, the call becomes
                ' ggbeeswarm::geom_quasirandom(stat="identity", varwidth =FALSE, bandwidth=0.5,
                ' method="quasirandom", groupOnX=NULL, dodge.width=0, na.rm=FALSE,
                ' inherit.aes=TRUE) followed by " + " and a newline.
                R &= "ggbeeswarm::geom_quasirandom("
                '------------------------------------------ Aes
                If aes.Data <> "" Then R &= "data=" & aes.DataFinal & ", "
                Dim AESProp As String = aes.GetAESProperties
                If AESProp <> "" Then
                    R &= "aes(" & AESProp
                    ' Drops the trailing ", " of the aes text before the closing parenthesis.
                    If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                    R &= "), "
                End If

                Dim noAESProp As String = aes.GetNonAESProperties
                If noAESProp <> "" Then R &= noAESProp

                '------------------------------------------ Stat
                If stat <> "" Then R &= "stat=""" & stat & """, "

                '------------------------------------------ Geom Specific
                If varwidth = True Then
                    R &= "varwidth =TRUE, "
                Else
                    R &= "varwidth =FALSE, "
                End If
                If bandwidth <> "" Then R &= "bandwidth=" & bandwidth & ", "
                If nbins <> "" Then R &= "nbins=" & nbins & ", "
                If method <> "" Then R &= "method=" & method & ", "
                If groupOnX <> "" Then R &= "groupOnX=" & groupOnX & ", "
                If dodge_width <> "" Then R &= "dodge.width=" & dodge_width & ", "
                '------------------------------------------ Misc
                If na_rm = True Then
                    R &= "na.rm=TRUE, "
                Else
                    R &= "na.rm=FALSE, "
                End If
                If show_legend <> "" Then R &= "show.legend=" & show_legend & ", "
                If inherit_aes = True Then
                    R &= "inherit.aes=TRUE, "
                Else
                    R &= "inherit.aes=FALSE, "
                End If
                ' The always-written inherit.aes fragment ends in ", ", so this trim always
                ' removes that separator.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' The trailing "+" means the caller must follow this text with another plot term.
                R &= ") + " & vbNewLine
                Return R
            End Get
        End Property
    End Class


#End Region
End Class
