' Models a layer that draws a user-supplied R function and emits it as a stat_function(...) call.
' Alongside the common data, filter, x mapping, position and flag properties, it holds the
' function expression, the x limits, the number of points n and extra arguments for the function.
' The constructor fixes a path geom and lists two computed variables. RCode joins the data, aes(),
' the geom's properties, the geom name, the position code and the function arguments. It then adds
' the shared flags and ends the call with " + " and a newline.
Imports System.Xml.Serialization
Imports unvell.ReoGrid
Imports unvell.ReoGrid.Editor.LangRes
Imports System.IO
Imports System

Partial Public Class DataClass

    <Serializable()> _
    Public Class stat_function

        ''' <summary>
        ''' Owning plot; no code in this class touches it.
        ''' </summary>
        Public parent As Plot


#Region "stat_ properties"

        Public ReadOnly Property Text() As String
            Get
                Return ("stat_function")
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/stat_function.png"
            End Get
        End Property

        ''' <summary>
        ''' True by default and not used when RCode builds its output.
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
                Return ("Superimpose a function.")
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
        ''' With Data "df" and DataFilter "x &lt; 10", this returns subset(df, x &lt; 10); when the
        ''' filter is empty, it returns df.
        ''' </summary>
        Public ReadOnly Property DataFinal() As String
            Get
                'if the filter is empty, deliver orignal dataframe, else subset
                If Me.DataFilter = "" Then
                    Return (m_Data)
                Else
                    ' CR+LF pairs in the filter become spaces before it is embedded; no other
                    ' escaping is done.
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
        ''' Defaults to identity; ggPosition writes its own part of the call.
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
        ''' This is a string so that it can stay empty; when set, it is inserted unquoted as
        ''' show.legend=value.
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

        'stat_function properties
        Public Property fun() As String
            Get
                Return (m_fun)
            End Get
            Set(value As String)
                m_fun = value
            End Set
        End Property
        ''' <summary>
        ''' Inserted as raw R code, for example fun=dnorm. It is empty by default, in which case no
        ''' fun argument is written.
        ''' </summary>
        Private m_fun As String = ""

        Public Property xlim() As String
            Get
                Return (m_xlim)
            End Get
            Set(value As String)
                m_xlim = value
            End Set
        End Property
        ''' <summary>
        ''' Also inserted raw, so it must be a complete R expression such as c(0, 5).
        ''' </summary>
        Private m_xlim As String = ""

        Public Property n() As String
            Get
                Return (m_n)
            End Get
            Set(value As String)
                m_n = value
            End Set
        End Property
        ''' <summary>
        ''' Written unquoted, as n=101 by default.
        ''' </summary>
        Private m_n As String = "101"

        Public Property args() As String
            Get
                Return (m_args)
            End Get
            Set(value As String)
                m_args = value
            End Set
        End Property
        ''' <summary>
        ''' Holds only the inside of a list. The value "mean=2, sd=1" is written as
        ''' args=list(mean=2, sd=1), .
        ''' </summary>
        Private m_args As String = ""


#End Region

        'default constructor
        Public Sub New()
            ' Uses a path geom with only the X flag set, and registers the ..x.. and ..y..
            ' computed variables.
            m_geom = New stat_geom("path")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = False
            m_geom.is_Z_applied = False

            Me.ComputedVariables.Add("..x..")
            Me.ComputedVariables.Add("..y..")
        End Sub

        'this property assembles and throws the RCode for this geom
        Public ReadOnly Property RCode() As String
            Get
                ' Each clause is appended with a trailing ", "; a single trim at the end removes
                ' the last one.
                Dim r As String = ""

                'stat_function
                r = r + "stat_function("
                ' A filter alone produces nothing, because this checks Data and not DataFinal.
                If (Me.Data <> "") Then
                    r = r + "data=" + DataFinal + ", "
                End If
                ' aes() is written only if x is set or the geom returns aesthetic properties.
                If (Me.x <> "" Or m_geom.GetAESProperties <> "") Then
                    Dim aes As String = "aes("
                    If (Me.x <> "") Then aes = aes + "x=" + Me.x + ", "
                    If (m_geom.GetAESProperties <> "") Then aes = aes + m_geom.GetAESProperties()

                    ' With x "t" and nothing from the geom, the mapping text goes from aes(x=t, to
                    ' aes(x=t), .
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    r = r + aes
                End If
                If (m_geom.GetNonAESProperties <> "") Then
                    r = r + m_geom.GetNonAESProperties
                End If
                r = r + "geom=""" + m_geom.Name + """, "
                r = r + Me.position.RCode()

                ' With fun "dnorm" and xlim "c(-3, 3)", this part becomes fun=dnorm, xlim=c(-3,
                ' 3), n=101, .
                If (Me.fun <> "") Then r = r + "fun=" + Me.fun + ", "
                If (Me.xlim <> "") Then r = r + "xlim=" + Me.xlim + ", "
                If (Me.n <> "") Then r = r + "n=" + Me.n + ", "
                If (Me.args <> "") Then r = r + "args=list(" + Me.args + "), "

                ' na.rm and inherit.aes are always written, so r always ends in a separator before
                ' the trim.
                If Me.na_rm = True Then r = r + "na.rm=TRUE, " Else r = r + "na.rm=FALSE, "
                If (Me.show_legend <> "") Then r = r + "show.legend=" + Me.show_legend + ", "
                If Me.inherit_aes = True Then r = r + "inherit.aes=TRUE, " Else r = r + "inherit.aes=FALSE, "

                ' Removes that one separator and closes the call with ") + " and a newline.
                If (r.EndsWith(", ")) Then r = r.Substring(0, r.Length - 2)
                r = r + ") + " + vbNewLine

                Return (r)
            End Get
        End Property

    End Class
End Class
