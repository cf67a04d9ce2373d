Imports System.Windows.Controls.Ribbon
Imports GMap.NET.WindowsPresentation
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Permissions
Imports Xceed.Wpf.AvalonDock.Layout.Serialization
Imports Xceed.Wpf.AvalonDock
Imports Xceed.Wpf.AvalonDock.Layout
Imports System.Windows
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.IO.Compression
Imports System.Net.Mail

Partial Public Class DataClass
#Region "geom_packages"
    Partial Public Class geom_link
        ''' <summary>
        ''' Builds one ggforce layer call as R source and ends it with ") + " and a newline, so the
        ''' next layer or term can be chained after it. A string setting left empty leaves its
        ''' argument out, so R uses its own default. na.rm and inherit.aes are always written.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                ' sPlot is built left to right. Every argument is appended with a trailing ", ",
                ' so no step needs to know whether another argument follows. The single surplus
                ' separator is removed just before the call is closed.
                Dim sPlot As String = ""
                ' The ggforce:: prefix makes R resolve geom_link from that package's namespace, so
                ' the generated line works without the package being attached by library().
                sPlot += "ggforce::geom_link("
                ' Data is only tested for emptiness, while DataFinal is the text actually written,
                ' so both must refer to the same data set.
                If Not aes.Data = "" Then sPlot += "data=" & aes.DataFinal & ", "
                ' The aesthetic list is read once into a local, so the emptiness test and the
                ' appended text come from the same value.
                Dim aesprop As String = aes.GetAESProperties
                ' With no mapped aesthetics the whole aes(...) wrapper is left out, rather than
                ' writing an empty aes() argument.
                If Not aesprop = "" Then
                    sPlot += "aes(" & aesprop
                    ' Removes the trailing separator that GetAESProperties leaves. For example,
                    ' "x=a, y=b, " becomes "aes(x=a, y=b), " rather than "aes(x=a, y=b, )". Only
                    ' the inner list is trimmed here; the outer list keeps its separator for the
                    ' next argument.
                    If sPlot.EndsWith(", ") Then
                        sPlot = sPlot.Substring(0, sPlot.Length - 2)
                    End If
                    sPlot += "), "
                End If
                ' The non-aes properties and position.RCode are appended exactly as returned. Each
                ' must be empty or end in ", ", or the next argument runs into it.
                Dim naesprop As String = aes.GetNonAESProperties
                If Not naesprop = "" Then
                    sPlot += naesprop
                End If
                ' The position text goes between the non-aes properties and stat without an
                ' emptiness test. An empty result adds nothing; anything else appears in exactly
                ' that place in the argument list.
                sPlot += position.RCode
                ' stat is the only setting this method wraps in quotes. Every other string setting
                ' is pasted raw and must already be a valid R expression.
                If Not stat = "" Then
                    ' Chr(34) is the double quote. A stat of link, for example, is written as
                    ' stat="link", followed by the separator.
                    sPlot += "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If Not n = "" Then
                    ' n is pasted without quotes. A value of 50 gives n=50, and an empty value
                    ' drops the argument so R falls back to its default.
                    sPlot += "n=" & n & ", "
                End If
                If Not arrow = "" Then
                    ' arrow is pasted verbatim, so a non-empty value must be a complete R
                    ' expression that evaluates to the arrow specification.
                    sPlot += "arrow=" & arrow & ", "
                End If
                If Not lineend = "" Then
                    ' lineend is written unquoted. A stored value must therefore already carry its
                    ' own quotes, or R reads the word as a variable name.
                    sPlot += "lineend=" & lineend & ", "
                End If
                ' na_rm is a Boolean, so na.rm appears in the output in every case, either as TRUE
                ' or as FALSE.
                If na_rm Then
                    sPlot += "na.rm=TRUE, "
                Else
                    sPlot += "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    ' show_legend is pasted verbatim after show.legend=, so only R literals such
                    ' as TRUE, FALSE or NA produce valid code.
                    sPlot += "show.legend=" & show_legend & ", "
                End If
                ' inherit.aes is written on both branches, which guarantees the text ends in ", "
                ' when the trimming test below runs.
                If inherit_aes Then
                    sPlot += "inherit.aes=TRUE, "
                Else
                    sPlot += "inherit.aes=FALSE, "
                End If
                ' This is always true here because inherit.aes was just appended. It strips that
                ' final ", " before the closing parenthesis.
                If sPlot.EndsWith(", ") Then
                    sPlot = sPlot.Substring(0, sPlot.Length - 2)
                End If
                ' The call is closed with a trailing + and a newline. The returned text is
                ' therefore an open expression, and whatever follows it must supply another ggplot
                ' term for the R code to be complete.
                sPlot += ") + " & vbNewLine
                Return sPlot
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings for a ggforce::geom_link2 layer. Because the class is &lt;Serializable()&gt;, all
    ''' of its fields are serialized state, including parent. Plot and geom_aes must therefore be
    ''' serializable too, and renaming or removing a field changes the state that existing
    ''' serialized data maps onto.
    ''' </summary>
    <Serializable()>
    Public Class geom_link2
        ''' <summary>
        ''' parent is a public field rather than a property, so any caller can replace it. Nothing
        ''' in this class reads it after the constructor stores it.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' Layers start enabled. RCode does not read this flag, so the generated text is the same
        ''' whether it is True or False.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' m_aes has no initializer and stays Nothing until the constructor assigns it through the
        ''' aes property.
        ''' </summary>
        Private m_aes As geom_aes
        ''' <summary>
        ''' The field initializer gives each newly constructed layer its own ggPosition built from
        ''' "identity", so position objects are not shared between layers unless a caller assigns
        ''' the same one to several.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' The default stat matches the layer name and is written quoted, as stat="link2".
        ''' </summary>
        Private m_stat As String = "link2"
        ''' <summary>
        ''' n is kept as text and written without checks. A non-numeric entry only fails when R
        ''' evaluates the line.
        ''' </summary>
        Private m_n As String = "100"
        ''' <summary>
        ''' An empty arrow means RCode writes no arrow argument at all.
        ''' </summary>
        Private m_arrow As String = ""
        ''' <summary>
        ''' lineend stores its own quotes because RCode writes it unquoted. Without the quotes, R
        ''' would read butt as a variable name.
        ''' </summary>
        Private m_lineend As String = Chr(34) & "butt" & Chr(34)
        ''' <summary>
        ''' With the default False, RCode writes na.rm=FALSE rather than omitting the argument.
        ''' </summary>
        Private m_na_rm As Boolean = False
        ''' <summary>
        ''' An empty value leaves show.legend out. Any other text is written verbatim, so it must be
        ''' an R value such as TRUE, FALSE or NA.
        ''' </summary>
        Private m_show_legend As String = ""
        ''' <summary>
        ''' The default True makes RCode write inherit.aes=TRUE.
        ''' </summary>
        Private m_inherit_aes As Boolean = True

        Public Sub New(par As Plot)
            ' parent is assigned before the aes object is created, so it is already set when Me is
            ' handed to geom_aes.
            parent = par
            ' The name passed is Text without its "geom_" prefix, and Me is the owner. The aes set
            ' is created here, so RCode can rely on aes being set unless the setter is later given
            ' Nothing.
            aes = New geom_aes("link2", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                ' This is the full R function name, the same text RCode writes after "ggforce::".
                ' The constructor passes the same name without its "geom_" prefix.
                Return "geom_link2"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' This is a pack-style resource path to the layer's icon, and it points at the
                ' same image file as geom_link.
                Return "/Norvetix;component/Images/geom_link.png"
            End Get
        End Property
        ''' <summary>
        ''' IsEnabled only stores the value. Setting it has no other effect on this object.
        ''' </summary>
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Link points with paths"
            End Get
        End Property

        ''' <summary>
        ''' The setter accepts any value, including Nothing. RCode dereferences aes in its first
        ''' test, so a non-Nothing value must be in place before RCode is read.
        ''' </summary>
        Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property
        ''' <summary>
        ''' RCode reads position.RCode without a Nothing check, so this property must hold an object
        ''' whenever RCode is evaluated.
        ''' </summary>
        Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Setting stat to an empty string removes the stat argument. Any other text is wrapped in
        ''' quotes by RCode, so store a bare name such as identity, without quotes.
        ''' </summary>
        Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property
        ''' <summary>
        ''' A value of 200 makes RCode write n=200, and an empty string drops the argument. No check
        ''' is made that the text is numeric.
        ''' </summary>
        Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property
        ''' <summary>
        ''' The setter performs no parsing or validation. Whatever text is stored here reaches R
        ''' unchanged after arrow=.
        ''' </summary>
        Property arrow As String
            Get
                Return m_arrow
            End Get
            Set(value As String)
                m_arrow = value
            End Set
        End Property
        ''' <summary>
        ''' New values must include their quotes, matching the default. For example, the text
        ''' "round" with its quotes becomes lineend="round".
        ''' </summary>
        Property lineend As String
            Get
                Return m_lineend
            End Get
            Set(value As String)
                m_lineend = value
            End Set
        End Property
        Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property
        ''' <summary>
        ''' The stored text is not validated. Resetting it to an empty string is the only way to
        ''' leave show.legend out of the call.
        ''' </summary>
        Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        ''' <summary>
        ''' False makes RCode write inherit.aes=FALSE, which in ggplot2 means the layer uses only
        ''' its own aes mapping and not the plot's defaults.
        ''' </summary>
        Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' This has the same layout as geom_link. With no data, no aesthetics, no non-aes
        ''' properties and an empty position.RCode, the defaults produce
        ''' ggforce::geom_link2(stat="link2", n=100, lineend="butt", na.rm=FALSE, inherit.aes=TRUE)
        ''' + followed by a newline. arrow and show.legend are omitted because they are empty.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                ' The argument order is data, aes, non-aes properties, position, stat, n, arrow,
                ' lineend, na.rm, show.legend, then inherit.aes, and each argument is appended
                ' with a trailing separator.
                Dim sPlot As String = ""
                sPlot += "ggforce::geom_link2("
                ' The data argument is written only when aes.Data is non-empty. The text written
                ' comes from aes.DataFinal.
                If Not aes.Data = "" Then sPlot += "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties
                If Not aesprop = "" Then
                    ' The aes list is opened here. The trim below removes the separator left after
                    ' its last entry before the parenthesis closes.
                    sPlot += "aes(" & aesprop
                    If sPlot.EndsWith(", ") Then
                        sPlot = sPlot.Substring(0, sPlot.Length - 2)
                    End If
                    sPlot += "), "
                End If
                Dim naesprop As String = aes.GetNonAESProperties
                If Not naesprop = "" Then
                    sPlot += naesprop
                End If
                ' The position text is appended as returned, between the non-aes properties and
                ' stat.
                sPlot += position.RCode
                If Not stat = "" Then
                    ' With the default stat this appends stat="link2", including the surrounding
                    ' quotes produced by Chr(34).
                    sPlot += "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If Not n = "" Then
                    ' With the default n this appends n=100. The value is copied as text and is
                    ' not converted to a number first.
                    sPlot += "n=" & n & ", "
                End If
                If Not arrow = "" Then
                    sPlot += "arrow=" & arrow & ", "
                End If
                If Not lineend = "" Then
                    ' The default lineend already contains quotes, so this step writes
                    ' lineend="butt" without adding any.
                    sPlot += "lineend=" & lineend & ", "
                End If
                ' Both branches write na.rm, so the argument never disappears from the call.
                If na_rm Then
                    sPlot += "na.rm=TRUE, "
                Else
                    sPlot += "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    sPlot += "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    sPlot += "inherit.aes=TRUE, "
                Else
                    sPlot += "inherit.aes=FALSE, "
                End If
                ' With the defaults the text ends in "inherit.aes=TRUE, " at this point. Removing
                ' the last two characters leaves "inherit.aes=TRUE" so the call can be closed
                ' cleanly.
                If sPlot.EndsWith(", ") Then
                    sPlot = sPlot.Substring(0, sPlot.Length - 2)
                End If
                ' The trailing + keeps the R expression open for the next layer or term that
                ' follows this text.
                sPlot += ") + " & vbNewLine
                Return sPlot
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings for a ggforce::geom_circle layer, serialized in the same way as geom_link2.
    ''' </summary>
    <Serializable()>
    Public Class geom_circle
        ''' <summary>
        ''' As in the other layers, parent is a public field assigned in New and not read elsewhere
        ''' in this class.
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' The default stat is written as stat="circle".
        ''' </summary>
        Private m_stat As String = "circle"
        ''' <summary>
        ''' n, expand and radius are written only when non-empty. Clearing one drops that argument
        ''' instead of passing an empty value.
        ''' </summary>
        Private m_n As String = "360"
        ''' <summary>
        ''' expand is written unquoted, so the default appears in the call as expand=0.
        ''' </summary>
        Private m_expand As String = "0"
        ''' <summary>
        ''' radius is written as the plain number 0, not as a unit() call.
        ''' </summary>
        Private m_radius As String = "0"
        ''' <summary>
        ''' With the default False, the call includes na.rm=FALSE.
        ''' </summary>
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        Public Sub New(par As Plot)
            parent = par
            ' The aes object is created with the name "circle" and with this layer as its owner,
            ' after parent has already been set.
            aes = New geom_aes("circle", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_circle"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' This is the pack-style resource path for the circle layer's icon.
                Return "/Norvetix;component/Images/geom_circle.png"
            End Get
        End Property
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Circles based on center and radius"
            End Get
        End Property

        ''' <summary>
        ''' RCode dereferences aes without a check, so assigning Nothing here makes a later RCode
        ''' read fail.
        ''' </summary>
        Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property
        ''' <summary>
        ''' position must hold an object whenever RCode is read, because its RCode is appended
        ''' unconditionally.
        ''' </summary>
        Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        ''' <summary>
        ''' Any non-empty text is written inside quotes. An empty string removes the stat argument.
        ''' </summary>
        Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property
        ''' <summary>
        ''' n is text. Setting it to "720" gives n=720, and an empty string drops the argument.
        ''' </summary>
        Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property
        ''' <summary>
        ''' expand is pasted verbatim, so a unit() call or a plain number both pass through as
        ''' typed.
        ''' </summary>
        Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' radius is pasted verbatim. An empty value drops the argument, and anything else must be
        ''' a valid R expression.
        ''' </summary>
        Property radius As String
            Get
                Return m_radius
            End Get
            Set(value As String)
                m_radius = value
            End Set
        End Property
        Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        ''' <summary>
        ''' True writes inherit.aes=TRUE and False writes inherit.aes=FALSE, because this flag is
        ''' never omitted from the call.
        ''' </summary>
        Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' n, expand and radius follow stat in the output. With the defaults this adds n=360,
        ''' expand=0, radius=0.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim sPlot As String = ""
                ' This call uses the same build-and-trim pattern as geom_link2, with n, expand and
                ' radius in place of n, arrow and lineend.
                sPlot += "ggforce::geom_circle("
                ' The data argument is decided by aes.Data but written from aes.DataFinal.
                If Not aes.Data = "" Then sPlot += "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties
                If Not aesprop = "" Then
                    sPlot += "aes(" & aesprop
                    If sPlot.EndsWith(", ") Then
                        sPlot = sPlot.Substring(0, sPlot.Length - 2)
                    End If
                    sPlot += "), "
                End If
                Dim naesprop As String = aes.GetNonAESProperties
                If Not naesprop = "" Then
                    sPlot += naesprop
                End If
                ' The position text sits before stat in the argument order.
                sPlot += position.RCode
                If Not stat = "" Then
                    sPlot += "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If Not n = "" Then
                    ' With the default n this appends n=360.
                    sPlot += "n=" & n & ", "
                End If
                If Not expand = "" Then
                    ' The default expand of "0" is non-empty, so expand=0 is written. Only an
                    ' empty string removes it.
                    sPlot += "expand=" & expand & ", "
                End If
                If Not radius = "" Then
                    ' Because radius defaults to "0", the default call contains radius=0.
                    sPlot += "radius=" & radius & ", "
                End If
                ' na.rm is always written, as TRUE or FALSE, independent of the string settings.
                If na_rm Then
                    sPlot += "na.rm=TRUE, "
                Else
                    sPlot += "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    sPlot += "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    sPlot += "inherit.aes=TRUE, "
                Else
                    sPlot += "inherit.aes=FALSE, "
                End If
                ' inherit.aes is the last argument appended, so this test finds its trailing ", "
                ' and removes exactly those two characters.
                If sPlot.EndsWith(", ") Then
                    sPlot = sPlot.Substring(0, sPlot.Length - 2)
                End If
                ' The ") + " ending matches the other layers, so this layer's text can be
                ' concatenated in sequence with theirs.
                sPlot += ") + " & vbNewLine
                Return sPlot
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings for a ggforce::geom_sina layer. It carries only the arguments shared by every layer
    ''' here.
    ''' </summary>
    <Serializable()>
    Public Class geom_sina
        ''' <summary>
        ''' parent is stored by New and is not read anywhere else in this class.
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' The default stat is written as stat="sina".
        ''' </summary>
        Private m_stat As String = "sina"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        ''' <summary>
        ''' The default True makes the call include inherit.aes=TRUE.
        ''' </summary>
        Private m_inherit_aes As Boolean = True

        Public Sub New(par As Plot)
            parent = par
            ' The aes object is created with the name "sina" and with this layer as its owner.
            aes = New geom_aes("sina", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_sina"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' This is the pack-style resource path for the sina layer's icon.
                Return "/Norvetix;component/Images/geom_sina.png"
            End Get
        End Property
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Sina plot"
            End Get
        End Property

        ''' <summary>
        ''' The setter accepts Nothing, but RCode needs a non-Nothing aes because it reads aes.Data
        ''' first.
        ''' </summary>
        Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property
        ''' <summary>
        ''' RCode appends position.RCode directly, so position must not be Nothing when RCode is
        ''' read.
        ''' </summary>
        Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Empty text removes the stat argument. Other text must be a bare name, because RCode adds
        ''' the quotes.
        ''' </summary>
        Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property
        Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property
        ''' <summary>
        ''' show_legend is written verbatim after show.legend=. An empty string omits the argument.
        ''' </summary>
        Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Apart from the layer name, this writes only the shared arguments: data, aes, non-aes
        ''' properties, position, stat, na.rm, show.legend and inherit.aes.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim sPlot As String = ""
                ' This layer adds no arguments of its own, so after stat the call moves straight
                ' to na.rm.
                sPlot += "ggforce::geom_sina("
                If Not aes.Data = "" Then sPlot += "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties
                If Not aesprop = "" Then
                    ' The aes list is opened here, and the trailing separator left by
                    ' GetAESProperties is trimmed before ")" is added.
                    sPlot += "aes(" & aesprop
                    If sPlot.EndsWith(", ") Then
                        sPlot = sPlot.Substring(0, sPlot.Length - 2)
                    End If
                    sPlot += "), "
                End If
                Dim naesprop As String = aes.GetNonAESProperties
                If Not naesprop = "" Then
                    sPlot += naesprop
                End If
                sPlot += position.RCode
                If Not stat = "" Then
                    ' The stat text is wrapped in Chr(34) quotes, so the default produces
                    ' stat="sina".
                    sPlot += "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                ' Writing na.rm on both branches means the trim below always finds a trailing ", "
                ' after inherit.aes.
                If na_rm Then
                    sPlot += "na.rm=TRUE, "
                Else
                    sPlot += "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    sPlot += "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    sPlot += "inherit.aes=TRUE, "
                Else
                    sPlot += "inherit.aes=FALSE, "
                End If
                ' Two characters are cut because every appended argument ends in exactly ", ".
                If sPlot.EndsWith(", ") Then
                    sPlot = sPlot.Substring(0, sPlot.Length - 2)
                End If
                ' The result ends in ") + " and a newline, the same suffix as every other RCode
                ' here.
                sPlot += ") + " & vbNewLine
                Return sPlot
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings for a ggforce::geom_voronoi_tile layer. geom_delaunay_tile has the same fields and
    ''' defaults apart from stat.
    ''' </summary>
    <Serializable()>
    Public Class geom_voronoi_tile
        ''' <summary>
        ''' parent is set in New and is part of the serialized state. No member of this class reads
        ''' it.
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' The default stat is written as stat="voronoi_tile".
        ''' </summary>
        Private m_stat As String = "voronoi_tile"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' An empty bound writes no bound argument. Any other text is pasted raw and must be a
        ''' complete R expression.
        ''' </summary>
        Private m_bound As String = ""
        ''' <summary>
        ''' eps is stored as text, so it reaches R in exactly this form, 1e-09.
        ''' </summary>
        Private m_eps As String = "1e-09"
        ''' <summary>
        ''' normalize is a Boolean, so RCode writes it on every call, as normalize=FALSE by default.
        ''' </summary>
        Private m_normalize As Boolean = False
        ''' <summary>
        ''' The default "0" is non-empty, so expand=0 is written. Only an empty string drops it.
        ''' </summary>
        Private m_expand As String = "0"
        ''' <summary>
        ''' radius follows the same rule as expand: "0" gives radius=0, and an empty string removes
        ''' the argument.
        ''' </summary>
        Private m_radius As String = "0"

        Public Sub New(par As Plot)
            parent = par
            ' The aes object is created with the name "voronoi_tile" and with this layer as its
            ' owner.
            aes = New geom_aes("voronoi_tile", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_voronoi_tile"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' This is the pack-style resource path for the Voronoi layer's icon.
                Return "/Norvetix;component/Images/geom_voronoi_tile.png"
            End Get
        End Property
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Voronoi tesselation"
            End Get
        End Property

        ''' <summary>
        ''' RCode dereferences aes immediately, so this property must not be left as Nothing.
        ''' </summary>
        Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property
        Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property
        Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Setting bound to an empty string is the only way to keep the argument out of the call.
        ''' Any other text is copied after bound= as typed.
        ''' </summary>
        Property bound As String
            Get
                Return m_bound
            End Get
            Set(value As String)
                m_bound = value
            End Set
        End Property
        ''' <summary>
        ''' The text is not parsed. Storing 0.001 writes eps=0.001, and an empty string drops the
        ''' argument.
        ''' </summary>
        Property eps As String
            Get
                Return m_eps
            End Get
            Set(value As String)
                m_eps = value
            End Set
        End Property
        ''' <summary>
        ''' True writes normalize=TRUE. No other normalize text is possible, because the value is a
        ''' Boolean.
        ''' </summary>
        Property normalize As Boolean
            Get
                Return m_normalize
            End Get
            Set(value As Boolean)
                m_normalize = value
            End Set
        End Property
        Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Property radius As String
            Get
                Return m_radius
            End Get
            Set(value As String)
                m_radius = value
            End Set
        End Property

        ''' <summary>
        ''' normalize is always written, like na.rm, while bound, eps, expand and radius are dropped
        ''' when empty. With the defaults, the tessellation part reads eps=1e-09, normalize=FALSE,
        ''' expand=0, radius=0, and no bound.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim sPlot As String = ""
                ' The argument order is data, aes, non-aes properties, position, stat, bound, eps,
                ' normalize, expand, radius, then the shared na.rm, show.legend and inherit.aes.
                sPlot += "ggforce::geom_voronoi_tile("
                If Not aes.Data = "" Then sPlot += "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties
                If Not aesprop = "" Then
                    sPlot += "aes(" & aesprop
                    If sPlot.EndsWith(", ") Then
                        sPlot = sPlot.Substring(0, sPlot.Length - 2)
                    End If
                    sPlot += "), "
                End If
                Dim naesprop As String = aes.GetNonAESProperties
                If Not naesprop = "" Then
                    sPlot += naesprop
                End If
                sPlot += position.RCode
                If Not stat = "" Then
                    sPlot += "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                ' bound is placed directly after stat and is written only when it is non-empty.
                If Not bound = "" Then
                    sPlot += "bound=" & bound & ", "
                End If
                If Not eps = "" Then
                    ' With the default eps this appends eps=1e-09, the stored text unchanged.
                    sPlot += "eps=" & eps & ", "
                End If
                ' normalize is written whether it is True or False, so it never drops out of the
                ' call.
                If normalize Then
                    sPlot += "normalize=TRUE, "
                Else
                    sPlot += "normalize=FALSE, "
                End If
                If Not expand = "" Then
                    ' An expand of "0" is written as expand=0, because the test is for emptiness
                    ' and not for a zero value.
                    sPlot += "expand=" & expand & ", "
                End If
                If Not radius = "" Then
                    sPlot += "radius=" & radius & ", "
                End If
                If na_rm Then
                    sPlot += "na.rm=TRUE, "
                Else
                    sPlot += "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    sPlot += "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    sPlot += "inherit.aes=TRUE, "
                Else
                    sPlot += "inherit.aes=FALSE, "
                End If
                ' The final trim removes the ", " left after inherit.aes, turning
                ' "inherit.aes=TRUE, " into "inherit.aes=TRUE".
                If sPlot.EndsWith(", ") Then
                    sPlot = sPlot.Substring(0, sPlot.Length - 2)
                End If
                ' The closing ") + " and newline keep this layer's R expression open for the next
                ' term.
                sPlot += ") + " & vbNewLine
                Return sPlot
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings for a ggforce::geom_delaunay_tile layer. The fields and RCode mirror
    ''' geom_voronoi_tile apart from stat and the layer name, so a change to one does not reach the
    ''' other.
    ''' </summary>
    <Serializable()>
    Public Class geom_delaunay_tile
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' The default stat is written as stat="delaunay_tile". It is the only field default that
        ''' differs from geom_voronoi_tile.
        ''' </summary>
        Private m_stat As String = "delaunay_tile"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' An empty bound omits the argument. Any other value is pasted after bound= without
        ''' quotes.
        ''' </summary>
        Private m_bound As String = ""
        ''' <summary>
        ''' eps is text, so "1e-09" reaches the call exactly as stored.
        ''' </summary>
        Private m_eps As String = "1e-09"
        ''' <summary>
        ''' normalize always produces an argument, FALSE by default.
        ''' </summary>
        Private m_normalize As Boolean = False
        Private m_expand As String = "0"
        Private m_radius As String = "0"

        Public Sub New(par As Plot)
            parent = par
            ' The aes object is created with the name "delaunay_tile" and with this layer as its
            ' owner.
            aes = New geom_aes("delaunay_tile", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_delaunay_tile"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' This is the pack-style resource path for the Delaunay layer's icon.
                Return "/Norvetix;component/Images/geom_delaunay_tile.png"
            End Get
        End Property
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Delaunay triangulation"
            End Get
        End Property

        ''' <summary>
        ''' The setter does not guard against Nothing, although RCode dereferences aes at its start.
        ''' </summary>
        Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property
        Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property
        Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' bound is pasted verbatim. Only an empty string keeps it out of the generated call.
        ''' </summary>
        Property bound As String
            Get
                Return m_bound
            End Get
            Set(value As String)
                m_bound = value
            End Set
        End Property
        Property eps As String
            Get
                Return m_eps
            End Get
            Set(value As String)
                m_eps = value
            End Set
        End Property
        Property normalize As Boolean
            Get
                Return m_normalize
            End Get
            Set(value As Boolean)
                m_normalize = value
            End Set
        End Property
        Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        Property radius As String
            Get
                Return m_radius
            End Get
            Set(value As String)
                m_radius = value
            End Set
        End Property
        ''' <summary>
        ''' The argument order is the same as in geom_voronoi_tile: tessellation settings first,
        ''' then na.rm, show.legend and inherit.aes.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim sPlot As String = ""
                ' Only the function name and the default stat separate this output from
                ' geom_voronoi_tile's.
                sPlot += "ggforce::geom_delaunay_tile("
                If Not aes.Data = "" Then sPlot += "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties
                If Not aesprop = "" Then
                    sPlot += "aes(" & aesprop
                    If sPlot.EndsWith(", ") Then
                        sPlot = sPlot.Substring(0, sPlot.Length - 2)
                    End If
                    sPlot += "), "
                End If
                Dim naesprop As String = aes.GetNonAESProperties
                If Not naesprop = "" Then
                    sPlot += naesprop
                End If
                sPlot += position.RCode
                If Not stat = "" Then
                    ' The stat text is quoted with Chr(34), so the default produces
                    ' stat="delaunay_tile".
                    sPlot += "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                ' bound is appended only when it is non-empty, and its position is directly after
                ' stat.
                If Not bound = "" Then
                    sPlot += "bound=" & bound & ", "
                End If
                If Not eps = "" Then
                    sPlot += "eps=" & eps & ", "
                End If
                ' Both branches write normalize, so the argument is present whether the flag is
                ' True or False.
                If normalize Then
                    sPlot += "normalize=TRUE, "
                Else
                    sPlot += "normalize=FALSE, "
                End If
                If Not expand = "" Then
                    sPlot += "expand=" & expand & ", "
                End If
                If Not radius = "" Then
                    sPlot += "radius=" & radius & ", "
                End If
                If na_rm Then
                    sPlot += "na.rm=TRUE, "
                Else
                    sPlot += "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    sPlot += "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    sPlot += "inherit.aes=TRUE, "
                Else
                    sPlot += "inherit.aes=FALSE, "
                End If
                ' The trailing ", " from inherit.aes is removed here before the call is closed.
                If sPlot.EndsWith(", ") Then
                    sPlot = sPlot.Substring(0, sPlot.Length - 2)
                End If
                sPlot += ") + " & vbNewLine
                Return sPlot
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings for a ggforce::geom_mark_hull layer. Unlike the layers above, stat defaults to
    ''' "identity" rather than to the layer name.
    ''' </summary>
    <Serializable()>
    Public Class geom_mark_hull
        ''' <summary>
        ''' parent is assigned by New and is not read anywhere else in this class.
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' An identity stat is written as stat="identity", so R passes the data to the layer
        ''' without a statistical transformation.
        ''' </summary>
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        ''' <summary>
        ''' The default True makes the call include inherit.aes=TRUE.
        ''' </summary>
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' concavity is written raw, so the default produces concavity=2.
        ''' </summary>
        Private m_concavity As String = "2"
        ''' <summary>
        ''' expand and radius hold complete R unit() calls, quotes included, because RCode writes
        ''' them unquoted. A bare number here would be passed as a plain numeric instead of a length
        ''' in millimetres.
        ''' </summary>
        Private m_expand As String = "unit(5, " & Chr(34) & "mm" & Chr(34) & ")"
        ''' <summary>
        ''' Like expand, this is a complete unit() call and is written as radius=unit(2.5, "mm").
        ''' </summary>
        Private m_radius As String = "unit(2.5, " & Chr(34) & "mm" & Chr(34) & ")"

        Public Sub New(par As Plot)
            parent = par
            ' The aes object is created with the name "mark_hull" and with this layer as its
            ' owner.
            aes = New geom_aes("mark_hull", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_mark_hull"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' This is the pack-style resource path for the hull layer's icon.
                Return "/Norvetix;component/Images/geom_encircle.png"
            End Get
        End Property
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Annotate areas with hulls"
            End Get
        End Property

        ''' <summary>
        ''' RCode reads aes.Data as its first test, so aes must not be Nothing when RCode runs.
        ''' </summary>
        Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property
        Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property
        Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property
        Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' concavity is pasted verbatim. Setting it to "3" gives concavity=3, and an empty string
        ''' removes the argument.
        ''' </summary>
        Property concavity As String
            Get
                Return m_concavity
            End Get
            Set(value As String)
                m_concavity = value
            End Set
        End Property
        ''' <summary>
        ''' An empty string drops the argument. Any replacement must be a full R expression, such as
        ''' another unit() call with its own quotes.
        ''' </summary>
        Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' radius follows the same rule as expand: empty omits it, and other text is written
        ''' unquoted after radius=.
        ''' </summary>
        Property radius As String
            Get
                Return m_radius
            End Get
            Set(value As String)
                m_radius = value
            End Set
        End Property

        ''' <summary>
        ''' With empty aes settings and an empty position.RCode, the defaults produce
        ''' ggforce::geom_mark_hull(stat="identity", concavity=2, expand=unit(5, "mm"),
        ''' radius=unit(2.5, "mm"), na.rm=FALSE, inherit.aes=TRUE) + followed by a newline.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim sPlot As String = ""
                ' After stat, the arguments go concavity, expand and radius, then the shared
                ' na.rm, show.legend and inherit.aes.
                sPlot += "ggforce::geom_mark_hull("
                If Not aes.Data = "" Then sPlot += "data=" & aes.DataFinal & ", "
                Dim aesprop As String = aes.GetAESProperties
                If Not aesprop = "" Then
                    sPlot += "aes(" & aesprop
                    If sPlot.EndsWith(", ") Then
                        sPlot = sPlot.Substring(0, sPlot.Length - 2)
                    End If
                    sPlot += "), "
                End If
                Dim naesprop As String = aes.GetNonAESProperties
                If Not naesprop = "" Then
                    sPlot += naesprop
                End If
                sPlot += position.RCode
                If Not stat = "" Then
                    sPlot += "stat=" & Chr(34) & stat & Chr(34) & ", "
                End If
                If Not concavity = "" Then
                    ' With the default concavity this appends concavity=2.
                    sPlot += "concavity=" & concavity & ", "
                End If
                If Not expand = "" Then
                    ' The stored unit() call is inserted as is, producing expand=unit(5, "mm").
                    sPlot += "expand=" & expand & ", "
                End If
                If Not radius = "" Then
                    ' With the default radius this appends radius=unit(2.5, "mm"), with the quotes
                    ' taken from the stored text.
                    sPlot += "radius=" & radius & ", "
                End If
                If na_rm Then
                    sPlot += "na.rm=TRUE, "
                Else
                    sPlot += "na.rm=FALSE, "
                End If
                If Not show_legend = "" Then
                    sPlot += "show.legend=" & show_legend & ", "
                End If
                If inherit_aes Then
                    sPlot += "inherit.aes=TRUE, "
                Else
                    sPlot += "inherit.aes=FALSE, "
                End If
                ' The last two characters are removed because they are the ", " that follows
                ' inherit.aes.
                If sPlot.EndsWith(", ") Then
                    sPlot = sPlot.Substring(0, sPlot.Length - 2)
                End If
                sPlot += ") + " & vbNewLine
                Return sPlot
            End Get
        End Property
    End Class

    <Serializable()>
    Partial Public Class geom_mark_circle
        ''' <summary>
        ''' Settings for a ggforce::geom_mark_circle layer. expand holds a unit() call like
        ''' geom_mark_hull, while radius defaults to the plain number 0 and n to 100.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' RCode-style output for this layer depends on the same shared flags as the other layers.
        ''' IsEnabled defaults to True.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Private m_aes As geom_aes
        Private m_position As New ggPosition("identity")
        ''' <summary>
        ''' The default stat is identity, as in geom_mark_hull, rather than the layer name.
        ''' </summary>
        Private m_stat As String = "identity"
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' n is stored as text, with 100 as the default.
        ''' </summary>
        Private m_n As String = "100"
        ''' <summary>
        ''' The quotes around mm are part of the stored text because the value is meant to be pasted
        ''' into R unquoted.
        ''' </summary>
        Private m_expand As String = "unit(5, " & Chr(34) & "mm" & Chr(34) & ")"
        ''' <summary>
        ''' radius defaults to the plain text "0", not to a unit() call.
        ''' </summary>
        Private m_radius As String = "0"

        Public Sub New(par As Plot)
            parent = par
            ' The aes object is created with the name "mark_circle" and with this layer as its
            ' owner, after parent is set.
            aes = New geom_aes("mark_circle", Me)
        End Sub

        ReadOnly Property Text As String
            Get
                Return "geom_mark_circle"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                ' This is the pack-style resource path for the circle-mark layer's icon.
                Return "/Norvetix;component/Images/geom_mark_circle.png"
            End Get
        End Property
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        ReadOnly Property ToolTip As String
            Get
                Return "Annotate areas with circles"
            End Get
        End Property

        ''' <summary>
        ''' The setter accepts any value, including Nothing, and does nothing except store it.
        ''' </summary>
        Property aes As geom_aes
            Get
                Return m_aes
            End Get
            Set(value As geom_aes)
                m_aes = value
            End Set
        End Property
        Property position As ggPosition
            Get
                Return m_position
            End Get
            Set(value As ggPosition)
                m_position = value
            End Set
        End Property

        Property stat As String
            Get
                Return m_stat
            End Get
            Set(value As String)
                m_stat = value
            End Set
        End Property
        Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(value As Boolean)
                m_na_rm = value
            End Set
        End Property
        Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(value As String)
                m_show_legend = value
            End Set
        End Property
        Property inherit_aes As Boolean
            Get
                Return m_inherit_aes
            End Get
            Set(value As Boolean)
                m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' n is kept as unchecked text, so a non-numeric value is stored without complaint.
        ''' </summary>
        Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property
        ''' <summary>
        ''' A replacement value written into R unquoted must carry its own quotes, as the default
        ''' unit() call does.
        ''' </summary>
        Property expand As String
            Get
                Return m_expand
            End Get
            Set(value As String)
                m_expand = value
            End Set
        End Property
        ''' <summary>
        ''' radius is stored as text, with no unit() wrapper unless one is typed in.
        ''' </summary>
        Property radius As String
            Get
                Return m_radius
            End Get
            Set(value As String)
                m_radius = value
            End Set
        End Property
    End Class


#End Region

End Class
