' Describes one ggalt annotate_textp layer and turns it into R source text. Each option is kept as
' a string holding an R expression, with defaults set at the field declarations. RCode reads the
' options in a fixed order, adds each non-empty one as "name=value, ", trims the last separator,
' and closes the call with ") + " and a line break. The result can then be joined to other layer
' text with R's plus operator.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class DataClass

    '/*
    'annotate_textp(
    '  label, 
    '  x=0L, 
    '  y=0L, 
    '  facets=NULL, 
    '  hjust=0.5, 
    '  vjust=0.5, 
    '  alpha=NA, 
    '  family="", 
    '  fontface=1, 
    '  lineheight=1.2, 
    '  color="black", 
    '  size=5, 
    '  angle=0, 
    '  box_just=c(hjust, vjust), 
    '  margin=unit(0.5, "lines"), 
    '  ...)
    '*/
    <Serializable()>
    Public Class annotate_textp

        Public parent As DataClass.Plot

        Private m_IsEnabled As Boolean = True

        ReadOnly Property Text() As String
            Get
                Return "annotate_textp"
            End Get
        End Property

        ''' <summary>
        ''' This is a component-relative resource path to the layer's image, returned as a fixed
        ''' string.
        ''' </summary>
        ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/annotate_textp.png"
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
                Return "Text annotations in plot coordinate system (from 0 to 1)"
            End Get
        End Property

        Private m_x As String = ""
        Property x() As String
            Get
                Return (m_x)
            End Get
            Set(ByVal value As String)
                m_x = value
            End Set
        End Property

        Private m_y As String = ""
        Property y() As String
            Get
                Return (m_y)
            End Get
            Set(ByVal value As String)
                m_y = value
            End Set
        End Property

        Private m_label As String = ""
        ''' <summary>
        ''' The label is pasted into the R call unquoted, so a literal text must carry its own quote
        ''' characters, as the color default does. For example, a label of "Peak" with quotes gives
        ''' label="Peak" in the output.
        ''' </summary>
        Property label() As String
            Get
                Return (m_label)
            End Get
            Set(ByVal value As String)
                m_label = value
            End Set
        End Property

        Private m_facets As String = ""
        'Facets the annotation appears within if attached to a faceted plot. This should be a character vector specifying values of the main faceting variables, with names corresponding to those variables. The default NA will show the layer in every panel.
        Property facets() As String
            Get
                Return (m_facets)
            End Get
            Set(ByVal value As String)
                m_facets = value
            End Set
        End Property

        ''' <summary>
        ''' The field is a String, but the initializer is the integer 0, which VB converts to "0".
        ''' So with no change, RCode emits hjust=0, and vjust below does the same.
        ''' </summary>
        Private m_hjust As String = 0
        Property hjust() As String
            Get
                Return (m_hjust)
            End Get
            Set(ByVal value As String)
                m_hjust = value
            End Set
        End Property

        Private m_vjust As String = 0
        Property vjust() As String
            Get
                Return (m_vjust)
            End Get
            Set(ByVal value As String)
                m_vjust = value
            End Set
        End Property

        ''' <summary>
        ''' Chr(34) wraps the value in double quotes, so the R code receives the string literal
        ''' "black" rather than a name.
        ''' </summary>
        Private m_color As String = Chr(34) & "black" & Chr(34)
        Property color() As String
            Get
                Return (m_color)
            End Get
            Set(ByVal value As String)
                m_color = value
            End Set
        End Property

        Private m_alpha As String = ""
        Property alpha() As String
            Get
                Return (m_alpha)
            End Get
            Set(ByVal value As String)
                m_alpha = value
            End Set
        End Property

        Private m_family As String = ""
        Property family() As String
            Get
                Return (m_family)
            End Get
            Set(ByVal value As String)
                m_family = value
            End Set
        End Property

        Private m_size As String = ""
        Property size() As String
            Get
                Return (m_size)
            End Get
            Set(ByVal value As String)
                m_size = value
            End Set
        End Property

        ''' <summary>
        ''' As with hjust, the integer 1 becomes the text "1", so fontface=1 and lineheight=1 are
        ''' emitted by default.
        ''' </summary>
        Private m_fontface As String = 1
        Property fontface() As String
            Get
                Return (m_fontface)
            End Get
            Set(ByVal value As String)
                m_fontface = value
            End Set
        End Property

        Private m_lineheight As String = 1
        Property lineheight() As String
            Get
                Return (m_lineheight)
            End Get
            Set(ByVal value As String)
                m_lineheight = value
            End Set
        End Property

        Private m_box_just As String = ""
        Property box_just() As String
            Get
                Return (m_box_just)
            End Get
            Set(ByVal value As String)
                m_box_just = value
            End Set
        End Property

        ''' <summary>
        ''' The doubled quotes in the VB literal produce unit(2,"pt"), an R call that is passed
        ''' through as written.
        ''' </summary>
        Private m_margin As String = "unit(2,""pt"")"
        Property margin() As String
            Get
                Return (m_margin)
            End Get
            Set(ByVal value As String)
                m_margin = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' With every default left in place, the result is ggalt::annotate_textp(hjust=0, vjust=0,
        ''' color="black", fontface=1, lineheight=1, margin=unit(2,"pt")) + and then a line break.
        ''' Label, x, y, facets, alpha, family, size and box_just are empty and are left out.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get

                Dim Dim_RCode As String = ""
                Dim_RCode &= "ggalt::annotate_textp("
                ' Each argument is added only when its text is not empty. VB's string comparison
                ' treats Nothing as equal to "", so an unset value is skipped as well.
                If label <> "" Then Dim_RCode &= "label=" & label & ", "
                If x <> "" Then Dim_RCode &= "x=" & x & ", "
                If y <> "" Then Dim_RCode &= "y=" & y & ", "
                If facets <> "" Then Dim_RCode &= "facets=" & facets & ", "
                If hjust <> "" Then Dim_RCode &= "hjust=" & hjust & ", "
                If vjust <> "" Then Dim_RCode &= "vjust=" & vjust & ", "
                If color <> "" Then Dim_RCode &= "color=" & color & ", "
                If alpha <> "" Then Dim_RCode &= "alpha=" & alpha & ", "
                ' Family is the only option whose quotes are added here, so it must be stored
                ' without quotes. Otherwise the R text gets doubled quotes.
                If family <> "" Then Dim_RCode &= "family=" & Chr(34) & family & Chr(34) & ", " 'font family
                If size <> "" Then Dim_RCode &= "size=" & size & ", "
                If fontface <> "" Then Dim_RCode &= "fontface=" & fontface & ", "
                If lineheight <> "" Then Dim_RCode &= "lineheight=" & lineheight & ", "
                If box_just <> "" Then Dim_RCode &= "box_just=" & box_just & ", "
                If margin <> "" Then Dim_RCode &= "margin=" & margin & ", "

                ' Every added argument ends in ", ", so cutting two characters removes only the
                ' final separator. If no argument was added, the text ends in "(" and nothing is
                ' cut.
                If Dim_RCode.EndsWith(", ") Then Dim_RCode = Dim_RCode.Substring(0, Dim_RCode.Length - 2)
                ' The trailing " + " lets the caller place further layer text after this one
                ' within a single ggplot expression.
                Dim_RCode &= ") + " & vbCrLf

                Return Dim_RCode
            End Get
        End Property
    End Class


End Class
