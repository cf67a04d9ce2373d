' Declares part of an identity stat layer as a partial nested class of DataClass. It holds the
' same layer settings as the other stat classes here: the data frame name, an optional row filter,
' the x and y mappings, the position and the na.rm, show.legend and inherit.aes flags. The
' constructor attaches a point geom.
Imports System.Xml.Serialization
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Editor.LangRes
Imports System

Partial Public Class DataClass

    <Serializable()> _
    Partial Public Class stat_identity

        ''' <summary>
        ''' Owning plot; no member shown here assigns or reads it.
        ''' </summary>
        Public parent As Plot


#Region "stat_ properties"

        Public ReadOnly Property Text() As String
            Get
                Return ("stat_identity")
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' True by default.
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
                Return ("Identity statistic.")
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
        ''' Returns Data unchanged when the filter is empty. Otherwise it returns subset(Data,
        ''' filter), so Data "df" with the filter "y &gt; 0" gives subset(df, y &gt; 0).
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                'if the filter is empty, deliver orignal dataframe, else subset
                If Me.DataFilter = "" Then
                    Return (m_Data)
                Else
                    ' CR+LF pairs in the filter become single spaces; a bare LF is kept.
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
        ''' Starts as identity.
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
        ''' A string rather than a Boolean, so it can also be left empty.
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
        ''' <summary>
        ''' Defaults to True.
        ''' </summary>
        Private m_inherit_aes As Boolean = True

        'geom

        'computed variables
        Public ComputedVariables As New List(Of String)

#End Region

        'default constructor
        Public Sub New()
            ' Assigns m_geom a point geom with both the X and Y flags set. Unlike most of the
            ' stats here, it adds nothing to ComputedVariables, so the list stays empty.
            m_geom = New stat_geom("point")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

        End Sub

    End Class
End Class
