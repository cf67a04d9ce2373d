' Defines two layer classes tied to the ggthemes package. One has an RCode that writes a
' ggthemes::geom_rangeframe call; the other stores settings for a Tufte-style box plot layer. Both
' link a new geom_aes to their layer in the constructor and keep R argument values as text, with
' text literals carrying their own quotes. The range-frame RCode writes data, aes mapping, fixed
' aesthetics, position, stat, its sides argument and then na.rm, show.legend and inherit.aes. It
' trims the final ", " and ends with ") + " and a newline.
Imports System
Imports System.Math
Imports System.ComponentModel

Partial Public Class DataClass
#Region "Plot Layers"

    ''' <summary>
    ''' Settings and R code generation for one ggthemes::geom_rangeframe layer.
    ''' </summary>
    <Serializable()>
    Public Class geom_rangeframe
        Public parent As Plot
        Sub New(ByVal par As Plot)
            MyBase.New()
            parent = par
            ' Links the aes helper to this layer under the key "rangeframe". RCode requires aes to
            ' be non-null.
            aes = New geom_aes("rangeframe", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_rangeframe"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_rangeframe.png"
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
                Return "Axis lines which extend to the maximum and minimum of the plotted data."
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
        ''' The position starts from "identity", and its RCode text is inserted unchanged.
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
        ''' <summary>
        ''' The four side flags map to the letters t, r, b and l of the sides argument. By default
        ''' only Side_B and Side_L are on, giving "bl".
        ''' </summary>
        Public Property Side_T As Boolean
            Get
                Return m_Side_T
            End Get
            Set(ByVal Value As Boolean)
                m_Side_T = Value
            End Set
        End Property
        Private m_Side_T As Boolean = False
        Public Property Side_R As Boolean
            Get
                Return m_Side_R
            End Get
            Set(ByVal Value As Boolean)
                m_Side_R = Value
            End Set
        End Property
        Private m_Side_R As Boolean = False
        Public Property Side_B As Boolean
            Get
                Return m_Side_B
            End Get
            Set(ByVal Value As Boolean)
                m_Side_B = Value
            End Set
        End Property
        ''' <summary>
        ''' Together with Side_L below, this default produces sides="bl" when the other two flags
        ''' are untouched.
        ''' </summary>
        Private m_Side_B As Boolean = True
        Public Property Side_L As Boolean
            Get
                Return m_Side_L
            End Get
            Set(ByVal Value As Boolean)
                m_Side_L = Value
            End Set
        End Property
        Private m_Side_L As Boolean = True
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

        ''' <summary>
        ''' Reads the private side fields directly. The output matches the public Side properties
        ''' because those only wrap the same fields.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim R As String
                '------------------------------------------ Determine geom
                R = ""
                ' With defaults and empty aes and position text, the call becomes
                ' ggthemes::geom_rangeframe(stat="identity", sides="bl", na.rm=FALSE,
                ' inherit.aes=TRUE) followed by " + " and a newline.
                R &= "ggthemes::geom_rangeframe("
                '------------------------------------------ Aes
                If aes.Data <> "" Then R &= "data=" & aes.DataFinal & ", "
                Dim AESProp As String = aes.GetAESProperties
                If AESProp <> "" Then
                    R &= "aes(" & AESProp
                    ' Strips the separator the aes text ends with, so "x=a, " is closed as
                    ' "aes(x=a), ".
                    If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                    R &= "), "
                End If

                Dim noAESProp As String = aes.GetNonAESProperties
                If noAESProp <> "" Then
                    R &= noAESProp
                End If

                ' Position text gets no separator here, so it must be empty or end in ", " to keep
                ' stat= a separate argument.
                R &= position.RCode                             '<---Passing a Position

                '------------------------------------------ Stat
                If stat <> "" Then R &= "stat=""" & stat & """, "

                '------------------------------------------ Geom Specific
                Dim sides As String = ""
                ' Letters are added in the fixed order t, r, b, l regardless of the order in which
                ' the flags were set. For example, Side_T and Side_L on alone give "tl".
                If m_Side_T = True Then sides &= "t"
                If m_Side_R = True Then sides &= "r"
                If m_Side_B = True Then sides &= "b"
                If m_Side_L = True Then sides &= "l"
                ' When every flag is off, the argument is omitted rather than written as sides="",
                ' so the R default applies.
                If sides <> "" Then R &= "sides=""" & sides & """, "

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
                ' inherit.aes is always the last fragment, so this removes its trailing ", "
                ' before the call is closed.
                If R.EndsWith(", ") Then R = R.Substring(0, R.Length - 2)
                R &= ") + " & vbNewLine
                Return R
            End Get
        End Property
    End Class

    <Serializable()>
    Partial Public Class geom_tufteboxplot
        ''' <summary>
        ''' The Plot that owns this box plot layer, stored from the constructor argument.
        ''' </summary>
        Public parent As Plot
        Sub New(ByVal par As Plot)
            MyBase.New()
            parent = par
            ' Links the aes helper to this layer under the key "tufteboxplot".
            aes = New geom_aes("tufteboxplot", Me)
        End Sub
        Public ReadOnly Property Text() As String
            Get
                Return "geom_tufteboxplot"
            End Get
        End Property
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/geom_tufteboxplot.png"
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
                Return "Tufte's Box Blot"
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
        ''' Starts from a "dodge" position, unlike the "identity" or empty defaults of the other
        ''' layers.
        ''' </summary>
        Private m_position As New ggPosition("dodge")
        Public Property stat As String
            Get
                Return m_stat
            End Get
            Set(ByVal Value As String)
                m_stat = Value
            End Set
        End Property
        ''' <summary>
        ''' Held as a bare name, like the stat values of the other layers, which their RCode wraps
        ''' in quotes.
        ''' </summary>
        Private m_stat As String = "fivenumber"
        Public Property outlier_colour As String
            Get
                Return m_outlier_colour
            End Get
            Set(ByVal Value As String)
                m_outlier_colour = Value
            End Set
        End Property
        ''' <summary>
        ''' The doubled quotes are VB escapes, so the stored text is the R string literal "black".
        ''' The shape, size and stroke below are bare numbers.
        ''' </summary>
        Private m_outlier_colour As String = """black"""
        Public Property outlier_shape As String
            Get
                Return m_outlier_shape
            End Get
            Set(ByVal Value As String)
                m_outlier_shape = Value
            End Set
        End Property
        Private m_outlier_shape As String = "19"
        Public Property outlier_size As String
            Get
                Return m_outlier_size
            End Get
            Set(ByVal Value As String)
                m_outlier_size = Value
            End Set
        End Property
        Private m_outlier_size As String = "1.5"
        Public Property outlier_stroke As String
            Get
                Return m_outlier_stroke
            End Get
            Set(ByVal Value As String)
                m_outlier_stroke = Value
            End Set
        End Property
        Private m_outlier_stroke As String = "0.5"
        Public Property hoffset As String
            Get
                Return m_hoffset
            End Get
            Set(ByVal Value As String)
                m_hoffset = Value
            End Set
        End Property
        ''' <summary>
        ''' hoffset and voffset hold numeric R values as text: 0.005 and 0.01 by default.
        ''' </summary>
        Private m_hoffset As String = "0.005"
        Public Property voffset As String
            Get
                Return m_voffset
            End Get
            Set(ByVal Value As String)
                m_voffset = Value
            End Set
        End Property
        Private m_voffset As String = "0.01"
        Public Property median_type As String
            Get
                Return m_median_type
            End Get
            Set(ByVal Value As String)
                m_median_type = Value
            End Set
        End Property
        ''' <summary>
        ''' median_type and whisker_type hold quoted R literals, "point" and "line" by default, so
        ''' any replacement must keep its own quotes.
        ''' </summary>
        Private m_median_type As String = """point"""
        Public Property whisker_type As String
            Get
                Return m_whisker_type
            End Get
            Set(ByVal Value As String)
                m_whisker_type = Value
            End Set
        End Property
        Private m_whisker_type As String = """line"""
        Public Property na_rm As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal Value As Boolean)
                m_na_rm = Value
            End Set
        End Property
        ''' <summary>
        ''' As in the other layers, na_rm and inherit_aes are Booleans defaulting to False and True,
        ''' and show_legend is text that starts empty.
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

    End Class

#End Region
End Class
