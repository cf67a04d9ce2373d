' Builds the R code for several ggalt statistic layers from settings held on objects that a plot
' editor can edit and serialize. Each layer class keeps its data source, row filter, aesthetic
' mappings, position, flags and stat-specific arguments as strings or booleans. Its constructor
' creates a stat_geom with a default geom name, marks which position aesthetics that geom takes,
' and lists the computed variables. The RCode getter reads these in a fixed order: data, aes(),
' the geom's extra arguments, the geom name, the position, the stat's own arguments, then na.rm,
' show.legend and inherit.aes. The result is one "ggalt::stat_...(...) + " call followed by a line
' break, ready to be appended after the previous layer's text.
Option Strict Off
Imports System.Xml.Serialization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Math

Partial Public Class DataClass

#Region "ggalt - stat_bkde"
    Partial Public Class stat_bkde

        ''' <summary>
        ''' Builds one ggalt::stat_bkde call by appending "name=value, " pieces and trimming the
        ''' last separator at the end. It reads Data, DataFinal, x, m_geom, position, kernel,
        ''' canonical, bandwidth, gridsize, range_x, truncate, na_rm, show_legend and inherit_aes,
        ''' so all of them must be set before this is read. Text values are pasted into R unquoted,
        ''' so each must already be a valid R expression.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result + "ggalt::stat_bkde("
                ' In VB a Nothing string compares equal to "", so an unset Data leaves out the
                ' data argument just like an empty one. DataFinal is used here so that any row
                ' filter wraps the data in subset().
                If Me.Data <> "" Then
                    result = result + "data=" + DataFinal + ", "
                End If
                ' The aes( block is opened only when at least one mapping exists, so no empty
                ' "aes()" is emitted. Because Or does not short-circuit, GetAESProperties is
                ' evaluated even when x is set.
                If Me.x <> "" Or Me.m_geom.GetAESProperties() <> "" Then
                    Dim aes As String = "aes("
                    If Me.x <> "" Then
                        aes = aes + "x=" + Me.x + ", "
                    End If
                    ' Whatever the geom reports as aesthetic settings is appended unchanged after
                    ' the x mapping, inside the same aes().
                    If Me.m_geom.GetAESProperties <> "" Then
                        aes = aes + m_geom.GetAESProperties()
                    End If
                    ' Strips the final ", " left by the last mapping. With x="wt" and no geom
                    ' aesthetics, "aes(x=wt, " becomes "aes(x=wt" and then "aes(x=wt), ".
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    result = result + aes
                End If
                ' Non-aesthetic geom settings are appended unchanged ahead of geom=, so their
                ' separators come from the geom's own text.
                If Me.m_geom.GetNonAESProperties() <> "" Then
                    result = result + m_geom.GetNonAESProperties()
                End If
                ' The geom name is the only value this getter wraps in R double quotes; the
                ' doubled quotes in the VB literal produce one quote character each.
                result = result + "geom=""" + m_geom.Name + """, "
                ' The position object supplies its own R text, which is appended unchanged with no
                ' separator added here.
                result = result + Me.position.RCode
                ' kernel is pasted without quotes, so a string choice must already carry its own R
                ' quotes.
                If Me.kernel <> "" Then
                    result = result + "kernel=" + Me.kernel + ", "
                End If
                ' Boolean arguments are always written out, as TRUE or FALSE, so the R function's
                ' own default for them never applies.
                If Me.canonical Then
                    result = result + "canonical=TRUE, "
                Else
                    result = result + "canonical=FALSE, "
                End If
                ' An empty bandwidth, gridsize or range_x leaves that argument out, letting R use
                ' its default.
                If Me.bandwidth <> "" Then
                    result = result + "bandwidth=" + Me.bandwidth + ", "
                End If
                If Me.gridsize <> "" Then
                    result = result + "gridsize=" + Me.gridsize + ", "
                End If
                If Me.range_x <> "" Then
                    result = result + "range.x=" + Me.range_x + ", "
                End If
                If Me.truncate Then
                    result = result + "truncate=TRUE, "
                Else
                    result = result + "truncate=FALSE, "
                End If
                If Me.na_rm Then
                    result = result + "na.rm=TRUE, "
                Else
                    result = result + "na.rm=FALSE, "
                End If
                If Me.show_legend <> "" Then
                    result = result + "show.legend=" + Me.show_legend + ", "
                End If
                If Me.inherit_aes Then
                    result = result + "inherit.aes=TRUE, "
                Else
                    result = result + "inherit.aes=FALSE, "
                End If
                ' inherit.aes is always the last piece appended and always ends in ", ", so this
                ' trim fires on every call.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                ' Ending with " + " and a line break lets the next layer's text be concatenated
                ' straight after this call.
                result = result + ") + " + vbNewLine
                Return result
            End Get
        End Property
    End Class
#End Region
#Region "ggalt - stat_bkde2d"
    ''' <summary>
    ''' Holds the settings for a ggalt::stat_bkde2d layer, a 2D kernel density estimate drawn as
    ''' contours, and turns them into R code through RCode.
    ''' </summary>
    <Serializable()> _
 Public Class stat_bkde2d
        ''' <summary>
        ''' Public field pointing to the plot that owns this layer.
        ''' </summary>
        Public parent As Plot
        ''' <summary>
        ''' New layers start enabled.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' An R logical expression used as the second argument of subset() in DataFinal; empty
        ''' means no filtering.
        ''' </summary>
        Private m_DataFilter As String = ""
        ''' <summary>
        ''' Name of the R data frame for this layer; empty leaves out the data argument.
        ''' </summary>
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        ''' <summary>
        ''' Layers of this class start with an identity position.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        ''' <summary>
        ''' Held as text so it can carry any R value, such as NA, TRUE or FALSE; empty leaves out
        ''' show.legend.
        ''' </summary>
        Private m_show_legend As String = ""
        ''' <summary>
        ''' Defaults to TRUE, and RCode always writes inherit.aes, so the layer inherits plot-level
        ''' mappings unless this is cleared.
        ''' </summary>
        Private m_inherit_aes As Boolean = True
        ''' <summary>
        ''' Public and created in the constructor; RCode calls it for extra aesthetic and
        ''' non-aesthetic text and for the geom name.
        ''' </summary>
        Public m_geom As stat_geom
        ''' <summary>
        ''' Names of ggplot computed variables in the ..name.. form, filled in by the constructor.
        ''' </summary>
        Public ComputedVariables As New List(Of String)
        ''' <summary>
        ''' Defaults to TRUE, so RCode writes contour=TRUE unless it is changed.
        ''' </summary>
        Private m_contour As Boolean = True
        Private m_bandwidth As String = ""
        ''' <summary>
        ''' Non-empty by default, so a fresh layer always passes gridsize=c(51,51) as an R vector
        ''' literal.
        ''' </summary>
        Private m_gridsize As String = "c(51,51)"
        Private m_range_x As String = ""
        Private m_truncate As Boolean = False
        ''' <summary>
        ''' Display name for the layer; it matches the R function name without the ggalt:: prefix.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "stat_bkde2d"
            End Get
        End Property
        ''' <summary>
        ''' A WPF resource path inside the Norvetix assembly. All the layers in this file return the
        ''' same icon.
        ''' </summary>
        Public ReadOnly Property Image As String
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
        ''' <summary>
        ''' Fixed help text describing what the stat draws.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Contours from a 2d density estimate."
            End Get
        End Property
        ''' <summary>
        ''' Holds the raw filter text; DataFinal is where it gets wrapped in subset().
        ''' </summary>
        Public Property DataFilter() As String
            Get
                Return Me.m_DataFilter
            End Get
            Set(ByVal value As String)
                Me.m_DataFilter = value
            End Set
        End Property
        Public Property Data() As String
            Get
                Return Me.m_Data
            End Get
            Set(ByVal value As String)
                Me.m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Data wrapped in subset() when a filter is set. Data "mtcars" with filter "cyl == 4"
        ''' gives "subset(mtcars, cyl == 4)"; with no filter it is just "mtcars".
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                ' A Nothing filter compares equal to "" in VB, so it takes this branch and never
                ' reaches the ToString call below.
                If Me.DataFilter = "" Then
                    Return Me.m_Data
                Else
                    ' Only the CR LF pair held in vbNewLine is replaced by a space, so a filter
                    ' typed over several lines stays on one line of R code; a lone LF is left as
                    ' it is.
                    Return "subset(" + Me.m_Data + ", " + Me.DataFilter.ToString.Replace(vbNewLine, " ") + ")"
                End If

            End Get
        End Property
        ''' <summary>
        ''' Text of the R expression mapped to x; empty leaves the mapping out.
        ''' </summary>
        Public Property x() As String
            Get
                Return Me.m_x
            End Get
            Set(ByVal value As String)
                Me.m_x = value
            End Set
        End Property
        ''' <summary>
        ''' Text of the R expression mapped to y; empty leaves the mapping out.
        ''' </summary>
        Public Property y() As String
            Get
                Return Me.m_y
            End Get
            Set(ByVal value As String)
                Me.m_y = value
            End Set
        End Property
        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Uses the density_2d geom and marks x and y as applied and z as not applied, which
        ''' matches the two mappings this class exposes. The computed variables ..x.., ..y.. and
        ''' ..level.. are registered in that order.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("density_2d")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..level..")

        End Sub
        Public Property contour() As Boolean
            Get
                Return Me.m_contour
            End Get
            Set(ByVal value As Boolean)
                Me.m_contour = value
            End Set
        End Property
        ''' <summary>
        ''' Raw R text for bandwidth; empty leaves it out of the call.
        ''' </summary>
        Public Property bandwidth() As String
            Get
                Return Me.m_bandwidth
            End Get
            Set(ByVal value As String)
                Me.m_bandwidth = value
            End Set
        End Property
        ''' <summary>
        ''' Raw R text for gridsize; clearing it removes the c(51,51) default from the generated
        ''' call.
        ''' </summary>
        Public Property gridsize() As String
            Get
                Return Me.m_gridsize
            End Get
            Set(ByVal value As String)
                Me.m_gridsize = value
            End Set
        End Property
        Public Property range_x() As String
            Get
                Return Me.m_range_x
            End Get
            Set(ByVal value As String)
                Me.m_range_x = value
            End Set
        End Property
        Public Property truncate() As Boolean
            Get
                Return Me.m_truncate
            End Get
            Set(ByVal value As Boolean)
                Me.m_truncate = value
            End Set
        End Property
        ''' <summary>
        ''' Same assembly as the one-dimensional version, with y added to aes() and contour written
        ''' in place of kernel and canonical. With Data "mtcars", x "wt", y "mpg", no filter and no
        ''' extra geom settings, the text starts "ggalt::stat_bkde2d(data=mtcars, aes(x=wt, y=mpg),
        ''' geom="density_2d", ", followed by the position text, then "contour=TRUE,
        ''' gridsize=c(51,51), truncate=FALSE, na.rm=FALSE, inherit.aes=TRUE) + " and a line break.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result + "ggalt::stat_bkde2d("
                If Me.Data <> "" Then
                    result = result + "data=" + DataFinal + ", "
                End If
                ' The aes( block is opened when any of x, y or the geom's aesthetic text is
                ' non-empty, so a layer with none of them relies only on inherited mappings.
                If Me.x <> "" Or Me.y <> "" Or Me.m_geom.GetAESProperties() <> "" Then
                    Dim aes As String = "aes("
                    If Me.x <> "" Then
                        aes = aes + "x=" + Me.x + ", "
                    End If
                    If Me.y <> "" Then
                        aes = aes + "y=" + Me.y + ", "
                    End If
                    If Me.m_geom.GetAESProperties <> "" Then
                        aes = aes + m_geom.GetAESProperties()
                    End If
                    ' Removes the separator after whichever mapping came last, whether it was x, y
                    ' or the geom's own text.
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    result = result + aes
                End If
                If Me.m_geom.GetNonAESProperties() <> "" Then
                    result = result + m_geom.GetNonAESProperties()
                End If
                result = result + "geom=""" + m_geom.Name + """, "
                result = result + Me.position.RCode
                ' contour is always written, as TRUE or FALSE.
                If Me.contour Then
                    result = result + "contour=TRUE, "
                Else
                    result = result + "contour=FALSE, "
                End If
                If Me.bandwidth <> "" Then
                    result = result + "bandwidth=" + Me.bandwidth + ", "
                End If
                ' gridsize is non-empty by default, so this argument appears unless the user
                ' cleared it.
                If Me.gridsize <> "" Then
                    result = result + "gridsize=" + Me.gridsize + ", "
                End If
                If Me.range_x <> "" Then
                    result = result + "range.x=" + Me.range_x + ", "
                End If
                If Me.truncate Then
                    result = result + "truncate=TRUE, "
                Else
                    result = result + "truncate=FALSE, "
                End If
                ' na.rm is always written, so missing values are handled as this flag says rather
                ' than by the R default.
                If Me.na_rm Then
                    result = result + "na.rm=TRUE, "
                Else
                    result = result + "na.rm=FALSE, "
                End If
                If Me.show_legend <> "" Then
                    result = result + "show.legend=" + Me.show_legend + ", "
                End If
                If Me.inherit_aes Then
                    result = result + "inherit.aes=TRUE, "
                Else
                    result = result + "inherit.aes=FALSE, "
                End If
                ' inherit.aes is appended just before this, so there is always a trailing ", " to
                ' strip.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                result = result + ") + " + vbNewLine
                Return result
            End Get
        End Property
    End Class
#End Region
#Region "ggalt - stat_ash"
    ''' <summary>
    ''' Holds the settings for a ggalt::stat_ash layer, an averaged shifted histogram of one
    ''' variable, and turns them into R code through RCode.
    ''' </summary>
    <Serializable()> _
Public Class stat_ash
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        ''' <summary>
        ''' Layers of this class start with a stack position, unlike the other classes here, which
        ''' start with identity.
        ''' </summary>
        Private m_position As New ggPosition("stack")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Public m_geom As stat_geom
        Public ComputedVariables As New List(Of String)
        ''' <summary>
        ''' Empty by default, so ab is left out and the R function picks its own range.
        ''' </summary>
        Private m_ab As String = ""
        ''' <summary>
        ''' nbin and m are held as text and pasted unchanged, so "50" and "5" appear in R as
        ''' numbers; nothing here checks that the text is numeric.
        ''' </summary>
        Private m_nbin As String = "50"
        Private m_m As String = "5"
        ''' <summary>
        ''' An R vector literal written as kopt=c(2,2) by default.
        ''' </summary>
        Private m_kopt As String = "c(2,2)"
        Public ReadOnly Property Text As String
            Get
                Return "stat_ash"
            End Get
        End Property
        ''' <summary>
        ''' Same icon path as the other layers.
        ''' </summary>
        Public ReadOnly Property Image As String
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

        Public ReadOnly Property ToolTip As String
            Get
                Return "Compute and display a univariate averaged shifted histogram (polynomial kernel)"
            End Get
        End Property

        Public Property DataFilter() As String
            Get
                Return Me.m_DataFilter
            End Get
            Set(ByVal value As String)
                Me.m_DataFilter = value
            End Set
        End Property
        Public Property Data() As String
            Get
                Return Me.m_Data
            End Get
            Set(ByVal value As String)
                Me.m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Same subset() wrapping as the other classes: Data "diamonds" with filter "cut ==
        ''' ""Ideal""" becomes "subset(diamonds, cut == ""Ideal"")".
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If Me.DataFilter = "" Then
                    Return Me.m_Data
                Else
                    Return "subset(" + Me.m_Data + ", " + Me.DataFilter.ToString.Replace(vbNewLine, " ") + ")"
                End If
            End Get
        End Property
        Public Property x() As String
            Get
                Return Me.m_x
            End Get
            Set(ByVal value As String)
                Me.m_x = value
            End Set
        End Property
        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Uses the area geom with only x marked as applied, because this stat takes a single
        ''' variable. It registers four computed variables: ..x.., ..density.., ..count.. and
        ''' ..scaled...
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("area")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = False
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..density..")
            ComputedVariables.Add("..count..")
            ComputedVariables.Add("..scaled..")
        End Sub
        Public Property ab() As String
            Get
                Return Me.m_ab
            End Get
            Set(ByVal value As String)
                Me.m_ab = value
            End Set
        End Property
        Public Property nbin() As String
            Get
                Return Me.m_nbin
            End Get
            Set(ByVal value As String)
                Me.m_nbin = value
            End Set
        End Property
        Public Property m() As String
            Get
                Return Me.m_m
            End Get
            Set(ByVal value As String)
                Me.m_m = value
            End Set
        End Property
        Public Property kopt() As String
            Get
                Return Me.m_kopt
            End Get
            Set(ByVal value As String)
                Me.m_kopt = value
            End Set
        End Property
        ''' <summary>
        ''' The aes() block can hold only x and the geom's own aesthetics. The ash-specific
        ''' arguments follow the position text in the order ab, nbin, m, kopt, each left out when
        ''' its text is empty.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result + "ggalt::stat_ash("
                If Me.Data <> "" Then
                    result = result + "data=" + DataFinal + ", "
                End If
                ' The block is skipped entirely when x and the geom's aesthetic text are both
                ' empty.
                If Me.x <> "" Or Me.m_geom.GetAESProperties() <> "" Then
                    Dim aes As String = "aes("
                    If Me.x <> "" Then
                        aes = aes + "x=" + Me.x + ", "
                    End If
                    If Me.m_geom.GetAESProperties <> "" Then
                        aes = aes + m_geom.GetAESProperties()
                    End If
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    result = result + aes
                End If
                If Me.m_geom.GetNonAESProperties() <> "" Then
                    result = result + m_geom.GetNonAESProperties()
                End If
                result = result + "geom=""" + m_geom.Name + """, "
                result = result + Me.position.RCode
                ' Clearing any of the four ash text properties drops that argument, so R falls
                ' back to its own default for it.
                If Me.ab <> "" Then
                    result = result + "ab=" + Me.ab + ", "
                End If
                If Me.nbin <> "" Then
                    result = result + "nbin=" + Me.nbin + ", "
                End If
                If Me.m <> "" Then
                    result = result + "m=" + Me.m + ", "
                End If
                If Me.kopt <> "" Then
                    result = result + "kopt=" + Me.kopt + ", "
                End If
                If Me.na_rm Then
                    result = result + "na.rm=TRUE, "
                Else
                    result = result + "na.rm=FALSE, "
                End If
                If Me.show_legend <> "" Then
                    result = result + "show.legend=" + Me.show_legend + ", "
                End If
                If Me.inherit_aes Then
                    result = result + "inherit.aes=TRUE, "
                Else
                    result = result + "inherit.aes=FALSE, "
                End If
                ' inherit.aes is always the last piece, so the trailing ", " is always present
                ' here.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                result = result + ") + " + vbNewLine
                Return result
            End Get
        End Property
    End Class
#End Region
#Region "ggalt - stat_stepribbon"
    ''' <summary>
    ''' Holds the settings for a ggalt::stat_stepribbon layer, which turns ymin and ymax into
    ''' stair-step values for a ribbon, and turns them into R code through RCode.
    ''' </summary>
    <Serializable()> _
 Public Class stat_stepribbon
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        ''' <summary>
        ''' ymin and ymax are the two mappings this stat adds beside x; each is left out of aes()
        ''' when empty.
        ''' </summary>
        Private m_ymin As String = ""
        Private m_ymax As String = ""
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Public m_geom As stat_geom
        Public ComputedVariables As New List(Of String)
        ''' <summary>
        ''' The stored default includes its own double quotes, so RCode writes direction="hv"; a new
        ''' value must also carry quotes, because RCode adds none.
        ''' </summary>
        Private m_direction As String = """hv"""
        Public ReadOnly Property Text As String
            Get
                Return "stat_stepribbon"
            End Get
        End Property
        ''' <summary>
        ''' Same icon path as the other layers.
        ''' </summary>
        Public ReadOnly Property Image As String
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Provides stairstep values for ribbon plots"
            End Get
        End Property
        Public Property DataFilter() As String
            Get
                Return Me.m_DataFilter
            End Get
            Set(ByVal value As String)
                Me.m_DataFilter = value
            End Set
        End Property
        Public Property Data() As String
            Get
                Return Me.m_Data
            End Get
            Set(ByVal value As String)
                Me.m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Same subset() wrapping as the other classes; a filter with line breaks is flattened onto
        ''' one line first.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If Me.DataFilter = "" Then
                    Return Me.m_Data
                Else
                    Return "subset(" + Me.m_Data + ", " + Me.DataFilter.ToString.Replace(vbNewLine, " ") + ")"
                End If
            End Get
        End Property
        Public Property x() As String
            Get
                Return Me.m_x
            End Get
            Set(ByVal value As String)
                Me.m_x = value
            End Set
        End Property
        Public Property ymin() As String
            Get
                Return Me.m_ymin
            End Get
            Set(ByVal value As String)
                Me.m_ymin = value
            End Set
        End Property
        Public Property ymax() As String
            Get
                Return Me.m_ymax
            End Get
            Set(ByVal value As String)
                Me.m_ymax = value
            End Set
        End Property
        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Uses the ribbon geom with x, ymin and ymax marked as applied and y and z not applied,
        ''' which mirrors the mappings that RCode can emit.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("ribbon")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = False
            m_geom.is_Ymin_Applied = True
            m_geom.is_Ymax_Applied = True
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..ymin..")
            ComputedVariables.Add("..ymax..")
        End Sub
        Public Property direction() As String
            Get
                Return Me.m_direction
            End Get
            Set(ByVal value As String)
                Me.m_direction = value
            End Set
        End Property
        ''' <summary>
        ''' Same layout as the other builders, with ymin and ymax in aes() and direction as the only
        ''' stat-specific argument. With x "year", ymin "lo", ymax "hi" and nothing else set, aes()
        ''' becomes "aes(x=year, ymin=lo, ymax=hi), ".
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result + "ggalt::stat_stepribbon("
                If Me.Data <> "" Then
                    result = result + "data=" + DataFinal + ", "
                End If
                ' The block is opened when any one of the three mappings or the geom's aesthetic
                ' text is present.
                If Me.x <> "" Or Me.ymin <> "" Or Me.ymax <> "" Or Me.m_geom.GetAESProperties() <> "" Then
                    Dim aes As String = "aes("
                    If Me.x <> "" Then
                        aes = aes + "x=" + Me.x + ", "
                    End If
                    If Me.ymin <> "" Then
                        aes = aes + "ymin=" + Me.ymin + ", "
                    End If
                    If Me.ymax <> "" Then
                        aes = aes + "ymax=" + Me.ymax + ", "
                    End If
                    If Me.m_geom.GetAESProperties <> "" Then
                        aes = aes + m_geom.GetAESProperties()
                    End If
                    ' Removes the separator after whichever mapping came last.
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    result = result + aes
                End If
                If Me.m_geom.GetNonAESProperties() <> "" Then
                    result = result + m_geom.GetNonAESProperties()
                End If
                result = result + "geom=""" + m_geom.Name + """, "
                result = result + Me.position.RCode
                ' Written unchanged; with the default value this becomes direction="hv".
                If Me.direction <> "" Then
                    result = result + "direction=" + Me.direction + ", "
                End If
                If Me.na_rm Then
                    result = result + "na.rm=TRUE, "
                Else
                    result = result + "na.rm=FALSE, "
                End If
                If Me.show_legend <> "" Then
                    result = result + "show.legend=" + Me.show_legend + ", "
                End If
                If Me.inherit_aes Then
                    result = result + "inherit.aes=TRUE, "
                Else
                    result = result + "inherit.aes=FALSE, "
                End If
                ' inherit.aes always comes last, so this trim always fires.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                result = result + ") + " + vbNewLine
                Return result
            End Get
        End Property
    End Class
#End Region
#Region "ggalt - stat_horizon"
    ''' <summary>
    ''' Holds the settings for a ggalt::stat_horizon layer, which transforms x and y data for a
    ''' horizon plot, and turns them into R code through RCode.
    ''' </summary>
    <Serializable()> _
 Public Class stat_horizon
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        ''' <summary>
        ''' Layers of this class start with an identity position.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Public m_geom As stat_geom
        Public ComputedVariables As New List(Of String)
        ''' <summary>
        ''' Empty by default, so RCode leaves bandwidth out and R picks its own value.
        ''' </summary>
        Private m_bandwidth As String = ""
        Public ReadOnly Property Text As String
            Get
                Return "stat_horizon"
            End Get
        End Property
        Public ReadOnly Property Image As String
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Transforms data for a horizon plot"
            End Get
        End Property
        Public Property DataFilter() As String
            Get
                Return Me.m_DataFilter
            End Get
            Set(ByVal value As String)
                Me.m_DataFilter = value
            End Set
        End Property
        Public Property Data() As String
            Get
                Return Me.m_Data
            End Get
            Set(ByVal value As String)
                Me.m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Same subset() wrapping as the other classes.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If Me.DataFilter = "" Then
                    Return Me.m_Data
                Else
                    Return "subset(" + Me.m_Data + ", " + Me.DataFilter.ToString.Replace(vbNewLine, " ") + ")"
                End If
            End Get
        End Property
        Public Property x() As String
            Get
                Return Me.m_x
            End Get
            Set(ByVal value As String)
                Me.m_x = value
            End Set
        End Property
        Public Property y() As String
            Get
                Return Me.m_y
            End Get
            Set(ByVal value As String)
                Me.m_y = value
            End Set
        End Property
        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Uses the horizon geom with x and y marked as applied and ymin, ymax and z not applied.
        ''' It registers ..x.., ..y.. and ..band...
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("horizon")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..y..")
            ComputedVariables.Add("..band..")
        End Sub
        Public Property bandwidth() As String
            Get
                Return Me.m_bandwidth
            End Get
            Set(ByVal value As String)
                Me.m_bandwidth = value
            End Set
        End Property
        ''' <summary>
        ''' Same layout as the other builders, with x and y in aes() and bandwidth as the only
        ''' stat-specific argument, placed after the position text.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim result As String = ""
                result = result + "ggalt::stat_horizon("
                If Me.Data <> "" Then
                    result = result + "data=" + DataFinal + ", "
                End If
                ' The block is skipped when x, y and the geom's aesthetic text are all empty.
                If Me.x <> "" Or Me.y <> "" Or Me.m_geom.GetAESProperties() <> "" Then
                    Dim aes As String = "aes("
                    If Me.x <> "" Then
                        aes = aes + "x=" + Me.x + ", "
                    End If
                    If Me.y <> "" Then
                        aes = aes + "y=" + Me.y + ", "
                    End If
                    If Me.m_geom.GetAESProperties <> "" Then
                        aes = aes + m_geom.GetAESProperties()
                    End If
                    If aes.EndsWith(", ") Then aes = aes.Substring(0, aes.Length - 2)
                    aes = aes + "), "
                    result = result + aes
                End If
                If Me.m_geom.GetNonAESProperties() <> "" Then
                    result = result + m_geom.GetNonAESProperties()
                End If
                result = result + "geom=""" + m_geom.Name + """, "
                result = result + Me.position.RCode
                ' Raw text; any R expression that evaluates to a number can be given here.
                If Me.bandwidth <> "" Then
                    result = result + "bandwidth=" + Me.bandwidth + ", "
                End If
                If Me.na_rm Then
                    result = result + "na.rm=TRUE, "
                Else
                    result = result + "na.rm=FALSE, "
                End If
                If Me.show_legend <> "" Then
                    result = result + "show.legend=" + Me.show_legend + ", "
                End If
                If Me.inherit_aes Then
                    result = result + "inherit.aes=TRUE, "
                Else
                    result = result + "inherit.aes=FALSE, "
                End If
                ' The trailing ", " from inherit.aes is always present at this point, so the trim
                ' always applies.
                If result.EndsWith(", ") Then result = result.Substring(0, result.Length - 2)
                result = result + ") + " + vbNewLine
                Return result
            End Get
        End Property
    End Class
#End Region
#Region "ggalt - stat_steamgraph"
    <Serializable()> _
Partial Public Class stat_steamgraph
        ''' <summary>
        ''' Holds the settings for a ggalt steamgraph layer: the data source, filter, x and y
        ''' mappings, position and the shared flags, with the same defaults as the other layers.
        ''' </summary>
        Public parent As Plot
        Private m_IsEnabled As Boolean = True
        Private m_DataFilter As String = ""
        Private m_Data As String = ""
        Private m_x As String = ""
        Private m_y As String = ""
        ''' <summary>
        ''' Starts with an identity position, like most of the layers here.
        ''' </summary>
        Private m_position As New ggPosition("identity")
        Private m_na_rm As Boolean = False
        Private m_show_legend As String = ""
        Private m_inherit_aes As Boolean = True
        Public m_geom As stat_geom
        ''' <summary>
        ''' Filled by the constructor with three names in the ..name.. form.
        ''' </summary>
        Public ComputedVariables As New List(Of String)
        Public ReadOnly Property Text As String
            Get
                Return "stat_steamgraph"
            End Get
        End Property
        Public ReadOnly Property Image As String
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Plot multiple time series as a steamgraph"
            End Get
        End Property
        Public Property DataFilter() As String
            Get
                Return Me.m_DataFilter
            End Get
            Set(ByVal value As String)
                Me.m_DataFilter = value
            End Set
        End Property
        Public Property Data() As String
            Get
                Return Me.m_Data
            End Get
            Set(ByVal value As String)
                Me.m_Data = value
            End Set
        End Property
        ''' <summary>
        ''' Same subset() wrapping as the other classes; a Nothing or empty filter returns Data
        ''' unchanged.
        ''' </summary>
        Public ReadOnly Property DataFinal As String
            Get
                If Me.DataFilter = "" Then
                    Return Me.m_Data
                Else
                    Return "subset(" + Me.m_Data + ", " + Me.DataFilter.ToString.Replace(vbNewLine, " ") + ")"
                End If
            End Get
        End Property
        Public Property x() As String
            Get
                Return Me.m_x
            End Get
            Set(ByVal value As String)
                Me.m_x = value
            End Set
        End Property
        Public Property y() As String
            Get
                Return Me.m_y
            End Get
            Set(ByVal value As String)
                Me.m_y = value
            End Set
        End Property
        Public Property position() As ggPosition
            Get
                Return Me.m_position
            End Get
            Set(ByVal value As ggPosition)
                Me.m_position = value
            End Set
        End Property
        Public Property na_rm() As Boolean
            Get
                Return Me.m_na_rm
            End Get
            Set(ByVal value As Boolean)
                Me.m_na_rm = value
            End Set
        End Property
        Public Property show_legend() As String
            Get
                Return Me.m_show_legend
            End Get
            Set(ByVal value As String)
                Me.m_show_legend = value
            End Set
        End Property
        Public Property inherit_aes() As Boolean
            Get
                Return Me.m_inherit_aes
            End Get
            Set(ByVal value As Boolean)
                Me.m_inherit_aes = value
            End Set
        End Property
        ''' <summary>
        ''' Uses the ribbon geom with x and y marked as applied and ymin, ymax and z not applied. It
        ''' registers ..x.., ..ymin.. and ..ymax.. as computed variables.
        ''' </summary>
        Public Sub New()
            m_geom = New stat_geom("ribbon")
            m_geom.is_X_Applied = True
            m_geom.is_Y_Applied = True
            m_geom.is_Ymin_Applied = False
            m_geom.is_Ymax_Applied = False
            m_geom.is_Z_applied = False
            ComputedVariables.Add("..x..")
            ComputedVariables.Add("..ymin..")
            ComputedVariables.Add("..ymax..")
        End Sub
    End Class
#End Region
End Class
