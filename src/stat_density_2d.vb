' Describes a two-dimensional density layer and writes it out as a stat_density_2d(...) call in R.
' The properties hold the data frame name, an optional row filter, the x and y mappings, the
' position, and the contour, n and h arguments. The constructor attaches a stat_geom named
' density_2d. RCode then combines everything in a fixed order: data, aes(), the geom's extra
' properties, the geom name, the position, the density arguments and then the common flags. It
' ends the text with " + " and a newline.
Imports System.Xml.Serialization
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Editor.LangRes
Imports System

Partial Public Class DataClass

    <Serializable()> _
    Public Class stat_density_2d

        ''' <summary>
        ''' Owning plot; nothing in this class sets or uses it.
        ''' </summary>
        Public parent As Plot


#Region "stat_ properties"

        ''' <summary>
        ''' Matches the function name that RCode writes.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return ("stat_density_2d")
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' Defaults to True; RCode produces the same text whatever this flag holds.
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
                Return ("2d density estimation.")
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
        ''' When DataFilter is empty, or Nothing (which VB compares as equal to ""), this returns
        ''' m_Data as is. Otherwise it wraps m_Data in subset(), with the filter as the second
        ''' argument.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                'if the filter is empty, deliver orignal dataframe, else subset
                If Me.DataFilter = "" Then
                    Return (m_Data)
                Else
                    ' The filter is inserted verbatim apart from CR+LF becoming a space, so it
                    ' must be a valid R condition on the frame's columns.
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
        ''' Starts as identity; the position's own RCode writes this part of the call.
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
        ''' This is a string, not a Boolean, so it can stay empty; when empty, show.legend is left
        ''' out of the output.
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

        'stat_density_2d properties
        Public Property contour() As Boolean
            Get
                Return (m_contour)
            End Get
            Set(value As Boolean)
                m_contour = value
            End Set
        End Property
        ''' <summary>
        ''' Always written as contour=TRUE or contour=FALSE.
        ''' </summary>
        Private m_contour As Boolean = True

        Public Property n() As String
            Get
                Return (m_n)
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property
        ''' <summary>
        ''' Written unquoted as n=100 by default.
        ''' </summary>
        Private m_n As String = "100"

        Public Property h() As String
            Get
                Return (m_h)
            End Get
            Set(value As String)
                m_h = value
            End Set
        End Property
        ''' <summary>
        ''' Empty by default, so h is left out unless a value is set; any value is inserted raw.
        ''' </summary>
        Private m_h As String = ""

#End Region

        'default constructor
        Public Sub New()
            ' Uses the density_2d geom with both the X and Y flags set. ..level.. is the only
            ' computed variable registered.
            m_geom = New stat_geom("density_2d")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

            Me.ComputedVariables.Add("..level..")
        End Sub

        'this property assembles and throws the RCode for this geom
        Public ReadOnly Property RCode() As String
            Get
                ' The result is rebuilt on every read from the current property values; nothing is
                ' cached.
                Dim r As String = ""

                'stat_density_2d
                r = r + "stat_density_2d("
                If (Me.Data <> "") Then
                    r = r + "data=" + DataFinal + ", "
                End If
                ' The unqualified y here refers to the same property as Me.y.
                If (Me.x <> "" Or y <> "" Or m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then aes = aes + "x=" + Me.x + ", "
                    If (Me.y <> "") Then aes = aes + "y=" + Me.y + ", "
                    If (m_geom.GetAESProperties <> "") Then aes = aes + m_geom.GetAESProperties()

                    ' This removes the last ", " inside the mapping. For x "a" and y "b" with no
                    ' geom aesthetics, aes(x=a, y=b, becomes aes(x=a, y=b), .
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    r = r + aes
                End If
                If (m_geom.GetNonAESProperties <> "") Then
                    r = r + m_geom.GetNonAESProperties
                End If
                ' With that mapping, no data and defaults everywhere else, the output is
                ' stat_density_2d(aes(x=a, y=b), geom="density_2d", then the position code, then
                ' contour=TRUE, n=100, na.rm=FALSE, inherit.aes=TRUE) + .
                r = r + "geom=""" + m_geom.Name + """, "
                r = r + Me.position.RCode()

                If Me.contour = True Then r = r + "contour=TRUE, " Else r = r + "contour=FALSE, "

                If (Me.n <> "") Then r = r + "n=" + Me.n + ", "
                If (Me.h <> "") Then r = r + "h=" + Me.h + ", "

                If Me.na_rm = True Then r = r + "na.rm=TRUE, " Else r = r + "na.rm=FALSE, "
                If (Me.show_legend <> "") Then r = r + "show.legend=" + Me.show_legend + ", "
                ' Because inherit.aes is always appended, the text always ends in a separator at
                ' this point.
                If Me.inherit_aes = True Then r = r + "inherit.aes=TRUE, " Else r = r + "inherit.aes=FALSE, "

                ' Removes exactly one trailing ", " before the call is closed.
                If (r.EndsWith(", ")) Then r = r.Substring(0, r.Length - 2)
                r = r + ") + " + vbNewLine

                Return (r)
            End Get
        End Property


    End Class
End Class
