' Models ggplot2 layers as nested classes of DataClass, each holding one layer's arguments as
' properties and turning them into an R call through its RCode property. The RCode properties all
' build the call in the same order. First come the data argument and aes(...) from the attached
' geom_aes object, then its non-aes text, then the ggPosition object's own RCode, and then the
' layer's own arguments. Finally the trailing separator is trimmed and ") + " plus a newline is
' appended, so successive layer strings can be chained onto a plot. String arguments are written
' only when non-empty, while Boolean arguments are always written as TRUE or FALSE. The
' constructors set the Plot parent first and then create the geom_aes with a layer key and a
' back-reference to the geom, so each layer, its aes object and its plot point at one another.
Imports System.ComponentModel
Imports Xceed.Wpf
Imports Xceed.Wpf.AvalonDock.Layout

Partial Public Class DataClass

    Partial Public Class geom_segment

        'http://docs.ggplot2.org/0.9.3.1/geom_analogues.html

        Public ReadOnly Property Text As String
            Get
                ' Display name for this layer; it is the same text RCode writes as the R function
                ' name at the start of the call.
                Return "geom_segment"
            End Get
        End Property

        ''' <summary>
        ''' WPF resource path in the /assembly;component/folder form pointing at the layer's icon;
        ''' it is only a string and is not checked here.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_segment.png"
            End Get
        End Property

        ''' <summary>
        ''' Read/write flag over m_IsEnabled for the user interface; RCode never reads it, so its
        ''' value does not change the generated call.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed hint text shown for this layer in the user interface.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Draws a straight line between points (x, y) and (xend, yend)"
            End Get
        End Property

        ''' <summary>
        ''' Supplies the data=, aes(...) and non-aes parts of the call; RCode dereferences it with
        ''' no check, so it must not be Nothing when RCode is read.
        ''' </summary>
        Public Property aes As DataClass.geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(value As DataClass.geom_aes)
                Me.m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' RCode appends this object's RCode verbatim with no separator added before or after it,
        ''' so any comma following the position text must come from that text itself.
        ''' </summary>
        Public Property position As DataClass.ggPosition
            Get
                Return Me.m_position
            End Get
            Set(value As DataClass.ggPosition)
                Me.m_position = value
            End Set
        End Property


        ''' <summary>
        ''' Written quoted, as stat="..."; an empty value drops the argument, and because VB string
        ''' comparison treats Nothing as equal to "", Nothing is dropped too.
        ''' </summary>
        Public Property stat As String
            Get
                Return Me.m_stat
            End Get
            Set(value As String)
                Me.m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Pasted unquoted after arrow=, so it must already be a complete R expression rather than
        ''' a bare word; an empty value leaves the argument out.
        ''' </summary>
        Public Property arrow As String
            Get
                Return Me.m_arrow
            End Get
            Set(value As String)
                Me.m_arrow = value
            End Set
        End Property

        ''' <summary>
        ''' Written inside double quotes as lineend="..."; the text is inserted verbatim with no
        ''' escaping.
        ''' </summary>
        Public Property lineend As String
            Get
                Return Me.m_lineend
            End Get
            Set(value As String)
                Me.m_lineend = value
            End Set
        End Property

        ''' <summary>
        ''' Has no omitted state: RCode always writes it, as na.rm=TRUE or na.rm=FALSE.
        ''' </summary>
        Public Property na_rm As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' Pasted unquoted, so "FALSE" yields show.legend=FALSE and "NA" yields show.legend=NA; an
        ''' empty value omits the argument entirely.
        ''' </summary>
        Public Property show_legend As String
            Get
                Return Me.m_show_legend
            End Get
            Set(value As String)
                Me.m_show_legend = value
            End Set
        End Property

        ''' <summary>
        ''' Always written, and always as the last argument, which guarantees the call text ends in
        ''' ", " just before the final trim.
        ''' </summary>
        Public Property inherit_aes As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

#Region "Output"

        ''' <summary>
        ''' Worked example: if Data is empty, GetAESProperties returns "x=a, y=b, ", the non-aes
        ''' text is empty, position.RCode returns P, stat is "identity", arrow is empty, lineend is
        ''' "butt", and na_rm, show_legend and inherit_aes are False, "" and True, the result is
        ''' geom_segment(aes(x=a, y=b), P stat="identity", lineend="butt", na.rm=FALSE,
        ''' inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim ReturnString As String = ""
                ReturnString = ReturnString + "geom_segment("

                'aes
                If Me.aes.Data <> "" Then
                    ' The test is on Data but the text written is DataFinal; both come from the
                    ' geom_aes object.
                    ReturnString = ReturnString + "data=" + Me.aes.DataFinal + ", "
                End If
                ' Read once into a local so the emptiness test and the append use the same text.
                Dim aes_s As String = Me.aes.GetAESProperties
                If aes_s <> "" Then
                    ReturnString = ReturnString + "aes(" + aes_s
                    ' The trim runs after "aes(" is added, so it cuts the trailing ", " of aes_s;
                    ' "x=a, " becomes aes(x=a, and an aes_s of just ", " collapses to aes( and
                    ' then aes(). If aes_s has no trailing separator, nothing is cut.
                    If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                    ' Closes aes and adds the separator that the next argument relies on.
                    ReturnString = ReturnString & "), "
                End If
                'non-aes
                Dim naes_s As String = Me.aes.GetNonAESProperties
                ' Appended as-is with no separator of its own, so the returned text decides how it
                ' joins the arguments around it.
                If naes_s <> "" Then ReturnString = ReturnString + naes_s

                'Position
                ReturnString = ReturnString + Me.position.RCode

                'statistics
                If Me.stat <> "" Then ReturnString = ReturnString + "stat=""" + Me.stat + """, "

                If Me.arrow <> "" Then ReturnString = ReturnString + "arrow=" + Me.arrow + ", "

                If Me.lineend <> "" Then ReturnString = ReturnString + "lineend=""" + Me.lineend + """, "

                ' Unlike the string arguments just above, na.rm is written in both states.
                If Me.na_rm = True Then
                    ReturnString = ReturnString + "na.rm=TRUE, "
                Else
                    ReturnString = ReturnString + "na.rm=FALSE, "
                End If

                If Me.show_legend <> "" Then ReturnString = ReturnString + "show.legend=" + Me.show_legend + ", "

                If Me.inherit_aes = True Then
                    ReturnString = ReturnString + "inherit.aes=TRUE, "
                Else
                    ReturnString = ReturnString + "inherit.aes=FALSE, "
                End If

                ' Because inherit.aes was just appended with ", ", this check always succeeds
                ' here; "...inherit.aes=TRUE, " becomes "...inherit.aes=TRUE".
                If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                ' Every call ends in " + " and a line break, so the string is meant to be followed
                ' by another ggplot2 term.
                ReturnString = ReturnString + ") + " + vbNewLine

                Return ReturnString

            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Marked for binary serialization; parent is an ordinary field, so the referenced Plot is
    ''' serialized along with the layer and must itself be serializable for that to succeed.
    ''' </summary>
    <Serializable()> _
    Public Class geom_density

        ''' <summary>
        ''' Back-reference to the owning Plot, assigned by the constructor.
        ''' </summary>
        Public parent As Plot

        ''' <summary>
        ''' parent is assigned before the geom_aes is built, so it is already set if geom_aes reads
        ''' it through the Me reference it receives. "density" is the key handed to geom_aes for
        ''' this layer.
        ''' </summary>
        Public Sub New(par As Plot)
            Me.parent = par
            Me.aes = New DataClass.geom_aes("density", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_density"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_density.png"
            End Get
        End Property

        ''' <summary>
        ''' Starts True, so a new layer begins enabled.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Display a smooth density estimate"
            End Get
        End Property

        ''' <summary>
        ''' Stays Nothing until the constructor assigns it; RCode read before that would throw.
        ''' </summary>
        Private m_aes As DataClass.geom_aes
        Public Property aes As DataClass.geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(value As DataClass.geom_aes)
                Me.m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' The field initializer runs before the constructor body, giving each layer its own
        ''' ggPosition with "identity" rather than a shared instance.
        ''' </summary>
        Private m_position As New DataClass.ggPosition("identity")
        Public Property position As DataClass.ggPosition
            Get
                Return Me.m_position
            End Get
            Set(value As DataClass.ggPosition)
                Me.m_position = value
            End Set
        End Property

        'statistics
        Private m_stat As String = "density"
        ''' <summary>
        ''' Default stat name written as stat="density".
        ''' </summary>
        Public Property stat As String
            Get
                Return Me.m_stat
            End Get
            Set(value As String)
                Me.m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Always quoted on output, so the default becomes bw="nrd0", and a numeric bandwidth typed
        ''' here would also be written as a string.
        ''' </summary>
        Private m_bw As String = "nrd0"
        Public Property bw As String
            Get
                Return Me.m_bw
            End Get
            Set(value As String)
                Me.m_bw = value
            End Set
        End Property

        ''' <summary>
        ''' Initialised from the integer literal 1, which VB converts to the string "1"; it is
        ''' written unquoted, as adjust=1.
        ''' </summary>
        Private m_adjust As String = 1
        Public Property adjust As String
            Get
                Return Me.m_adjust
            End Get
            Set(value As String)
                Me.m_adjust = value
            End Set
        End Property

        ''' <summary>
        ''' Quoted on output, giving kernel="gaussian" by default.
        ''' </summary>
        Private m_kernel As String = "gaussian"
        Public Property kernel As String
            Get
                Return Me.m_kernel
            End Get
            Set(value As String)
                Me.m_kernel = value
            End Set
        End Property

        ''' <summary>
        ''' Written in both states, as trim=TRUE or trim=FALSE.
        ''' </summary>
        Private m_trim As Boolean = False
        Public Property trim As Boolean
            Get
                Return Me.m_trim
            End Get
            Set(value As Boolean)
                Me.m_trim = value
            End Set
        End Property


        Private m_na_rm As Boolean = False 'FALSE
        Public Property na_rm As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        ''' <summary>
        ''' An empty value leaves show.legend out of the call entirely.
        ''' </summary>
        Private m_show_legend As String = "" 'NA
        Public Property show_legend As String
            Get
                Return Me.m_show_legend
            End Get
            Set(value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True 'TRUE
        Public Property inherit_aes As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property


#Region "Output"

        ''' <summary>
        ''' With the defaults, an empty Data, empty aes and non-aes text, and position text P, the
        ''' result is geom_density(P stat="density", bw="nrd0", adjust=1, kernel="gaussian",
        ''' trim=FALSE, na.rm=FALSE, inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim ReturnString As String = ""

                ReturnString = ReturnString + "geom_density("

                'aes
                If Me.aes.Data <> "" Then
                    ReturnString = ReturnString + "data=" + Me.aes.DataFinal + ", "
                End If
                Dim aes_s As String = Me.aes.GetAESProperties
                If aes_s <> "" Then
                    ReturnString = ReturnString + "aes(" + aes_s
                    If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                    ReturnString = ReturnString & "), "
                End If
                'non-aes
                Dim naes_s As String = Me.aes.GetNonAESProperties
                If naes_s <> "" Then ReturnString = ReturnString + naes_s

                'Position
                ReturnString = ReturnString + Me.position.RCode

                'statistics
                If Me.stat <> "" Then ReturnString = ReturnString + "stat=""" + Me.stat + """, "
                ' bw and kernel are wrapped in quotes while adjust is not, so adjust must hold
                ' something R reads as a number or expression.
                If Me.bw <> "" Then ReturnString = ReturnString + "bw=""" + Me.bw + """, "
                If Me.adjust <> "" Then ReturnString = ReturnString + "adjust=" + Me.adjust + ", "
                If Me.kernel <> "" Then ReturnString = ReturnString + "kernel=""" + Me.kernel + """, "

                ' trim is written in both states, so it never depends on an R default.
                If Me.trim = True Then
                    ReturnString = ReturnString + "trim=TRUE, "
                Else
                    ReturnString = ReturnString + "trim=FALSE, "
                End If

                If Me.na_rm = True Then
                    ReturnString = ReturnString + "na.rm=TRUE, "
                Else
                    ReturnString = ReturnString + "na.rm=FALSE, "
                End If

                If Me.show_legend <> "" Then ReturnString = ReturnString + "show.legend=" + Me.show_legend + ", "

                If Me.inherit_aes = True Then
                    ReturnString = ReturnString + "inherit.aes=TRUE, "
                Else
                    ReturnString = ReturnString + "inherit.aes=FALSE, "
                End If

                ' Always fires, since the inherit.aes branch just above leaves a trailing ", ".
                If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                ReturnString = ReturnString + ") + " + vbNewLine

                Return ReturnString

            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Serializable on the same terms as geom_density: the parent Plot travels with it.
    ''' </summary>
    <Serializable()> _
    Public Class geom_density_2d

        Public parent As Plot

        ''' <summary>
        ''' Same construction order as the other layers, with "density_2d" as the key given to
        ''' geom_aes.
        ''' </summary>
        Public Sub New(par As Plot)
            Me.parent = par
            Me.aes = New DataClass.geom_aes("density_2d", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_density_2d"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_density2d.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                ' Hint text only; RCode does not use it.
                Return "Contours from a 2d density estimate"
            End Get
        End Property

        Private m_aes As DataClass.geom_aes
        Public Property aes As DataClass.geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(value As DataClass.geom_aes)
                Me.m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Each layer gets a fresh ggPosition starting at "identity".
        ''' </summary>
        Private m_position As New DataClass.ggPosition("identity")
        Public Property position As DataClass.ggPosition
            Get
                Return Me.m_position
            End Get
            Set(value As DataClass.ggPosition)
                Me.m_position = value
            End Set
        End Property

        'statistics
        Private m_stat As String = "density_2d"
        Public Property stat As String
            Get
                Return Me.m_stat
            End Get
            Set(value As String)
                Me.m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Written quoted, as lineend="butt" by default.
        ''' </summary>
        Private m_lineend As String = "butt"
        Public Property lineend As String
            Get
                Return Me.m_lineend
            End Get
            Set(value As String)
                Me.m_lineend = value
            End Set
        End Property

        ''' <summary>
        ''' Written quoted, as linejoin="round" by default.
        ''' </summary>
        Private m_linejoin As String = "round"
        Public Property linejoin As String
            Get
                Return Me.m_linejoin
            End Get
            Set(value As String)
                Me.m_linejoin = value
            End Set
        End Property

        ''' <summary>
        ''' Converted from the integer literal 1 to "1" and written unquoted, as linemitre=1.
        ''' </summary>
        Private m_linemitre As String = 1
        Public Property linemitre As String
            Get
                Return Me.m_linemitre
            End Get
            Set(value As String)
                Me.m_linemitre = value
            End Set
        End Property


        Private m_na_rm As Boolean = False 'FALSE
        Public Property na_rm As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = "" 'NA
        Public Property show_legend As String
            Get
                Return Me.m_show_legend
            End Get
            Set(value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True 'TRUE
        Public Property inherit_aes As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property


#Region "Output"

        ''' <summary>
        ''' Defaults with empty aes parts and position text P give geom_density_2d(P
        ''' stat="density_2d", lineend="butt", linejoin="round", linemitre=1, na.rm=FALSE,
        ''' inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim ReturnString As String = ""

                ReturnString = ReturnString + "geom_density_2d("

                'aes
                If Me.aes.Data <> "" Then
                    ReturnString = ReturnString + "data=" + Me.aes.DataFinal + ", "
                End If
                Dim aes_s As String = Me.aes.GetAESProperties
                If aes_s <> "" Then
                    ReturnString = ReturnString + "aes(" + aes_s
                    If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                    ReturnString = ReturnString & "), "
                End If
                'non-aes
                Dim naes_s As String = Me.aes.GetNonAESProperties
                If naes_s <> "" Then ReturnString = ReturnString + naes_s

                'Position
                ReturnString = ReturnString + Me.position.RCode

                'statistics
                If Me.stat <> "" Then ReturnString = ReturnString + "stat=""" + Me.stat + """, "
                ' lineend and linejoin are written quoted while linemitre is not; any of the three
                ' is left out when empty.
                If Me.lineend <> "" Then ReturnString = ReturnString + "lineend=""" + Me.lineend + """, "
                If Me.linejoin <> "" Then ReturnString = ReturnString + "linejoin=""" + Me.linejoin + """, "
                If Me.linemitre <> "" Then ReturnString = ReturnString + "linemitre=" + Me.linemitre + ", "

                If Me.na_rm = True Then
                    ReturnString = ReturnString + "na.rm=TRUE, "
                Else
                    ReturnString = ReturnString + "na.rm=FALSE, "
                End If

                If Me.show_legend <> "" Then ReturnString = ReturnString + "show.legend=" + Me.show_legend + ", "

                If Me.inherit_aes = True Then
                    ReturnString = ReturnString + "inherit.aes=TRUE, "
                Else
                    ReturnString = ReturnString + "inherit.aes=FALSE, "
                End If

                'end
                If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                ReturnString = ReturnString + ") + " + vbNewLine
                Return ReturnString

            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Serializable like the other layers; its many string arguments are plain fields and serialize
    ''' as they are.
    ''' </summary>
    <Serializable()> _
    Public Class geom_dotplot

        Public parent As Plot

        ''' <summary>
        ''' "dotplot" is the key handed to geom_aes; parent is set first.
        ''' </summary>
        Public Sub New(par As Plot)
            Me.parent = par
            Me.aes = New DataClass.geom_aes("dotplot", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_dotplot"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_dotplot.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Dot plot"
            End Get
        End Property

        Private m_aes As DataClass.geom_aes
        Public Property aes As DataClass.geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(value As DataClass.geom_aes)
                Me.m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at "identity"; changes go through this ggPosition, whose RCode is pasted into the
        ''' call.
        ''' </summary>
        Private m_position As New DataClass.ggPosition("identity")
        Public Property position As DataClass.ggPosition
            Get
                Return Me.m_position
            End Get
            Set(value As DataClass.ggPosition)
                Me.m_position = value
            End Set
        End Property

        'statistics
        Private m_stat As String = "bindot"
        Public Property stat As String
            Get
                Return Me.m_stat
            End Get
            Set(value As String)
                Me.m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' The text NULL is written unquoted, producing binwidth=NULL, which R reads as its NULL
        ''' literal rather than a string; an empty value drops the argument instead.
        ''' </summary>
        Private m_binwidth As String = "NULL"
        Public Property binwidth As String
            Get
                Return Me.m_binwidth
            End Get
            Set(value As String)
                Me.m_binwidth = value
            End Set
        End Property

        ''' <summary>
        ''' Written quoted, so the default gives binaxis="x".
        ''' </summary>
        Private m_binaxis As String = "x"
        Public Property binaxis As String
            Get
                Return Me.m_binaxis
            End Get
            Set(value As String)
                Me.m_binaxis = value
            End Set
        End Property

        ''' <summary>
        ''' Written quoted, as method="dotdensity" by default.
        ''' </summary>
        Private m_method As String = "dotdensity"
        Public Property method As String
            Get
                Return Me.m_method
            End Get
            Set(value As String)
                Me.m_method = value
            End Set
        End Property

        ''' <summary>
        ''' Written quoted, as binpositions="bygroup" by default.
        ''' </summary>
        Private m_binpositions As String = "bygroup"
        Public Property binpositions As String
            Get
                Return Me.m_binpositions
            End Get
            Set(value As String)
                Me.m_binpositions = value
            End Set
        End Property

        ''' <summary>
        ''' Written quoted, as stackdir="up" by default.
        ''' </summary>
        Private m_stackdir As String = "up"
        Public Property stackdir As String
            Get
                Return Me.m_stackdir
            End Get
            Set(value As String)
                Me.m_stackdir = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted, so "1" gives stackratio=1; the text must be valid R.
        ''' </summary>
        Private m_stackratio As String = "1"
        Public Property stackratio As String
            Get
                Return Me.m_stackratio
            End Get
            Set(value As String)
                Me.m_stackratio = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted, as dotsize=1 by default.
        ''' </summary>
        Private m_dotsize As String = "1"
        Public Property dotsize As String
            Get
                Return Me.m_dotsize
            End Get
            Set(value As String)
                Me.m_dotsize = value
            End Set
        End Property

        ''' <summary>
        ''' Written in both states, as stackgroups=TRUE or stackgroups=FALSE.
        ''' </summary>
        Private m_stackgroups As Boolean = False
        Public Property stackgroups As Boolean
            Get
                Return Me.m_stackgroups
            End Get
            Set(value As Boolean)
                Me.m_stackgroups = value
            End Set
        End Property

        ''' <summary>
        ''' Like binwidth, "NULL" is pasted unquoted and gives origin=NULL.
        ''' </summary>
        Private m_origin As String = "NULL"
        Public Property origin As String
            Get
                Return Me.m_origin
            End Get
            Set(value As String)
                Me.m_origin = value
            End Set
        End Property

        ''' <summary>
        ''' Starts True, so right=TRUE is written unless it is changed.
        ''' </summary>
        Private m_right As Boolean = True
        Public Property right As Boolean
            Get
                Return Me.m_right
            End Get
            Set(value As Boolean)
                Me.m_right = value
            End Set
        End Property

        ''' <summary>
        ''' Written unquoted, as width=0.9 by default.
        ''' </summary>
        Private m_width As String = "0.9"
        Public Property width As String
            Get
                Return Me.m_width
            End Get
            Set(value As String)
                Me.m_width = value
            End Set
        End Property

        ''' <summary>
        ''' Written in both states, as drop=TRUE or drop=FALSE.
        ''' </summary>
        Private m_drop As Boolean = False
        Public Property drop As Boolean
            Get
                Return Me.m_drop
            End Get
            Set(value As Boolean)
                Me.m_drop = value
            End Set
        End Property


        Private m_na_rm As Boolean = False 'FALSE
        Public Property na_rm As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = "" 'NA
        Public Property show_legend As String
            Get
                Return Me.m_show_legend
            End Get
            Set(value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True 'TRUE
        Public Property inherit_aes As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

#Region "Output"

        ''' <summary>
        ''' Defaults with empty aes parts and position text P give geom_dotplot(P binwidth=NULL,
        ''' binaxis="x", method="dotdensity", binpositions="bygroup", stackdir="up", stackratio=1,
        ''' dotsize=1, stackgroups=FALSE, origin=NULL, right=TRUE, width=0.9, drop=FALSE,
        ''' na.rm=FALSE, inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim ReturnString As String = ""
                ReturnString = ReturnString + "geom_dotplot("

                'aes
                If Me.aes.Data <> "" Then
                    ReturnString = ReturnString + "data=" + Me.aes.DataFinal + ", "
                End If
                Dim aes_s As String = Me.aes.GetAESProperties
                If aes_s <> "" Then
                    ReturnString = ReturnString + "aes(" + aes_s
                    If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                    ReturnString = ReturnString & "), "
                End If
                'non-aes
                Dim naes_s As String = Me.aes.GetNonAESProperties
                If naes_s <> "" Then ReturnString = ReturnString + naes_s

                'Position
                ReturnString = ReturnString + Me.position.RCode

                'stats
                If Me.binwidth <> "" Then ReturnString = ReturnString + "binwidth=" + Me.binwidth + ", "
                If Me.binaxis <> "" Then ReturnString = ReturnString + "binaxis=""" + Me.binaxis + """, "
                If Me.method <> "" Then ReturnString = ReturnString + "method=""" + Me.method + """, "
                If Me.binpositions <> "" Then ReturnString = ReturnString + "binpositions=""" + Me.binpositions + """, "
                If Me.stackdir <> "" Then ReturnString = ReturnString + "stackdir=""" + Me.stackdir + """, "
                If Me.stackratio <> "" Then ReturnString = ReturnString + "stackratio=" + Me.stackratio + ", "
                If Me.dotsize <> "" Then ReturnString = ReturnString + "dotsize=" + Me.dotsize + ", "
                ' stackgroups, right and drop have no omitted state and are always written.
                If Me.stackgroups = True Then
                    ReturnString = ReturnString + "stackgroups=TRUE, "
                Else
                    ReturnString = ReturnString + "stackgroups=FALSE, "
                End If
                If Me.origin <> "" Then ReturnString = ReturnString + "origin=" + Me.origin + ", "
                If Me.right = True Then
                    ReturnString = ReturnString + "right=TRUE, "
                Else
                    ReturnString = ReturnString + "right=FALSE, "
                End If
                If Me.width <> "" Then ReturnString = ReturnString + "width=" + Me.width + ", "
                If Me.drop = True Then
                    ReturnString = ReturnString + "drop=TRUE, "
                Else
                    ReturnString = ReturnString + "drop=FALSE, "
                End If

                If Me.na_rm = True Then
                    ReturnString = ReturnString + "na.rm=TRUE, "
                Else
                    ReturnString = ReturnString + "na.rm=FALSE, "
                End If

                If Me.show_legend <> "" Then ReturnString = ReturnString + "show.legend=" + Me.show_legend + ", "

                If Me.inherit_aes = True Then
                    ReturnString = ReturnString + "inherit.aes=TRUE, "
                Else
                    ReturnString = ReturnString + "inherit.aes=FALSE, "
                End If

                ' The trailing ", " from inherit.aes is cut before the closing parenthesis.
                If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                ReturnString = ReturnString + ") + " + vbNewLine

                Return ReturnString

            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Serializable; the parent Plot and the geom_aes object are both part of what is serialized.
    ''' </summary>
    <Serializable()> _
    Public Class geom_errorbar

        Public parent As Plot

        ''' <summary>
        ''' "errorbar" is the key handed to geom_aes.
        ''' </summary>
        Public Sub New(par As Plot)
            Me.parent = par
            Me.aes = New DataClass.geom_aes("errorbar", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_errorbar"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_errorbar.png "
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Vertical error bars"
            End Get
        End Property

        Private m_aes As DataClass.geom_aes
        Public Property aes As DataClass.geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(value As DataClass.geom_aes)
                Me.m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at "identity" with its own ggPosition instance.
        ''' </summary>
        Private m_position As New DataClass.ggPosition("identity")
        Public Property position As DataClass.ggPosition
            Get
                Return Me.m_position
            End Get
            Set(value As DataClass.ggPosition)
                Me.m_position = value
            End Set
        End Property

        'statistics
        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return Me.m_stat
            End Get
            Set(value As String)
                Me.m_stat = value
            End Set
        End Property

        Private m_na_rm As Boolean = False 'FALSE
        Public Property na_rm As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = "" 'NA
        Public Property show_legend As String
            Get
                Return Me.m_show_legend
            End Get
            Set(value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True 'TRUE
        Public Property inherit_aes As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

#Region "Output"

        ''' <summary>
        ''' With the defaults, empty aes parts and position text P, this gives geom_errorbar(P
        ''' stat="identity", na.rm=FALSE, inherit.aes=TRUE) + and a newline, which is the shortest
        ''' form among these layers.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim ReturnString As String = ""
                ReturnString = ReturnString + "geom_errorbar("

                'aes
                If Me.aes.Data <> "" Then
                    ReturnString = ReturnString + "data=" + Me.aes.DataFinal + ", "
                End If
                Dim aes_s As String = Me.aes.GetAESProperties
                If aes_s <> "" Then
                    ReturnString = ReturnString + "aes(" + aes_s
                    If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                    ReturnString = ReturnString & "), "
                End If
                'non-aes
                Dim naes_s As String = Me.aes.GetNonAESProperties
                If naes_s <> "" Then ReturnString = ReturnString + naes_s

                'Position
                ReturnString = ReturnString + Me.position.RCode

                'stats
                If Me.stat <> "" Then ReturnString = ReturnString + "stat=""" + Me.stat + """, "

                If Me.na_rm = True Then
                    ReturnString = ReturnString + "na.rm=TRUE, "
                Else
                    ReturnString = ReturnString + "na.rm=FALSE, "
                End If

                If Me.show_legend <> "" Then ReturnString = ReturnString + "show.legend=" + Me.show_legend + ", "

                If Me.inherit_aes = True Then
                    ReturnString = ReturnString + "inherit.aes=TRUE, "
                Else
                    ReturnString = ReturnString + "inherit.aes=FALSE, "
                End If

                ' Always trims, because inherit.aes always ends with ", ".
                If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                ReturnString = ReturnString + ") + " + vbNewLine

                Return ReturnString

            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Same shape as geom_errorbar, differing only in its names, key, image and tooltip text.
    ''' </summary>
    <Serializable()> _
    Public Class geom_errorbarh

        Public parent As Plot

        ''' <summary>
        ''' "errorbarh" is the key handed to geom_aes.
        ''' </summary>
        Public Sub New(par As Plot)
            Me.parent = par
            Me.aes = New DataClass.geom_aes("errorbarh", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_errorbarh"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_errorbarh.png "
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Horizontal error bars"
            End Get
        End Property

        Private m_aes As DataClass.geom_aes
        Public Property aes As DataClass.geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(value As DataClass.geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Private m_position As New DataClass.ggPosition("identity")
        Public Property position As DataClass.ggPosition
            Get
                Return Me.m_position
            End Get
            Set(value As DataClass.ggPosition)
                Me.m_position = value
            End Set
        End Property

        'statistics
        Private m_stat As String = "identity"
        Public Property stat As String
            Get
                Return Me.m_stat
            End Get
            Set(value As String)
                Me.m_stat = value
            End Set
        End Property

        Private m_na_rm As Boolean = False 'FALSE
        Public Property na_rm As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = "" 'NA
        Public Property show_legend As String
            Get
                Return Me.m_show_legend
            End Get
            Set(value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True 'TRUE
        Public Property inherit_aes As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

#Region "Output"

        ''' <summary>
        ''' The steps match geom_errorbar; with defaults and position text P the result is
        ''' geom_errorbarh(P stat="identity", na.rm=FALSE, inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim ReturnString As String = ""
                ReturnString = ReturnString + "geom_errorbarh("

                'aes
                If Me.aes.Data <> "" Then
                    ReturnString = ReturnString + "data=" + Me.aes.DataFinal + ", "
                End If
                Dim aes_s As String = Me.aes.GetAESProperties
                If aes_s <> "" Then
                    ReturnString = ReturnString + "aes(" + aes_s
                    If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                    ReturnString = ReturnString & "), "
                End If
                'non-aes
                Dim naes_s As String = Me.aes.GetNonAESProperties
                If naes_s <> "" Then ReturnString = ReturnString + naes_s

                'Position
                ReturnString = ReturnString + Me.position.RCode

                'stats
                If Me.stat <> "" Then ReturnString = ReturnString + "stat=""" + Me.stat + """, "

                If Me.na_rm = True Then
                    ReturnString = ReturnString + "na.rm=TRUE, "
                Else
                    ReturnString = ReturnString + "na.rm=FALSE, "
                End If

                If Me.show_legend <> "" Then ReturnString = ReturnString + "show.legend=" + Me.show_legend + ", "

                If Me.inherit_aes = True Then
                    ReturnString = ReturnString + "inherit.aes=TRUE, "
                Else
                    ReturnString = ReturnString + "inherit.aes=FALSE, "
                End If

                ' The ", " left by inherit.aes is removed here.
                If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                ReturnString = ReturnString + ") + " + vbNewLine

                Return ReturnString

            End Get
        End Property

#End Region

    End Class

    <Serializable()> _
    Public Class geom_freqpoly

        Public parent As Plot

        ''' <summary>
        ''' "freqpoly" is the key handed to geom_aes; parent is set first.
        ''' </summary>
        Public Sub New(par As Plot)
            Me.parent = par
            Me.aes = New DataClass.geom_aes("freqpoly", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_freqpoly"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_freqpoly.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Frequency polygon"
            End Get
        End Property

        Private m_aes As DataClass.geom_aes
        Public Property aes As DataClass.geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(value As DataClass.geom_aes)
                Me.m_aes = value
            End Set
        End Property

        Private m_position As New DataClass.ggPosition("identity")
        Public Property position As DataClass.ggPosition
            Get
                Return Me.m_position
            End Get
            Set(value As DataClass.ggPosition)
                Me.m_position = value
            End Set
        End Property

        'statistics
        Private m_stat As String = "bin"
        Public Property stat As String
            Get
                Return Me.m_stat
            End Get
            Set(value As String)
                Me.m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' "NULL" is pasted unquoted, giving binwidth=NULL; an empty value drops the argument.
        ''' </summary>
        Private m_binwidth As String = "NULL"
        Public Property binwidth As String
            Get
                Return Me.m_binwidth
            End Get
            Set(value As String)
                Me.m_binwidth = value
            End Set
        End Property

        Private m_na_rm As Boolean = False 'FALSE
        Public Property na_rm As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property

        Private m_show_legend As String = "" 'NA
        Public Property show_legend As String
            Get
                Return Me.m_show_legend
            End Get
            Set(value As String)
                Me.m_show_legend = value
            End Set
        End Property

        Private m_inherit_aes As Boolean = True 'TRUE
        Public Property inherit_aes As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property

#Region "Output"

        ''' <summary>
        ''' Defaults with empty aes parts and position text P give geom_freqpoly(P stat="bin",
        ''' binwidth=NULL, na.rm=FALSE, inherit.aes=TRUE) + and a newline.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim ReturnString As String = ""
                ReturnString = ReturnString + "geom_freqpoly("

                'aes
                If Me.aes.Data <> "" Then
                    ReturnString = ReturnString + "data=" + Me.aes.DataFinal + ", "
                End If
                Dim aes_s As String = Me.aes.GetAESProperties
                If aes_s <> "" Then
                    ReturnString = ReturnString + "aes(" + aes_s
                    If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                    ReturnString = ReturnString & "), "
                End If
                'non-aes
                Dim naes_s As String = Me.aes.GetNonAESProperties
                If naes_s <> "" Then ReturnString = ReturnString + naes_s

                'Position
                ReturnString = ReturnString + Me.position.RCode

                'statistics
                If Me.stat <> "" Then ReturnString = ReturnString + "stat=""" + Me.stat + """, "
                ' binwidth is unquoted, unlike stat just above, so it must be a number or R
                ' expression.
                If Me.binwidth <> "" Then ReturnString = ReturnString + "binwidth=" + Me.binwidth + ", "

                If Me.na_rm = True Then
                    ReturnString = ReturnString + "na.rm=TRUE, "
                Else
                    ReturnString = ReturnString + "na.rm=FALSE, "
                End If

                If Me.show_legend <> "" Then ReturnString = ReturnString + "show.legend=" + Me.show_legend + ", "

                If Me.inherit_aes = True Then
                    ReturnString = ReturnString + "inherit.aes=TRUE, "
                Else
                    ReturnString = ReturnString + "inherit.aes=FALSE, "
                End If

                ' Removes the ", " that inherit.aes leaves.
                If ReturnString.EndsWith(", ") Then ReturnString = ReturnString.Substring(0, ReturnString.Length - 2)
                ReturnString = ReturnString + ") + " + vbNewLine

                Return ReturnString

            End Get
        End Property

#End Region

    End Class

    <Serializable()> _
    Partial Public Class geom_histogram

        Public parent As Plot

        ''' <summary>
        ''' "histogram" is the key handed to geom_aes; parent is set first.
        ''' </summary>
        Public Sub New(par As Plot)
            Me.parent = par
            Me.aes = New DataClass.geom_aes("histogram", Me)
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return "geom_histogram"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/geom_histogram.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                Return "Histogram"
            End Get
        End Property

        Private m_aes As DataClass.geom_aes
        Public Property aes As DataClass.geom_aes
            Get
                Return Me.m_aes
            End Get
            Set(value As DataClass.geom_aes)
                Me.m_aes = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other layers here, the position starts at "stack" rather than "identity".
        ''' </summary>
        Private m_position As New DataClass.ggPosition("stack")
        Public Property position As DataClass.ggPosition
            Get
                Return Me.m_position
            End Get
            Set(value As DataClass.ggPosition)
                Me.m_position = value
            End Set
        End Property

        'statistics
        Private m_stat As String = "bin"
        Public Property stat As String
            Get
                Return Me.m_stat
            End Get
            Set(value As String)
                Me.m_stat = value
            End Set
        End Property

        ''' <summary>
        ''' Starts empty, whereas the binwidth fields of geom_dotplot and geom_freqpoly start at
        ''' "NULL"; in those layers' RCode an empty string means the argument is left out.
        ''' </summary>
        Private m_binwidth As String = ""

        ''' <summary>
        ''' Starts empty.
        ''' </summary>
        Private m_bins As String = ""

        ''' <summary>
        ''' Starts empty.
        ''' </summary>
        Private m_breaks As String = ""

        ''' <summary>
        ''' Starts False, matching the na_rm default of the other layers.
        ''' </summary>
        Private m_na_rm As Boolean = False 'FALSE

        Private m_show_legend As String = "" 'NA

        ''' <summary>
        ''' Starts True, as in the other layers.
        ''' </summary>
        Private m_inherit_aes As Boolean = True 'TRUE

    End Class

End Class
