' Stores the options for an empirical cumulative distribution layer and produces the matching
' stat_ecdf(...) line of R code. The properties hold the data, filter, x and y mappings, position,
' pad and n, along with the shared na.rm, show.legend and inherit.aes flags. The constructor pairs
' the layer with a step geom. Reading RCode builds the text from these values plus whatever the
' geom and position objects contribute. The result ends in " + " and a newline.
Option Strict Off

Imports System.Xml.Serialization
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Editor.LangRes
Imports System

Partial Public Class DataClass

    <Serializable()> _
    Public Class stat_ecdf

        ''' <summary>
        ''' Owning plot; this class never assigns or reads it.
        ''' </summary>
        Public parent As Plot


#Region "stat_ properties"

        Public ReadOnly Property Text() As String
            Get
                Return ("stat_ecdf")
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' True by default; the generated code does not depend on it.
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
                Return ("Empirical Cumulative Density Function")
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
        ''' When Data is "df" and the filter is "x &gt; 0", this returns subset(df, x &gt; 0); with
        ''' no filter it returns just df.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                'if the filter is empty, deliver orignal dataframe, else subset
                If Me.DataFilter = "" Then
                    Return (m_Data)
                Else
                    ' Replaces vbNewLine, which is CR+LF, with one space; other line endings stay
                    ' in the text.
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

        Public Property y() As String
            Get
                Return (m_y)
            End Get
            Set(value As String)
                m_y = value
            End Set
        End Property
        Private m_y As String = ""

        Public Property position() As ggPosition
            Get
                Return (m_position)
            End Get
            Set(value As ggPosition)
                Me.m_position = value
            End Set
        End Property
        ''' <summary>
        ''' Begins as identity; ggPosition writes its own part of the call.
        ''' </summary>
        Private m_position As ggPosition = New ggPosition("identity")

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
        ''' Copied into the call without quotes, for example show.legend=FALSE; an empty value omits
        ''' the argument.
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

        'stat_ecdf properties
        Public Property pad() As Boolean
            Get
                Return (m_pad)
            End Get
            Set(value As Boolean)
                m_pad = value
            End Set
        End Property
        ''' <summary>
        ''' Always written out, as pad=TRUE by default or pad=FALSE.
        ''' </summary>
        Private m_pad As Boolean = True

        Public Property n() As String
            Get
                Return (m_n)
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property
        ''' <summary>
        ''' Empty by default, so n is left out unless a value is set; when set, it is written
        ''' unquoted.
        ''' </summary>
        Private m_n As String = ""


#End Region

        'default constructor
        Public Sub New()
            ' Attaches a step geom and sets only its X flag, even though this class also has a y
            ' mapping. Two computed variables are listed.
            m_geom = New stat_geom("step")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = False
            m_geom.is_Z_applied = False

            Me.ComputedVariables.Add("..x..")
            Me.ComputedVariables.Add("..y..")
        End Sub

        'this property assembles and throws the RCode for this geom
        Public ReadOnly Property RCode() As String
            Get
                ' Clauses are added in a fixed order; each one ends in ", " so that the final trim
                ' only has to remove a single separator.
                Dim r As String = ""

                'stat_ecdf
                r = r + "stat_ecdf("
                ' A filter without a Data value is ignored, because this checks Data rather than
                ' DataFinal.
                If (Me.Data <> "") Then
                    r = r + "data=" + DataFinal + ", "
                End If
                ' aes() is skipped entirely when neither mapping is set and the geom reports no
                ' aesthetics.
                If (Me.x <> "" Or Me.y <> "" Or m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then aes = aes + "x=" + Me.x + ", "
                    If (Me.y <> "") Then aes = aes + "y=" + Me.y + ", "

                    ' The geom's text is appended after x and y. With x "a" and the geom giving
                    ' "colour=g", the mapping reads aes(x=a, colour=g), .
                    If (m_geom.GetAESProperties <> "") Then aes = aes + m_geom.GetAESProperties()

                    ' When only y is set, for example y "v", aes(y=v, is trimmed to aes(y=v before
                    ' ")" and the separator are added.
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    r = r + aes
                End If
                If (m_geom.GetNonAESProperties <> "") Then
                    r = r + m_geom.GetNonAESProperties
                End If
                ' The geom name is quoted, giving geom="step" for a new instance.
                r = r + "geom=""" + m_geom.Name + """, "
                r = r + Me.position.RCode()

                If Me.pad = True Then r = r + "pad=TRUE, " Else r = r + "pad=FALSE, "

                If (Me.n <> "") Then r = r + "n=" + Me.n + ", "

                ' na.rm and inherit.aes are always written, so a trailing separator is always
                ' present for the trim below.
                If Me.na_rm = True Then r = r + "na.rm=TRUE, " Else r = r + "na.rm=FALSE, "
                If (Me.show_legend <> "") Then r = r + "show.legend=" + Me.show_legend + ", "
                If Me.inherit_aes = True Then r = r + "inherit.aes=TRUE, " Else r = r + "inherit.aes=FALSE, "

                ' After the separator is removed, the call is closed with ") + " and a newline.
                If (r.EndsWith(", ")) Then r = r.Substring(0, r.Length - 2)
                r = r + ") + " + vbNewLine

                Return (r)
            End Get
        End Property

    End Class
End Class
