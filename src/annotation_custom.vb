' Describes one ggplot2 annotation_custom layer, which places a grob within a rectangle given in
' data coordinates, and produces its R call. The grob and the four bounds are stored as R
' expression strings. RCode writes only those that are set, in a fixed order, and closes the call
' so it can be joined to the other layers with plus.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class DataClass

    '/*
    'annotation_custom(grob, xmin = -Inf, xmax = Inf, ymin = -Inf, ymax = Inf)
    '/*
    <Serializable()>
    Public Class annotation_custom

        Public parent As DataClass.Plot

        Private m_IsEnabled As Boolean = True

        ReadOnly Property Text() As String
            Get
                Return "annotation_custom"
            End Get
        End Property

        ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/annotation_custom.png"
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
                Return "Add custom object to your plot (e.g. another plot, table, ...)"
            End Get
        End Property

        ''' <summary>
        ''' These fields have no initializer, so they start as Nothing. RCode's comparison with ""
        ''' treats Nothing as empty, so unset bounds are left out and R's own defaults apply.
        ''' </summary>
        Private m_grob As String
        Property grob() As String
            Get
                Return (m_grob)
            End Get
            Set(ByVal value As String)
                m_grob = value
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

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' For example, grob set to ggplotGrob(p) and xmin set to 0, with the other values unset,
        ''' give annotation_custom(grob=ggplotGrob(p), xmin=0) and then " + ".
        ''' </summary>
        ReadOnly Property RCode() As String
            Get

                Dim Dim_RCode As String = ""
                Dim_RCode &= "annotation_custom("


                ' The grob text is inserted as written, so it must be an R expression or object
                ' name, not a quoted string.
                If grob <> "" Then Dim_RCode &= "grob=" & grob & ", "
                If xmin <> "" Then Dim_RCode &= "xmin=" & xmin & ", "
                If xmax <> "" Then Dim_RCode &= "xmax=" & xmax & ", "
                If ymin <> "" Then Dim_RCode &= "ymin=" & ymin & ", "
                If ymax <> "" Then Dim_RCode &= "ymax=" & ymax & ", "

                ' If no argument is set, the text ends in "(" rather than ", ". Nothing is
                ' trimmed, and the result is "annotation_custom() + ".
                If Dim_RCode.EndsWith(", ") Then Dim_RCode = Dim_RCode.Substring(0, Dim_RCode.Length - 2)
                ' Like the other layers it ends in " + " and a line break.
                Dim_RCode &= ") + " & vbCrLf

                Return Dim_RCode
            End Get
        End Property
    End Class
End Class
