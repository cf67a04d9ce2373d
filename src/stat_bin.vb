' Holds the settings of one binning layer as plain values: a data name with an optional filter,
' the x expression, a position, flags for NA removal and aes inheritance, a legend setting, and
' bin parameters kept as text. DataFinal builds the data argument from Data and DataFilter. The
' constructor creates a bar-type stat_geom with only X applied and fills the list of computed
' variable names. Each instance gets its own position, geom and list, so changing one layer never
' alters another.
Partial Public Class DataClass
    <Serializable> _
    Partial Public Class stat_bin
        ''' <summary>
        ''' Left as Nothing by the constructor and only assigned from outside the class.
        ''' </summary>
        Public parent As Plot

        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""

        Private m_x As String = ""
        ''' <summary>
        ''' Each instance creates its own ggPosition, built from "stack", so replacing or changing
        ''' one layer's position leaves other layers untouched.
        ''' </summary>
        Private m_position As New ggPosition("stack")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True

        ''' <summary>
        ''' Created in New, so it is never Nothing right after construction; the X/Y/Z applied flags
        ''' set there decide which axes the geom uses.
        ''' </summary>
        Public m_geom As stat_geom
        Public ComputedVariables As New List(Of String)
        ''' <summary>
        ''' Bin settings are held as text rather than numbers; m_bins starts at "30", and the others
        ''' start empty.
        ''' </summary>
        Private m_binwidth As String = ""
        Private m_bins As String = "30"
        Private m_center As String = ""
        Private m_boundary As String = ""
        Private m_closed As String = ""
        Private m_pad As Boolean = False
        Private m_breaks As String = ""

        Public ReadOnly Property Text() As String
            Get
                Return "stat_bin"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property
        Public Property IsEnabled() As Boolean
            Get
                Return Me.m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.m_IsEnabled = value
            End Set
        End Property
        Public ReadOnly Property ToolTip() As String
            Get
                Return "Bin continuous data"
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

        Public ReadOnly Property DataFinal() As String
            Get
                ' In Visual Basic a filter of Nothing also equals "", so an unset filter returns
                ' the bare data name.
                If DataFilter = "" Then
                    Return m_Data
                Else
                    ' Data "mpg" with filter "cyl == 4" gives "subset(mpg, cyl == 4)". Each CRLF
                    ' pair becomes one space, so a filter typed over several lines still yields
                    ' single-line text. A lone line feed is kept, and m_Data is inserted without
                    ' any checks.
                    Return "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
            End Get
        End Property

        Public Property x() As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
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

        Public Sub New()

            ' The geom is a bar that applies X only; Y and Z are switched off.
            m_geom = New stat_geom("bar")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = False
            m_geom.is_Z_applied = False

            ' Names keep their surrounding double dots and are added in a fixed order: count,
            ' density, ncount, ndensity.
            ComputedVariables.Add("..count..")
            ComputedVariables.Add("..density..")
            ComputedVariables.Add("..ncount..")
            ComputedVariables.Add("..ndensity..")

        End Sub
    End Class
End Class
