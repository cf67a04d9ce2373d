' Represents a data-ellipse layer and renders it as a stat_ellipse(...) call in R. The properties
' carry the data and an optional filter, the x and y mappings, the position, and the ellipse
' arguments type, level and segments. The constructor pairs the layer with a path geom and leaves
' ComputedVariables empty. RCode reads all of these along with the geom's own property text and
' the position's RCode. It concatenates them into one call ending in " + " and a newline.
Imports System.Xml.Serialization
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Editor.LangRes
Imports System.IO
Imports System

Partial Public Class DataClass

    <Serializable()> _
    Public Class stat_ellipse

        ''' <summary>
        ''' Owning plot; it is not assigned or read within this class.
        ''' </summary>
        Public parent As Plot


#Region "stat_ properties"

        Public ReadOnly Property Text() As String
            Get
                Return ("stat_ellipse")
            End Get
        End Property

        ''' <summary>
        ''' Relative resource path to the icon; every stat class in this document returns the same
        ''' image.
        ''' </summary>
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' Defaults to True; RCode does not consult it.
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
                Return ("Plot data ellipses.")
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
        ''' Computed on every read. For Data "df" and DataFilter "grp == 1", it returns subset(df,
        ''' grp == 1); an empty DataFilter returns df.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                'if the filter is empty, deliver orignal dataframe, else subset
                If Me.DataFilter = "" Then
                    Return (m_Data)
                Else
                    ' The filter is placed as the second argument of subset(). CR+LF pairs become
                    ' single spaces so that the R text stays on one line.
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
        ''' Starts as identity and is written by ggPosition's own RCode.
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
        ''' Copied into the output as is, without quotes, so it must be an R value; empty means the
        ''' argument is left out.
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

        'stat_ellipse properties
        Public Property type() As String
            Get
                Return (m_type)
            End Get
            Set(value As String)
                m_type = value
            End Set
        End Property
        ''' <summary>
        ''' Written inside quotes, so the default produces type="t".
        ''' </summary>
        Private m_type As String = "t"

        Public Property level() As String
            Get
                Return (m_level)
            End Get
            Set(value As String)
                m_level = value
            End Set
        End Property
        ''' <summary>
        ''' level and segments are written unquoted, as level=0.95 and segments=51 by default. Each
        ''' one is dropped when its value is empty.
        ''' </summary>
        Private m_level As String = "0.95"

        Public Property segments() As String
            Get
                Return (m_segments)
            End Get
            Set(value As String)
                m_segments = value
            End Set
        End Property
        Private m_segments As String = "51"


#End Region

        'default constructor
        Public Sub New()
            ' Uses the path geom with both the X and Y flags set. Unlike the other stats here, it
            ' registers no computed variables, so the list stays empty.
            m_geom = New stat_geom("path")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False

        End Sub

        'this property assembles and throws the RCode for this geom
        Public ReadOnly Property RCode() As String
            Get
                ' The text is built from scratch on each read.
                Dim r As String = ""

                'stat_ellipse
                r = r + "stat_ellipse("
                ' Data is tested rather than DataFinal, so a filter with an empty Data produces no
                ' data argument.
                If (Me.Data <> "") Then
                    r = r + "data=" + DataFinal + ", "
                End If
                ' The mapping is written when x, y or the geom's aesthetics are present.
                If (Me.x <> "" Or Me.y <> "" Or m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then aes = aes + "x=" + Me.x + ", "
                    If (Me.y <> "") Then aes = aes + "y=" + Me.y + ", "
                    If (m_geom.GetAESProperties <> "") Then aes = aes + m_geom.GetAESProperties()

                    ' Removes the separator left by the last mapping. With x "a", y "b" and no
                    ' geom aesthetics, the result is aes(x=a, y=b), .
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    r = r + aes
                End If
                If (m_geom.GetNonAESProperties <> "") Then
                    r = r + m_geom.GetNonAESProperties
                End If
                ' The geom name is quoted, giving geom="path" for a new instance.
                r = r + "geom=""" + m_geom.Name + """, "

                r = r + Me.position.RCode()


                ' With the defaults, this stretch adds type="t", level=0.95, segments=51, .
                If (Me.type <> "") Then r = r + "type=""" + Me.type + """, "
                If (Me.level <> "") Then r = r + "level=" + Me.level + ", "
                If (Me.segments <> "") Then r = r + "segments=" + Me.segments + ", "

                ' na.rm and inherit.aes are always appended, so r ends in ", " before the trim.
                If Me.na_rm = True Then r = r + "na.rm=TRUE, " Else r = r + "na.rm=FALSE, "
                If (Me.show_legend <> "") Then r = r + "show.legend=" + Me.show_legend + ", "
                If Me.inherit_aes = True Then r = r + "inherit.aes=TRUE, " Else r = r + "inherit.aes=FALSE, "

                ' One trailing separator is removed, then ") + " and a newline close the layer.
                If (r.EndsWith(", ")) Then r = r.Substring(0, r.Length - 2)
                r = r + ") + " + vbNewLine

                Return (r)
            End Get
        End Property


    End Class
End Class
