' Holds the settings for one kernel density layer and turns them into a line of R plotting code.
' Callers set the string and Boolean properties and then read RCode. RCode builds a
' stat_density(...) call from these parts, in order: the data, an aes() mapping, the attached
' stat_geom's own properties, the geom name, the position's code and the density arguments. It
' then appends " + " and a newline so that layers can be chained. DataFinal supplies the data
' argument, and the constructor sets up the geom and the computed variable names.
Option Strict Off

Imports System.Xml.Serialization
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Editor.LangRes
Imports System

Partial Public Class DataClass

    <Serializable()> _
    Public Class stat_density

        ''' <summary>
        ''' Owning plot; no member of this class assigns or reads it.
        ''' </summary>
        Public parent As Plot

#Region "stat_ properties"

        Public ReadOnly Property Text() As String
            Get
                Return ("stat_density")
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' Defaults to True; RCode ignores this flag, so it has an effect only where other code
        ''' checks it.
        ''' </summary>
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return ("1d kernel density estimate.")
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
        Private m_DataFilter As String = ""

        Public Property Data() As String
            Get
                Return (m_Data)
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property
        Private m_Data As String = ""

        ''' <summary>
        ''' Builds the data argument. An empty filter returns the frame name unchanged; any other
        ''' filter produces subset(frame, filter). For example, Data "df" with the filter "a &gt; 1"
        ''' &amp; vbNewLine &amp; "&amp; b &lt; 2" gives subset(df, a &gt; 1 &amp; b &lt; 2).
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                'if the filter is empty, deliver orignal dataframe, else subset
                If Me.DataFilter = "" Then
                    Return (m_Data)
                Else
                    ' Only CR+LF pairs are turned into spaces so that a multi-line filter fits on
                    ' one R line; a bare LF is kept.
                    Dim Subs As String = "subset(" + m_Data + ", " + Me.DataFilter.ToString().Replace(vbNewLine, " ") + ")"
                    Return (Subs)
                End If
            End Get
        End Property

        'stat properties
        Public Property x() As String
            Get
                Return (m_x)
            End Get
            Set(value As String)
                m_x = value
            End Set
        End Property
        Private m_x As String = ""

        Public Property position() As ggPosition
            Get
                Return (m_position)
            End Get
            Set(value As ggPosition)
                Me.m_position = value
            End Set
        End Property
        ''' <summary>
        ''' The position starts as stack, while the other stat classes here start with identity; the
        ''' position's own RCode writes this part of the call.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("stack")

        Public Property na_rm() As Boolean
            Get
                Return (m_na_rm)
            End Get
            Set(value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property
        Private m_na_rm As Boolean = False

        ''' <summary>
        ''' The value is inserted unquoted, so it must already be valid R text; an empty value
        ''' leaves show.legend out of the call.
        ''' </summary>
        Public Property show_legend() As String
            Get
                Return (m_show_legend)
            End Get
            Set(value As String)
                Me.m_show_legend = value
            End Set
        End Property
        Private m_show_legend As String = ""

        Public Property inherit_aes() As Boolean
            Get
                Return (m_inherit_aes)
            End Get
            Set(value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property
        Private m_inherit_aes As Boolean = True

        'geom
        Public m_geom As stat_geom

        'computed variables
        Public ComputedVariables As New List(Of String)

        'stat_density properties
        Public Property bw() As String
            Get
                Return (m_bw)
            End Get
            Set(value As String)
                m_bw = value
            End Set
        End Property
        ''' <summary>
        ''' The bandwidth rule is written inside quotes, so the default produces bw="nrd0". The
        ''' kernel name is quoted the same way.
        ''' </summary>
        Private m_bw As String = "nrd0"

        Public Property adjust() As String
            Get
                Return (m_adjust)
            End Get
            Set(value As String)
                m_adjust = value
            End Set
        End Property
        ''' <summary>
        ''' adjust and n are inserted without quotes, so they must be R numbers or expressions, such
        ''' as adjust=1 and n=512 by default.
        ''' </summary>
        Private m_adjust As String = "1"

        Public Property kernel() As String
            Get
                Return (m_kernel)
            End Get
            Set(value As String)
                m_kernel = value
            End Set
        End Property
        Private m_kernel As String = "gaussian"

        Public Property trim() As Boolean
            Get
                Return (m_trim)
            End Get
            Set(value As Boolean)
                m_trim = value
            End Set
        End Property
        Private m_trim As Boolean = False

        Public Property n() As String
            Get
                Return (m_n)
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property
        Private m_n As String = "512"

#End Region

        'default constructor
        Public Sub New()
            ' Fixes the geom to area, sets only its X flag, and registers three computed variable
            ' names. RCode needs m_geom to be non-null.
            m_geom = New stat_geom("area")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = False
            m_geom.is_Z_applied = False

            ' ComputedVariables is filled only here; RCode never reads it.
            Me.ComputedVariables.Add("..density..")
            Me.ComputedVariables.Add("..count..")
            Me.ComputedVariables.Add("..scaled..")
        End Sub

        'this property assembles and throws the RCode for this geom
        Public ReadOnly Property RCode() As String
            Get
                ' Each clause adds its text followed by ", ", and the last separator is removed at
                ' the end.
                Dim r As String = ""

                'stat_density
                r = r + "stat_density("
                ' The test is on Data, not DataFinal, so a filter set without a data name adds
                ' nothing.
                If (Me.Data <> "") Then
                    r = r + "data=" + DataFinal + ", "
                End If
                ' aes() is written only when x is set or the geom reports aesthetic properties.
                If (Me.x <> "" Or m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then aes = aes + "x=" + Me.x + ", "
                    If (m_geom.GetAESProperties <> "") Then aes = aes + m_geom.GetAESProperties()

                    ' Removes the separator left after x when the geom adds nothing. With x "age",
                    ' the text goes from aes(x=age, to aes(x=age and then to aes(x=age), .
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    r = r + aes
                End If
                If (m_geom.GetNonAESProperties <> "") Then
                    r = r + m_geom.GetNonAESProperties
                End If
                r = r + "geom=""" + m_geom.Name + """, "
                r = r + Me.position.RCode()

                If (Me.bw <> "") Then r = r + "bw=""" + Me.bw + """, "
                If (Me.adjust <> "") Then r = r + "adjust=" + Me.adjust + ", "
                If (Me.kernel <> "") Then r = r + "kernel=""" + Me.kernel + """, "

                ' trim, na.rm and inherit.aes are always written as TRUE or FALSE, so r always
                ' ends in ", " before the final trim.
                If Me.trim = True Then r = r + "trim=TRUE, " Else r = r + "trim=FALSE, "

                If (Me.n <> "") Then r = r + "n=" + Me.n + ", "

                If Me.na_rm = True Then r = r + "na.rm=TRUE, " Else r = r + "na.rm=FALSE, "
                If (Me.show_legend <> "") Then r = r + "show.legend=" + Me.show_legend + ", "
                If Me.inherit_aes = True Then r = r + "inherit.aes=TRUE, " Else r = r + "inherit.aes=FALSE, "

                ' Removes one separator, then closes the call and appends " + " and a newline so
                ' the next layer can follow.
                If (r.EndsWith(", ")) Then r = r.Substring(0, r.Length - 2)
                r = r + ") + " + vbNewLine

                Return (r)
            End Get
        End Property


    End Class
End Class
