' Each nested class describes one step that turns a column of a DataSet2 into a factor or string
' result, and renders that step as one line of R code built on the forcats, dplyr, stringr or base
' functions. The UI sets the string properties. Each setter stores its value and raises the owning
' dataset's Updated flag. RCode then reads parent.Name and the stored values to build an
' assignment ending in a newline. The dataset reference comes only from the constructor, so it
' must be in place before any setter runs. Text, Image, ToolTip and IsEnabled carry what a step
' list needs to show each step.
Imports System.Windows.Markup
Imports FastColoredTextBoxNS
Imports Microsoft.Win32
Imports unvell.ReoGrid
Imports Norvetix.Norvetix_COM
Imports WPFExtensions.Controls

Partial Public Class DataProcClass
    Partial Public Class factor_infreq

        ''' <summary>
        ''' The fixed description comes first, then this instance's DataSetInfo tooltip on a new
        ''' line. Info.ToolTip is read on every call, so a replaced Info shows up at once.
        ''' </summary>
        ReadOnly Property ToolTip As String
            Get
                Return "Reorder factors levels by frequency." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' The setter writes the backing field and then sets parent.Updated. It dereferences
        ''' parent, so it throws if the step was built without a dataset.
        ''' </summary>
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' This is the destination column. When it is empty, RCode writes the result back over col
        ''' itself.
        ''' </summary>
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The value is kept as text and pasted after "ordered=" without conversion, so it has to
        ''' be a valid R expression such as TRUE or FALSE.
        ''' </summary>
        Property ordered As String
            Get
                Return m_ordered
            End Get
            Set(ByVal value As String)
                m_ordered = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Example: with parent.Name "df", col "sp", colNAme empty and ordered "TRUE", the result
        ''' is "df$sp &lt;- forcats::fct_infreq(df$sp, ordered=TRUE)" followed by a newline.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                ' In Visual Basic a Nothing string compares equal to "", so an unset colNAme also
                ' takes this overwrite branch.
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_infreq(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_infreq(" & parent.Name & "$" & col & ", "
                End If
                ' An optional argument is emitted only when non-empty. When it is left out, R's
                ' default for that argument applies.
                If ordered <> "" Then s &= "ordered=" & ordered & ", "


                ' The opening fragment already ends in ", ", so this trim always runs and removes
                ' the last separator before the closing parenthesis. With no options set the call
                ' becomes "forcats::fct_infreq(df$sp)".
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_lump call. Its members follow the same pattern as the other
    ''' factor steps: owning dataset, info, display text, icon, enabled flag, column names, option
    ''' strings and RCode.
    ''' </summary>
    <Serializable()> _
    Public Class factor_lump

        ''' <summary>
        ''' This is the owning dataset. Every setter except Info's writes parent.Updated, and RCode
        ''' uses parent.Name as the data frame name. The field is public and not marked
        ''' NonSerialized, so serializing a step also serializes the dataset it points to.
        ''' </summary>
        Public parent As DataSet2
        ''' <summary>
        ''' Info is created up front so that ToolTip can read Info.ToolTip on a fresh step without a
        ''' null check.
        ''' </summary>
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ''' <summary>
        ''' This is a fixed identifier for the step type and does not depend on any setting.
        ''' </summary>
        ReadOnly Property Text As String
            Get
                Return "factor_lump"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                ' WPF pack URI of an icon compiled into the Norvetix assembly. All factor steps
                ' share it.
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        ''' <summary>
        ''' Steps start enabled. The flag is only stored and reported here, and RCode does not read
        ''' it.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                ' Info's tooltip is appended after a line break, so the step description always
                ' forms the first line.
                Return "Lump together least/most common factor levels into 'other'." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' This is the source column name, stored bare. RCode adds the "df$"-style prefix from
        ''' parent.Name itself.
        ''' </summary>
        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' n and prop are both free text. RCode emits each one that is non-empty, so setting both
        ''' passes both to fct_lump.
        ''' </summary>
        Private m_n As String = ""
        Property n As String
            Get
                Return m_n
            End Get
            Set(ByVal value As String)
                m_n = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_prop As String = ""
        Property prop As String
            Get
                Return m_prop
            End Get
            Set(ByVal value As String)
                m_prop = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The value is inserted verbatim, so a level name needs its own R quotes. For example,
        ''' 'Other' typed with its quotes gives other_level='Other'.
        ''' </summary>
        Private m_other_level As String = ""
        Property other_level As String
            Get
                Return m_other_level
            End Get
            Set(ByVal value As String)
                m_other_level = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The property name uses an underscore, and RCode maps it to R's dotted argument name
        ''' ties.method.
        ''' </summary>
        Private m_ties_method As String = ""
        Property ties_method As String
            Get
                Return m_ties_method
            End Get
            Set(ByVal value As String)
                m_ties_method = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' This is the only constructor. It stores the dataset reference that every setter and
        ''' RCode depend on.
        ''' </summary>
        Sub New(par As DataSet2)
            Me.parent = par
        End Sub

        ''' <summary>
        ''' Example: parent.Name "df", col "city", colNAme "city2", n "5" and other_level 'Other'
        ''' (quotes included) give "df$city2 &lt;- forcats::fct_lump(df$city, n=5,
        ''' other_level='Other')" followed by a newline.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_lump(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_lump(" & parent.Name & "$" & col & ", "
                End If
                If n <> "" Then s &= "n=" & n & ", "
                If prop <> "" Then s &= "prop=" & prop & ", "
                If other_level <> "" Then s &= "other_level=" & other_level & ", "
                ' Arguments are appended in a fixed order: n, prop, other_level, ties.method. Each
                ' is named in the R call, so the order does not change how R binds them.
                If ties_method <> "" Then s &= "ties.method=" & ties_method & ", "

                ' Each appended piece ends in ", ", so only the separator after the last piece
                ' written is cut off.
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_other call, built from the same column pair plus keep, drop
    ''' and other_level options.
    ''' </summary>
    <Serializable()> _
    Public Class factor_other

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "factor_other"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Replace levels with 'other'" & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' keep is pasted after "keep=" as raw R, usually a vector such as c('A','B').
        ''' </summary>
        Private m_keep As String = ""
        Property keep As String
            Get
                Return m_keep
            End Get
            Set(ByVal value As String)
                m_keep = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' drop is handled like keep. If both are filled in, RCode emits both and leaves the
        ''' outcome to R.
        ''' </summary>
        Private m_drop As String = ""
        Property drop As String
            Get
                Return m_drop
            End Get
            Set(ByVal value As String)
                m_drop = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_other_level As String = ""
        Property other_level As String
            Get
                Return m_other_level
            End Get
            Set(ByVal value As String)
                m_other_level = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub


        ''' <summary>
        ''' Example: parent.Name "df", col "grade" and keep "c('A','B')" give "df$grade &lt;-
        ''' forcats::fct_other(df$grade, keep=c('A','B'))".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_other(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_other(" & parent.Name & "$" & col & ", "
                End If
                If keep <> "" Then s &= "keep=" & keep & ", "
                If drop <> "" Then s &= "drop=" & drop & ", "
                ' other_level is placed after keep and drop. It is named, so its position in the
                ' call does not matter.
                If other_level <> "" Then s &= "other_level=" & other_level & ", "

                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_recode call. The whole mapping comes from one free-text
    ''' property.
    ''' </summary>
    <Serializable()> _
    Public Class factor_recode

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "factor_recode"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Change factor levels by hand" & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' code holds the complete new-name = old-name argument list, such as "Low='l', High='h'".
        ''' It is pasted unnamed after the column, without quoting or checks.
        ''' </summary>
        Private m_code As String = ""
        Property code As String
            Get
                Return m_code
            End Get
            Set(ByVal value As String)
                m_code = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub


        ''' <summary>
        ''' Example: parent.Name "df", col "lvl" and code "Low='l'" give "df$lvl &lt;-
        ''' forcats::fct_recode(df$lvl, Low='l')". With code empty, only the column is passed.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_recode(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_recode(" & parent.Name & "$" & col & ", "
                End If
                If code <> "" Then s &= code & ", "
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_relevel call, which moves chosen levels to a given position.
    ''' </summary>
    <Serializable()> _
    Public Class factor_relevel

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "factor_relevel"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                ' Only a line break and the Info tooltip are returned here, so the first line is
                ' blank.
                Return vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' code is the list of levels to move, pasted positionally after the column, for example
        ''' "'b', 'c'".
        ''' </summary>
        Private m_code As String = ""
        Property code As String
            Get
                Return m_code
            End Get
            Set(ByVal value As String)
                m_code = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' after is emitted as "after=" followed by the raw text. Whatever it holds is left to R to
        ''' interpret.
        ''' </summary>
        Private m_after As String = ""
        Property after As String
            Get
                Return m_after
            End Get
            Set(ByVal value As String)
                m_after = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub


        ''' <summary>
        ''' Example: parent.Name "df", col "f", code "'b'" and after "1" give "df$f &lt;-
        ''' forcats::fct_relevel(df$f, 'b', after=1)".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_relevel(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_relevel(" & parent.Name & "$" & col & ", "
                End If
                If code <> "" Then s &= code & ", "
                ' after is appended after code, so the named argument follows the positional level
                ' list.
                If after <> "" Then s &= "after=" & after & ", "

                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_reorder call. The factor's levels are ordered by a summary of
    ''' a second column.
    ''' </summary>
    <Serializable()> _
    Public Class factor_reorder

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "factor_reorder"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Reorder factor levels by sorting along another variable" & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' x names another column of the same data frame. RCode prefixes it with parent.Name and
        ''' "$", so only the bare name is stored.
        ''' </summary>
        Private m_x As String = ""
        Property x As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default is "median", so ".fun=median" is emitted even if the user never touches this
        ''' field.
        ''' </summary>
        Private m_fun As String = "median"
        Property fun As String
            Get
                Return m_fun
            End Get
            Set(ByVal value As String)
                m_fun = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' desc is a Boolean rather than a string, so RCode always writes .desc as either TRUE or
        ''' FALSE.
        ''' </summary>
        Private m_desc As Boolean = False
        Property desc As Boolean
            Get
                Return m_desc
            End Get
            Set(ByVal value As Boolean)
                m_desc = value
                Me.parent.Updated = True
            End Set
        End Property


        Sub New(par As DataSet2)
            Me.parent = par
        End Sub


        ''' <summary>
        ''' Example: parent.Name "df", col "grp", x "val" and the other fields at their defaults
        ''' give "df$grp &lt;- forcats::fct_reorder(df$grp, df$val, .fun=median, .desc=FALSE)".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_reorder(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_reorder(" & parent.Name & "$" & col & ", "
                End If
                ' When x is empty it is skipped, and the call is emitted without an ordering
                ' vector.
                If x <> "" Then s &= parent.Name & "$" & x & ", "
                If fun <> "" Then s &= ".fun=" & fun & ", "
                ' Both branches of this single-line If...Else append a separator, which the trim
                ' below removes.
                If desc = True Then s &= ".desc=TRUE" & ", " Else s &= ".desc=FALSE" & ", "

                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_reorder2 call. It uses two helper columns, x and y, instead
    ''' of one.
    ''' </summary>
    <Serializable()> _
    Public Class factor_reorder2

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "factor_reorder2"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Reorder factor levels by sorting along another variables" & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_x As String = ""
        Property x As String
            Get
                Return m_x
            End Get
            Set(ByVal value As String)
                m_x = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' y, like x, is stored as a bare column name and is qualified with the dataset name only
        ''' in RCode.
        ''' </summary>
        Private m_y As String = ""
        Property y As String
            Get
                Return m_y
            End Get
            Set(ByVal value As String)
                m_y = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Unlike factor_reorder, fun starts empty here. .fun is therefore left out until it is
        ''' set, and R's own default applies.
        ''' </summary>
        Private m_fun As String = ""
        Property fun As String
            Get
                Return m_fun
            End Get
            Set(ByVal value As String)
                m_fun = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' desc starts as True here, which is the opposite of factor_reorder's default.
        ''' </summary>
        Private m_desc As Boolean = True
        Property desc As Boolean
            Get
                Return m_desc
            End Get
            Set(ByVal value As Boolean)
                m_desc = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub

        ''' <summary>
        ''' Example: parent.Name "df", col "grp", x "time", y "val", fun empty and desc True give
        ''' "df$grp &lt;- forcats::fct_reorder2(df$grp, df$time, df$val, .desc=TRUE)".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_reorder2(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_reorder2(" & parent.Name & "$" & col & ", "
                End If
                ' x and y are positional arguments written in this order, so swapping their values
                ' swaps their roles in the R call.
                If x <> "" Then s &= parent.Name & "$" & x & ", "
                If y <> "" Then s &= parent.Name & "$" & y & ", "
                If fun <> "" Then s &= ".fun=" & fun & ", "
                If desc = True Then s &= ".desc=TRUE" & ", " Else s &= ".desc=FALSE" & ", "

                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_rev call. It takes no options beyond the source and
    ''' destination columns.
    ''' </summary>
    <Serializable()> _
    Public Class factor_rev

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "factor_rev"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Reverse order of factor levels" & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub

        ''' <summary>
        ''' Example: parent.Name "df" and col "f" give "df$f &lt;- forcats::fct_rev(df$f)". The trim
        ''' only removes the separator left by the opening fragment.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_rev(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_rev(" & parent.Name & "$" & col & ", "
                End If
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_shift call. The shift amount is held as text.
    ''' </summary>
    <Serializable()> _
    Public Class factor_shift

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "factor_shift"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Shift factor levels to left or right, wrapping around at end" & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default is the string "1" (built with CStr), so that it fits the string-typed option
        ''' pattern. A new step therefore emits n=1 until the field is cleared.
        ''' </summary>
        Private m_n As String = CStr(1)
        Property n As String
            Get
                Return m_n
            End Get
            Set(ByVal value As String)
                m_n = value
                Me.parent.Updated = True
            End Set
        End Property


        Sub New(par As DataSet2)
            Me.parent = par
        End Sub


        ''' <summary>
        ''' Example: parent.Name "df", col "f" and n "-2" give "df$f &lt;- forcats::fct_shift(df$f,
        ''' n=-2)". Setting n to "" leaves the argument out.
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_shift(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_shift(" & parent.Name & "$" & col & ", "
                End If
                If n <> "" Then s &= "n=" & n & ", "

                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step emits a forcats::fct_shuffle call and has no options.
    ''' </summary>
    <Serializable()> _
    Public Class factor_shuffle

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "factor_shuffle"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Randomly permute factor levels" & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub

        ''' <summary>
        ''' The output matches factor_rev apart from the function name, for example "df$f &lt;-
        ''' forcats::fct_shuffle(df$f)".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- forcats::fct_shuffle(" & parent.Name & "$" & col & ", "
                Else
                    s = parent.Name & "$" & colNAme & " <- forcats::fct_shuffle(" & parent.Name & "$" & col & ", "
                End If
                If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                s &= ")" & vbNewLine
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step converts a column with base R's as.character. It is the first of the string steps,
    ''' which use their own icon.
    ''' </summary>
    <Serializable()> _
    Public Class string_

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "string"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                ' The string steps share this icon, which is separate from the categories icon
                ' used by the factor steps.
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Format variable as character." & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub

        ''' <summary>
        ''' The closing parenthesis and newline are written directly because there are no optional
        ''' arguments to trim. For example, "df$id &lt;- as.character(df$id)".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                Dim s As String = ""
                If colNAme = "" Then
                    s = parent.Name & "$" & col & " <- as.character(" & parent.Name & "$" & col & ")" & vbNewLine
                Else
                    s = parent.Name & "$" & colNAme & " <- as.character(" & parent.Name & "$" & col & ")" & vbNewLine
                End If
                Return s
            End Get
        End Property

    End Class
    ''' <summary>
    ''' This step joins values into a new column with dplyr::mutate and stringr::str_c. Unlike the
    ''' factor steps, it reassigns the whole data frame rather than one "$" column.
    ''' </summary>
    <Serializable()> _
    Public Class string_c

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property


        ReadOnly Property Text As String
            Get
                Return "string_c"
            End Get
        End Property


        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property


        Private m_IsEnabled As Boolean = True

        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property


        ReadOnly Property ToolTip As String
            Get
                Return "Join multiple strings into a single string." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' The default is "new_col", so a freshly built step already produces code. Clearing the
        ''' field makes RCode return "".
        ''' </summary>
        Private m_colName As String = "new_col"
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' sep is pasted verbatim after "sep=", so it needs R quotes, for example '-'.
        ''' </summary>
        Private m_sep As String = ""
        Property sep As String
            Get
                Return m_sep
            End Get
            Set(ByVal value As String)
                m_sep = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' c is a ready-made argument list such as "first, last". Inside mutate, bare names like
        ''' these refer to columns of the piped data frame.
        ''' </summary>
        Private m_c As String = ""
        Property c As String
            Get
                Return m_c
            End Get
            Set(ByVal value As String)
                m_c = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub


        ''' <summary>
        ''' Example: parent.Name "df", colNAme "full", c "first, last" and sep "' '" give "df &lt;-
        ''' df %&gt;% dplyr::mutate(full=stringr::str_c(first, last, sep=' '))".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then
                    Dim s As String = ""
                    ' The %>% pipe must be available in the R session where this line runs.
                    s = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    s = s & colNAme & "=stringr::str_c("
                    If c <> "" Then s &= c & ", "
                    If sep <> "" Then s &= "sep=" & sep & ", "

                    If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                    ' The two closing parentheses close str_c and then mutate.
                    s &= "))" & vbNewLine

                    Return s
                Else
                    ' An empty destination name gives an empty string, so this step adds no R
                    ' code.
                    Return ""
                End If
            End Get
        End Property


    End Class
    ''' <summary>
    ''' This step emits dplyr::mutate with stringr::str_count into a named column. It follows the
    ''' same whole-data-frame assignment as string_c.
    ''' </summary>
    <Serializable()> _
    Public Class string_count

        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property

        ReadOnly Property Text As String
            Get
                Return "string_count"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property

        ReadOnly Property ToolTip As String
            Get
                Return "Count the number of matches in a string." & vbNewLine & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Property col As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                Me.parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default is empty, so RCode returns "" until a destination column is named.
        ''' </summary>
        Private m_colName As String = ""
        Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(ByVal value As String)
                m_colName = value
                Me.parent.Updated = True
            End Set
        End Property

        Private m_pattern As String = ""
        Property pattern As String
            Get
                Return m_pattern
            End Get
            Set(ByVal value As String)
                m_pattern = value
                Me.parent.Updated = True
            End Set
        End Property

        Sub New(par As DataSet2)
            Me.parent = par
        End Sub

        ''' <summary>
        ''' Example: parent.Name "df", colNAme "n_a", col "name" and pattern "'a'" give "df &lt;- df
        ''' %&gt;% dplyr::mutate(n_a=stringr::str_count(name, pattern='a'))".
        ''' </summary>
        ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then
                    Dim s As String = ""
                    s = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    s = s & colNAme & "=stringr::str_count("
                    ' col is passed bare, with no parent.Name prefix, because mutate resolves the
                    ' name against the piped data frame.
                    If col <> "" Then s &= col & ", "
                    ' pattern is inserted verbatim, so a regular expression has to be written as a
                    ' quoted R string.
                    If pattern <> "" Then s &= "pattern=" & pattern & ", "

                    If s.EndsWith(", ") Then s = s.Substring(0, s.Length - 2)
                    ' As in string_c, one parenthesis closes str_count and the next closes mutate.
                    ' The trim before them removes only the final separator.
                    s &= "))" & vbNewLine

                    Return s
                Else
                    Return ""
                End If
            End Get
        End Property
    End Class
    <Serializable()> _
    Partial Public Class string_detect

        ''' <summary>
        ''' This reference is filled in by the constructor and is dereferenced by the IsEnabled
        ''' setter.
        ''' </summary>
        Public parent As DataSet2
        Private m_Info As New DataSetInfo

        Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                m_Info = value
            End Set
        End Property


        ReadOnly Property Text As String
            Get
                Return "string_detect"
            End Get
        End Property

        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True

        Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                Me.parent.Updated = True
            End Set
        End Property


        Private m_col As String = ""

        ''' <summary>
        ''' The destination starts as "new_col", as in string_c, while the source column and pattern
        ''' start empty.
        ''' </summary>
        Private m_colName As String = "new_col"

        Private m_pattern As String = ""


        ''' <summary>
        ''' The constructor stores the owning dataset, which must be present before IsEnabled is
        ''' set.
        ''' </summary>
        Sub New(par As DataSet2)
            Me.parent = par
        End Sub
    End Class
End Class
