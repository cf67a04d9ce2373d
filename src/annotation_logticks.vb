' Describes one ggplot2 annotation_logticks layer and its R call. Most options are R expression
' strings, and scaled is a Boolean. Defaults are set in the field initializers, such as quoted
' strings and unit() calls. RCode writes the options in a fixed order, skips empty strings, always
' writes scaled, then trims the last separator and appends the plus that joins it to the other
' layers.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class DataClass

    '/*
    'annotation_logticks(base = 10, sides = "bl", scaled = TRUE,short = unit(0.1, "cm"), mid = unit(0.2, "cm"), long = unit(0.3, "cm"),colour = "black", size = 0.5, linetype = 1, alpha = 1, ...)
    '/*
    <Serializable()>
    Public Class annotation_logticks

        Public parent As DataClass.Plot

        Private m_IsEnabled As Boolean = True

        ReadOnly Property Text() As String
            Get
                Return "annotation_logticks"
            End Get
        End Property

        ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/annotation_logticks.png"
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
                Return "Add log tick marks to your plot with diminishing spacing."
            End Get
        End Property


        'Default value = 10
        Private m_base As String = 10
        ''' <summary>
        ''' The integer 10 in the initializer is stored as the text "10", which RCode emits as
        ''' base=10.
        ''' </summary>
        Property base() As String
            Get
                Return (m_base)
            End Get
            Set(ByVal value As String)
                m_base = value
            End Set
        End Property

        'Default values = "bl" = c("bottom","left" ) 
        Private m_sides As String = Chr(34) & "bl" & Chr(34)
        ''' <summary>
        ''' The quotes come from Chr(34), so the default reaches R as the string literal "bl".
        ''' </summary>
        Property sides() As String
            Get
                Return (m_sides)
            End Get
            Set(ByVal value As String)
                m_sides = value
            End Set
        End Property


        'Default values TRUE
        Private m_scaled As Boolean = True
        Property scaled() As Boolean
            Get
                Return (m_scaled)
            End Get
            Set(ByVal value As Boolean)
                m_scaled = value
            End Set
        End Property

        'Default values = "unit(0.1, "cm")"
        Private m_short As String = "unit(0.1, " & Chr(34) & "cm" & Chr(34) & ")"
        ''' <summary>
        ''' The leading underscore is there because Short and Long are VB keywords. RCode still
        ''' writes the arguments as short= and long=.
        ''' </summary>
        Property _short() As String
            Get
                Return (m_short)
            End Get
            Set(ByVal value As String)
                m_short = value
            End Set
        End Property

        'Default values = "unit(0.2, "cm")"
        Private m_mid As String = "unit(0.2, " & Chr(34) & "cm" & Chr(34) & ")"
        Property mid() As String
            Get
                Return (m_mid)
            End Get
            Set(ByVal value As String)
                m_mid = value
            End Set
        End Property

        'Default values = "unit(0.3, "cm")"
        Private m_long As String = "unit(0.3, " & Chr(34) & "cm" & Chr(34) & ")"
        Property _long() As String
            Get
                Return (m_long)
            End Get
            Set(ByVal value As String)
                m_long = value
            End Set
        End Property

        'Default value "black"
        Private m_colour As String = "" & Chr(34) & "black" & Chr(34) & ""
        Property colour() As String
            Get
                Return (m_colour)
            End Get
            Set(ByVal value As String)
                m_colour = value
            End Set
        End Property

        'Default value = 0.5
        Private m_size As String = "0.5"
        Property size() As String
            Get
                Return (m_size)
            End Get
            Set(ByVal value As String)
                m_size = value
            End Set
        End Property

        Private m_linetype As String = ""
        Property linetype() As String
            Get
                Return (m_linetype)
            End Get
            Set(ByVal value As String)
                m_linetype = value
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

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' With defaults the result is annotation_logticks(base=10, sides="bl", scaled=TRUE,
        ''' short=unit(0.1, "cm"), mid=unit(0.2, "cm"), long=unit(0.3, "cm"), colour="black",
        ''' size=0.5) followed by " + " and a line break.
        ''' </summary>
        ReadOnly Property RCode() As String
            Get

                Dim Dim_RCode As String = ""
                Dim_RCode &= "annotation_logticks("

                'annotation_logticks(base = 10, sides = "bl", scaled = TRUE, short = unit(0.1, "cm"), mid = unit(0.2, "cm"),         long = unit(0.3, "cm"), colour = "black", size = 0.5, linetype = 1, alpha = 1, ...)
                If base <> "" Then Dim_RCode &= "base=" & base & ", "
                If sides <> "" Then Dim_RCode &= "sides=" & sides & ", "
                ' Scaled is a Boolean, so it is never omitted. It is written as TRUE or FALSE, the
                ' R spelling of the two values.
                If scaled = True Then
                    Dim_RCode &= "scaled=TRUE, "
                Else
                    Dim_RCode &= "scaled=FALSE, "
                End If

                If _short <> "" Then Dim_RCode &= "short=" & _short & ", "
                If mid <> "" Then Dim_RCode &= "mid=" & mid & ", "
                If _long <> "" Then Dim_RCode &= "long=" & _long & ", "
                If colour <> "" Then Dim_RCode &= "colour=" & colour & ", "
                If size <> "" Then Dim_RCode &= "size=" & size & ", "
                ' Linetype and alpha start empty, so by default they are left out of the call.
                If linetype <> "" Then Dim_RCode &= "linetype=" & linetype & ", "
                If alpha <> "" Then Dim_RCode &= "alpha=" & alpha & ", "

                ' Scaled always adds an argument, so the text always ends in ", " here, and this
                ' trim always removes the last separator.
                If Dim_RCode.EndsWith(", ") Then Dim_RCode = Dim_RCode.Substring(0, Dim_RCode.Length - 2)
                Dim_RCode &= ") + " & vbCrLf

                Return Dim_RCode
            End Get
        End Property
    End Class
End Class
