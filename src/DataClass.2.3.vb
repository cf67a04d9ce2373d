Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class DataClass

    'north(data = NULL, location = "topright", symbol = 1, scale = 0.1, x.min, y.max, anchor)
    <Serializable()>
    Public Class north

        ''' <summary>
        ''' Values are raw R code. The location default embeds its own quotes, and the numeric
        ''' defaults are stored as the text "0.1" and "1".
        ''' </summary>
        Public parent As DataClass.Plot

        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""

        Private m_location As String = Chr(34) & "topright" & Chr(34)
        Private m_scale As String = "0.1"
        Private m_symbol As String = 1
        ''' <summary>
        ''' The bounds start as Nothing. VB compares Nothing as equal to "", so they are omitted
        ''' until set.
        ''' </summary>
        Private m_x_min As String
        Private m_x_max As String
        Private m_y_min As String
        Private m_y_max As String
        Private m_anchor As String = ""


        ReadOnly Property Text() As String
            Get
                Return "north"
            End Get
        End Property

        ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/north.png"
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
                Return "Adds a north symbol to your maps."
            End Get
        End Property


        Property DataFilter() As String
            Get
                Return m_DataFilter
            End Get
            Set(ByVal value As String)
                m_DataFilter = value
            End Set
        End Property

        Property Data() As String
            Get
                Return m_Data
            End Get
            Set(ByVal value As String)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' This wraps Data in an R subset call when a filter is present. For example, Data df with
        ''' filter pop &gt; 5 gives subset(df, pop &gt; 5).
        ''' </summary>
        ReadOnly Property DataFinal() As String
            Get
                Dim tmp As String
                If DataFilter = "" Then
                    tmp = m_Data
                Else
                    ' Only CR+LF pairs are turned into spaces, so a multi-line filter normally
                    ' stays on one R line. A lone LF is kept.
                    tmp = "subset(" & m_Data & ", " & DataFilter.ToString.Replace(vbCrLf, " ") & ")"
                End If
                Return tmp
            End Get
        End Property

        Property location() As String
            Get
                Return (m_location)
            End Get
            Set(ByVal value As String)
                m_location = value
            End Set
        End Property

        Property scale() As String
            Get
                Return (m_scale)
            End Get
            Set(ByVal value As String)
                m_scale = value
            End Set
        End Property

        Property symbol() As String
            Get
                Return (m_symbol)
            End Get
            Set(ByVal value As String)
                m_symbol = value
            End Set
        End Property

        Property x_min() As String
            Get
                Return (m_x_min)
            End Get
            Set(ByVal value As String)
                m_x_min = value
            End Set
        End Property

        Property x_max() As String
            Get
                Return (m_x_max)
            End Get
            Set(ByVal value As String)
                m_x_max = value
            End Set
        End Property

        Property y_min() As String
            Get
                Return (m_y_min)
            End Get
            Set(ByVal value As String)
                m_y_min = value
            End Set
        End Property

        Property y_max() As String
            Get
                Return (m_y_max)
            End Get
            Set(ByVal value As String)
                m_y_max = value
            End Set
        End Property

        Property anchor() As String
            Get
                Return (m_anchor)
            End Get
            Set(ByVal value As String)
                m_anchor = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        ReadOnly Property RCode() As String
            Get

                Dim Dim_RCode As String = ""
                ' The ggsn:: prefix calls the function without attaching the package, but the
                ' package must still be installed in R.
                Dim_RCode &= "ggsn::north("

                ' data is written only when Data is set. A filter without Data is ignored, because
                ' DataFinal is never read in that case.
                If Data <> "" Then Dim_RCode &= "data=" & DataFinal & ", "

                'Specification of which quadrant to place symbol in, one of 'topleft', 'topright', 'bottomleft' (default) or 'bottomright'
                If location <> "" Then Dim_RCode &= "location=" & location & ", "
                'The symbol to be plot. Numeric 1-4 gives base R symbols, character gives a UTF-8 symbol
                If symbol <> "" Then Dim_RCode &= "symbol=" & symbol & ", "
                'The scale of the northArrow symbol
                If scale <> "" Then Dim_RCode &= "scale=" & scale & ", "
                'An x-location override. Numeric giving (absolute) location. Object of class unit for relative unit. If given it overrides the location setting
                If x_min <> "" Then Dim_RCode &= "x.min=" & x_min & ", "
                'An x-location override. Numeric giving (absolute) location. Object of class unit for relative unit. If given it overrides the location setting
                If x_max <> "" Then Dim_RCode &= "x.max=" & x_max & ", "
                'An y-location override. Numeric giving (absolute) location. Object of class unit for relative unit. If given it overrides the location setting
                If y_min <> "" Then Dim_RCode &= "y.min=" & y_min & ", "
                'An y-location override. Numeric giving (absolute) location. Object of class unit for relative unit. If given it overrides the location setting
                If y_max <> "" Then Dim_RCode &= "y.max=" & y_max & ", "
                'A character object of length 2 giving the justification of the scale bar
                If anchor <> "" Then Dim_RCode &= "anchor=" & anchor & ", "


                ' With all defaults the result is 'ggsn::north(location="topright", symbol=1,
                ' scale=0.1) + '.
                If Dim_RCode.EndsWith(", ") Then Dim_RCode = Dim_RCode.Substring(0, Dim_RCode.Length - 2)
                Dim_RCode &= ") + " & vbCrLf

                Return Dim_RCode
            End Get
        End Property


    End Class

End Class
