' Builds R text for two kinds of plot layer. gg_custom returns the user's own code as it stands,
' followed by " + " and a line break. annotate wraps a stat_geom set up for the text geom, writes
' its name and the parameter text it returns into an annotate() call, and always adds an na.rm
' flag. Both end their text the way the other layers do, so they can be joined in sequence.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports unvell
Imports FastColoredTextBoxNS
Imports System.Math
Imports System.Windows

Partial Public Class DataClass

    Partial Public Class gg_custom
        Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip() As String
            Get
                Return "Add custom code To plot."
            End Get
        End Property

        Property code() As String
            Get
                Return (m_code)
            End Get
            Set(ByVal value As String)
                m_code = value
            End Set
        End Property

        ''' <summary>
        ''' The stored code is returned without any checking. Only " + " and a line break are added,
        ''' so the user's text must be a complete R expression.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get
                Return code.ToString + " + " + vbCrLf
            End Get
        End Property
    End Class
    <Serializable()>
    Public Class annotate

        Public parent As DataClass.Plot

        Private m_IsEnabled As Boolean = True

        ''' <summary>
        ''' This geom is created once in the constructor, and RCode reads its Name and
        ''' GetAllProperties output each time it runs.
        ''' </summary>
        Public m_geom As stat_geom
        Private m_na_rm As Boolean = False

        ''' <summary>
        ''' The constructor creates the geom with "text" and then sets its applied flags before use.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("text")
            m_geom.is_group_applied = True
            m_geom.is_X_Applied = False
            m_geom.is_Y_Applied = False
            m_geom.is_Z_applied = False
            ' The Name setter reads the flags above, so it runs again once they are set.
            m_geom.Name = "text"
        End Sub

        ReadOnly Property Text() As String
            Get
                Return "annotate"
            End Get
        End Property

        ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/annotate.png"
            End Get
        End Property

        Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
            End Set
        End Property

        ReadOnly Property ToolTip() As String
            Get
                Return "Add geoms To a plot Using 'vectors' instead of 'data.frames'."
            End Get
        End Property

        ''' <summary>
        ''' The annotate call takes vectors rather than a data frame, so there is never a data
        ''' source to supply here.
        ''' </summary>
        ReadOnly Property Data() As String
            Get
                Return ""
            End Get
        End Property


        Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
            End Set
        End Property

        ReadOnly Property RCode() As String
            Get

                Dim Dim_RCode As String = ""
                Dim_RCode &= "annotate("
                Dim_RCode &= "geom=""" & m_geom.Name & """, "
                'PARAMETERS
                Dim Param_RCode = ""
                ' The parameter text is inserted directly before na.rm. The output only stays well
                ' formed if that text is empty or ends in ", ".
                Param_RCode = m_geom.GetAllProperties()
                If Param_RCode <> "" Then
                    Dim_RCode &= Param_RCode
                End If

                ' Because na.rm is always written, the text always ends in ", " before the trim. A
                ' call with no parameters, where Name reads back as text, becomes
                ' annotate(geom="text", na.rm=FALSE) followed by " + ".
                If na_rm = True Then
                    Dim_RCode &= "na.rm=TRUE, "
                Else
                    Dim_RCode &= "na.rm=FALSE, "
                End If

                If Dim_RCode.EndsWith(", ") Then Dim_RCode = Dim_RCode.Substring(0, Dim_RCode.Length - 2)
                Dim_RCode &= ") + " & vbCrLf

                Return Dim_RCode
            End Get
        End Property
    End Class


End Class
