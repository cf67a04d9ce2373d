' Defines two layer classes that turn user settings into R source for ggforce area annotations:
' one draws ellipses and one draws rectangles. Each class holds a parent Plot, a geom_aes created
' in its constructor, a ggPosition, and plain properties whose values are R expressions stored as
' text. Reading RCode walks these in a fixed order: data, aes mapping, fixed aesthetics, position,
' stat, geom-specific arguments, na.rm, show.legend, inherit.aes. Each is written as "name=value,
' ", and the last separator is removed before the call is closed with ") + " and a newline.
Imports System
Imports System.Math
Imports System.ComponentModel

Partial Public Class DataClass
#Region "Plot Layers"

    ''' <summary>
    ''' Settings for one ggforce::geom_mark_ellipse layer. String options hold R source text that
    ''' is inserted verbatim. An empty string leaves the argument out, so the R default applies.
    ''' </summary>
    <Serializable()>
    Public Class geom_mark_ellipsis
        ''' <summary>
        ''' The Plot that owns this layer, stored from the constructor argument.
        ''' </summary>
        Public parent As Plot
        Sub New(ByVal par As Plot)
            MyBase.New()
            parent = par
            ' The geom_aes receives a layer key and a reference back to this layer. RCode reads
            ' aes without checking it, so setting aes to Nothing through the setter makes RCode
            ' throw a NullReferenceException.
            aes = New geom_aes("mark_ellipsis", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_mark_ellipsis"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                ' A pack-style path to an icon resource in a referenced assembly. It is returned
                ' as text and not resolved here.
                Return "/Norvetix;component/Images/geom_mark_elipsis.png"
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
                Return "Annotate areas with ellipses"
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
        ''' The default position is built from the name "identity", and RCode inserts whatever that
        ''' object's RCode returns.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal Value As String)
                m_stat = Value
            End Set
        End Property
        ''' <summary>
        ''' Held as a bare name because RCode adds the surrounding quotes, so "identity" is written
        ''' as stat="identity". An empty string leaves stat out of the call.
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
        ''' <summary>
        ''' Unlike the string options, na_rm and inherit_aes are always written as TRUE or FALSE, so
        ''' the R defaults never apply to them.
        ''' </summary>
        Private m_na_rm As Boolean = False
        Public Property show_legend As String
            Get
                Return m_show_legend
            End Get
            Set(ByVal Value As String)
                m_show_legend = Value
            End Set
        End Property
        ''' <summary>
        ''' Empty by default, so show.legend is omitted. Any non-empty text, such as NA or FALSE, is
        ''' passed through unquoted.
        ''' </summary>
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
        Public Property tol As String
            Get
                Return m_tol
            End Get
            Set(ByVal Value As String)
                m_tol = Value
            End Set
        End Property
        ''' <summary>
        ''' Written as tol=0.01 by default. Clearing it to an empty string drops the argument.
        ''' </summary>
        Private m_tol As String = "0.01"
        Public Property n As String
            Get
                Return m_n
            End Get
            Set(ByVal Value As String)
                m_n = Value
            End Set
        End Property
        Private m_n As String = "100"
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal Value As String)
                m_expand = Value
            End Set
        End Property
        ''' <summary>
        ''' The doubled quotes are VB escapes, so the stored text is unit(5, "mm"). That text is
        ''' written unquoted as expand=unit(5, "mm").
        ''' </summary>
        Private m_expand As String = "unit(5, ""mm"")"
        Public Property radius As String
            Get
                Return m_radius
            End Get
            Set(ByVal Value As String)
                m_radius = Value
            End Set
        End Property
        ''' <summary>
        ''' A plain number, so with defaults the call carries radius=0.
        ''' </summary>
        Private m_radius As String = "0"
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String
                '------------------------------------------ Determine geom
                R = ""
                ' Every fragment ends in ", ", so any argument can be added or omitted on its own.
                ' Only the separator after the last fragment is removed at the end.
                R &= "ggforce::geom_mark_ellipse("
                '------------------------------------------ Aes
                If aes.Data <> "" Then R &= "data=" & aes.DataFinal & ", "
                ' Mapped aesthetics are wrapped in aes(...). Nothing at all is written when the
                ' aes text is empty.
                Dim AESProp As String = aes.GetAESProperties
                If AESProp <> "" Then
                    R &= "aes(" & AESProp
                    ' Drops the ", " left by the aes text before the closing parenthesis. Text
                    ' without a trailing separator is kept whole.
                    If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                    R &= "), "
                End If

                ' Fixed aesthetic settings go directly into the call, not inside aes(). This text
                ' must bring its own trailing ", " because position text follows with no separator
                ' added.
                Dim noAESProp As String = aes.GetNonAESProperties
                If noAESProp <> "" Then
                    R &= noAESProp
                End If

                ' Position text is appended with no separator added, so it must be empty or end in
                ' ", " for stat= to stay a separate argument.
                R &= position.RCode                             '<---Passing a Position

                '------------------------------------------ Stat
                If stat <> "" Then R &= "stat=""" & stat & """, "

                '------------------------------------------ Geom Specific
                If tol <> "" Then R &= "tol=" & tol & ", "
                ' n, expand and radius follow the same rule as tol: non-empty text is written
                ' unquoted as name=value.
                If n <> "" Then R &= "n=" & n & ", "
                If expand <> "" Then R &= "expand=" & expand & ", "
                If radius <> "" Then R &= "radius=" & radius & ", "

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
                ' With no aes or position text and all defaults, this gives
                ' ggforce::geom_mark_ellipse(stat="identity", tol=0.01, n=100, expand=unit(5,
                ' "mm"), radius=0, na.rm=FALSE, inherit.aes=TRUE) + followed by a newline.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                ' The trailing "+" leaves the R expression unfinished, so the caller must append
                ' another layer or plot component after this text.
                R &= ") + " & vbNewLine
                Return R
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Settings for one ggforce::geom_mark_rect layer, built like the ellipse layer but without tol
    ''' and n. String options are R source inserted verbatim, and empty ones are omitted.
    ''' </summary>
    <Serializable()>
    Public Class geom_mark_rect
        Public parent As Plot
        Sub New(ByVal par As Plot)
            MyBase.New()
            parent = par
            ' Passes the key "mark_rect" and this layer to geom_aes. RCode relies on aes being
            ' set.
            aes = New geom_aes("mark_rect", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_mark_rect"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_mark_rect.png"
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
                Return "Annotate areas with rectangles"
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
        ''' As in the ellipse layer, the position starts from "identity", and its RCode text is
        ''' inserted unchanged.
        ''' </summary>
        Private m_position As New ggPosition("identity")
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
        Public Property expand As String
            Get
                Return m_expand
            End Get
            Set(ByVal Value As String)
                m_expand = Value
            End Set
        End Property
        Private m_expand As String = "unit(5, ""mm"")"
        Public Property radius As String
            Get
                Return m_radius
            End Get
            Set(ByVal Value As String)
                m_radius = Value
            End Set
        End Property
        ''' <summary>
        ''' This default is a unit() call in millimetres, whereas the ellipse layer's radius default
        ''' is a plain 0. Both are written unquoted.
        ''' </summary>
        Private m_radius As String = "unit(2.5, ""mm"")"
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String
                '------------------------------------------ Determine geom
                R = ""
                ' Arguments follow the same order as the ellipse layer, minus tol and n.
                R &= "ggforce::geom_mark_rect("
                '------------------------------------------ Aes
                If aes.Data <> "" Then R &= "data=" & aes.DataFinal & ", "
                Dim AESProp As String = aes.GetAESProperties
                If AESProp <> "" Then
                    R &= "aes(" & AESProp
                    ' For example, aes text "x=a, " is closed as "aes(x=a), ".
                    If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                    R &= "), "
                End If

                Dim noAESProp As String = aes.GetNonAESProperties
                If noAESProp <> "" Then
                    R &= noAESProp
                End If

                ' Same rule as for the ellipse layer: the position text must be empty or end in ",
                ' ".
                R &= position.RCode                             '<---Passing a Position

                '------------------------------------------ Stat
                If stat <> "" Then R &= "stat=""" & stat & """, "

                '------------------------------------------ Geom Specific
                If expand <> "" Then R &= "expand=" & expand & ", "
                ' With defaults, this step writes expand=unit(5, "mm"), radius=unit(2.5, "mm"),
                ' into the call.
                If radius <> "" Then R &= "radius=" & radius & ", "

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
                ' With defaults and empty aes and position text, the finished call is
                ' ggforce::geom_mark_rect(stat="identity", expand=unit(5, "mm"), radius=unit(2.5,
                ' "mm"), na.rm=FALSE, inherit.aes=TRUE) followed by " + " and a newline.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R &= ") + " & vbNewLine
                Return R
            End Get
        End Property
    End Class

#End Region
End Class
