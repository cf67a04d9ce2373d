' Describes one ggplot2 annotation_raster layer, which draws a bitmap between the given x and y
' bounds, and produces its R call. The raster and the bounds are R expression strings with no
' initial value, and interpolate is a Boolean that defaults to False. RCode writes the set strings
' in a fixed order, always adds interpolate, then closes the call for joining with plus.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class DataClass
    '/*
    '###CONSTRUCTOR###
    'annotation_raster(raster, xmin, xmax, ymin, ymax, interpolate = FALSE)
    '/*
    <Serializable()>
    Public Class annotation_raster

        Public parent As DataClass.Plot

        Private m_IsEnabled As Boolean = True

        ReadOnly Property Text() As String
            Get
                Return "annotation_raster"
            End Get
        End Property

        ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/annotation_raster.png"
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
                Return "Add bitmap image to your plot."
            End Get
        End Property

        ''' <summary>
        ''' The raster text is pasted in as written, so it should name or build an R raster object.
        ''' When unset it stays Nothing, which counts as empty and is left out.
        ''' </summary>
        Private m_raster As String
        Property raster() As String
            Get
                Return (m_raster)
            End Get
            Set(ByVal value As String)
                m_raster = value
            End Set
        End Property

        Private m_xmin As String
        Property xmin() As String
            Get
                Return (m_xmin)
            End Get
            Set(ByVal value As String)
                m_xmin = value
            End Set
        End Property

        Private m_xmax As String
        Property xmax() As String
            Get
                Return (m_xmax)
            End Get
            Set(ByVal value As String)
                m_xmax = value
            End Set
        End Property

        Private m_ymin As String
        Property ymin() As String
            Get
                Return (m_ymin)
            End Get
            Set(ByVal value As String)
                m_ymin = value
            End Set
        End Property

        Private m_ymax As String
        Property ymax() As String
            Get
                Return (m_ymax)
            End Get
            Set(ByVal value As String)
                m_ymax = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the string options, this flag always reaches the R call, as TRUE or FALSE.
        ''' </summary>
        Private m_Interpolate As Boolean = False
        Property Interpolate() As Boolean
            Get
                Return (m_Interpolate)
            End Get
            Set(ByVal value As Boolean)
                m_Interpolate = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' For example, raster set to img, xmin to 0 and xmax to 1 give
        ''' annotation_raster(raster=img, xmin=0, xmax=1, interpolate=FALSE) followed by " + ".
        ''' </summary>
        ReadOnly Property RCode() As String
            Get

                Dim Dim_RCode As String = ""
                Dim_RCode &= "annotation_raster("

                'PARAMETERS
                'annotation_raster( raster, xmin, xmax, ymin, ymax, interpolate = FALSE)
                If raster <> "" Then Dim_RCode &= "raster=" & raster & ", "
                If xmin <> "" Then Dim_RCode &= "xmin=" & xmin & ", "
                If xmax <> "" Then Dim_RCode &= "xmax=" & xmax & ", "
                If ymin <> "" Then Dim_RCode &= "ymin=" & ymin & ", "
                If ymax <> "" Then Dim_RCode &= "ymax=" & ymax & ", "

                If Interpolate = True Then
                    Dim_RCode &= "interpolate=TRUE, "
                Else
                    Dim_RCode &= "interpolate=FALSE, "
                End If

                ' Interpolate is always the last argument written, so the text never ends in "("
                ' and this trim always removes its trailing ", ".
                If Dim_RCode.EndsWith(", ") Then Dim_RCode = Dim_RCode.Substring(0, Dim_RCode.Length - 2)
                Dim_RCode &= ") + " & vbCrLf

                Return Dim_RCode
            End Get
        End Property
    End Class
End Class
