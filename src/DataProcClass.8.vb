' Defines the string-handling steps of a data set. Each step turns settings a user has entered
' into one line of R code, and that line reassigns the parent data frame through a dplyr::mutate
' call to one stringr function. Each step keeps a parent DataSet2, whose Name is both the source
' and the target of the assignment. Each setter except Info's raises that parent's Updated flag.
' The RCode getter reads the settings at the moment it is called. It returns an empty string while
' colNAme is blank. Otherwise it appends each nonempty argument with a trailing ", ", strips the
' last separator and closes both calls.
Imports Microsoft.Win32

Partial Public Class DataProcClass


    Partial Public Class string_detect

        ''' <summary>
        ''' The fixed description comes first, then a CRLF, then whatever Info.ToolTip supplies, so
        ''' the tooltip always spans at least two lines.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Detect the presence or absence of a pattern in a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Holds R source text for the input column. It is inserted without quotes as the first
        ''' positional argument of str_detect, so it must be a valid R expression or column name.
        ''' </summary>
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Name of the column that mutate creates or overwrites. Leaving it blank switches off code
        ''' generation for this step.
        ''' </summary>
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Pasted into the R code exactly as stored, so a literal pattern must carry its own R
        ''' quotes. Stored as a, it reaches R as the bare name a rather than the text "a".
        ''' </summary>
        Public Property pattern As String
            Get
                Return m_pattern
            End Get
            Set(value As String)
                m_pattern = value
                parent.Updated = True
            End Set
        End Property


        ''' <summary>
        ''' The R line is rebuilt on every read from the current settings, so a change to any
        ''' property shows up the next time RCode is read, with no separate refresh call.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    ' The frame named by parent.Name is both read and reassigned, so running the
                    ' line changes that object in the R session rather than making a copy.
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_detect("

                    ' An empty col is skipped rather than emitted, which leaves str_detect with no
                    ' string argument in the generated call.
                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    If pattern <> "" Then
                        str = str & "pattern=" & pattern & ", "
                    End If

                    ' Each optional argument adds a trailing ", ", so the last one has to be cut
                    ' off. With col and pattern both empty the text ends in "(" and nothing is
                    ' removed.
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    ' The first parenthesis closes str_detect and the second closes mutate. For
                    ' Name "df", colNAme "has_a", col "x" and pattern "a" stored with its quotes,
                    ' the result is df <- df %>% dplyr::mutate(has_a=stringr::str_detect(x,
                    ' pattern="a")) followed by a line break.
                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Holds a column, a pattern and an output name, and emits a str_extract mutate line. In R,
    ''' each row receives the first match, or NA where nothing matches.
    ''' </summary>
    <Serializable()> Public Class string_extract

        ''' <summary>
        ''' The parent has to be supplied here because every setter below except Info's writes
        ''' parent.Updated, and with Nothing as parent that write throws a NullReferenceException.
        ''' </summary>
        Sub New(par As DataSet2)
            parent = par
        End Sub
        'Parent
        Public parent As DataSet2
        'TReeview
        Private m_Info As New DataSetInfo
        ''' <summary>
        ''' Unlike the other setters, this one leaves parent.Updated untouched, so replacing Info is
        ''' not recorded as a change to the data set.
        ''' </summary>
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_extract"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' A WPF pack-style path to an image resource in the Norvetix assembly. All the
                ' string steps share this icon.
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        ''' <summary>
        ''' Steps start enabled. RCode does not consult this flag, so a disabled step still returns
        ''' its line when RCode is read.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Extract matching patterns from a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Defaults to "new_col", so RCode returns a line from the start, even before col or
        ''' pattern has been set.
        ''' </summary>
        Private m_colName As String = "new_col"
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Like the other argument fields, this is emitted verbatim, so a quoted R string or an R
        ''' variable name must be stored here.
        ''' </summary>
        Private m_pattern As String = ""
        Public Property pattern As String
            Get
                Return m_pattern
            End Get
            Set(value As String)
                m_pattern = value
                parent.Updated = True
            End Set
        End Property

        'RCode
        Public ReadOnly Property RCode As String
            Get
                ' With only the defaults, for a data set named df, this produces df <- df %>%
                ' dplyr::mutate(new_col=stringr::str_extract()), because colNAme is already
                ' non-empty.
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_extract("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    If pattern <> "" Then
                        str = str & "pattern=" & pattern & ", "
                    End If

                    ' For col "x" and an empty pattern, the text ends in "str_extract(x, " and is
                    ' cut back to "str_extract(x" before the two closing parentheses are added.
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Takes no pattern. It emits str_length on a single column, so col is the only argument RCode
    ''' can add.
    ''' </summary>
    <Serializable()> Public Class string_length
        Public parent As DataSet2

        ''' <summary>
        ''' Same constructor rule as the other steps: the setters rely on parent being set.
        ''' </summary>
        Sub New(par As DataSet2)
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_length"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        ''' <summary>
        ''' Toggling the flag marks the parent as updated even though RCode ignores it.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "The length of a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The "new_col" default means this step yields code as soon as it is created.
        ''' </summary>
        Private m_colName As String = "new_col"
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' For Name "df", col "name" and the default colNAme, the line is df &lt;- df %&gt;%
        ''' dplyr::mutate(new_col=stringr::str_length(name)).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_length("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    ' Only col can leave a separator here. With col empty the call closes as
                    ' str_length().
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Locates a pattern in each row and stores one end of the first match. Unlike the other steps,
    ''' it wraps mutate in rowwise and ungroup.
    ''' </summary>
    <Serializable()> Public Class string_locate
        Public parent As DataSet2

        Sub New(par As DataSet2)
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_locate"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Locate the position of patterns in a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = "new_col"
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        Private m_pattern As String = ""
        Public Property pattern As String
            Get
                Return m_pattern
            End Get
            Set(value As String)
                m_pattern = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Stored as text, so the integer default becomes "1", which picks the start position of
        ''' the match. It is pasted between [[ and ]] without any check that it is 1 or 2.
        ''' </summary>
        Private m_mode As String = 1
        Public Property mode As String
            Get
                Return m_mode
            End Get
            Set(value As String)
                m_mode = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Returns an empty string when colNAme is blank. Otherwise it returns a single line that
        ''' ends with the ungroup call and a CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    ' str_locate returns a matrix with a start and an end column. rowwise() makes
                    ' each row's call return a one-row matrix that [[mode]] can reduce to one
                    ' number per row. The result is ungrouped again, so later steps see no
                    ' row-wise grouping.
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::rowwise() %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_locate("

                    ' An empty col is omitted, so str_locate would receive only the pattern
                    ' argument.
                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    If pattern <> "" Then
                        str = str & "pattern=" & pattern & ", "
                    End If

                    ' The separator is trimmed before the index is appended, so ", " can never end
                    ' up directly in front of ")[[".
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    ' The first parenthesis closes str_locate before indexing, and the last closes
                    ' mutate. For example, Name "df", colNAme "pos", col "x", pattern "a" stored
                    ' with its quotes and mode "2" give df <- df %>% dplyr::rowwise() %>%
                    ' dplyr::mutate(pos=stringr::str_locate(x, pattern="a")[[2]]) %>%
                    ' dplyr::ungroup(), where pos is the end position of the first match.
                    str = str & ")[[" & mode & "]]) %>% dplyr::ungroup()" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Emits str_pad with optional width, side and pad arguments. Side and pad have quoted
    ''' defaults, so they are always emitted unless cleared.
    ''' </summary>
    <Serializable()> Public Class string_pad
        Public parent As DataSet2


        Sub New(par As DataSet2)
            ' Every setter writes parent.Updated, so the parent must exist before any property is
            ' set.
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_pad"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Pad a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Empty by default, so this step produces no code until an output name is entered.
        ''' </summary>
        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Has no default. While it is empty, the width argument is left out of the call.
        ''' </summary>
        Private m_width As String = ""
        Public Property width As String
            Get
                Return m_width
            End Get
            Set(value As String)
                m_width = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The stored text includes the R quotes, so the argument comes out as side="left". A value
        ''' entered without quotes would reach R as a bare name.
        ''' </summary>
        Private m_side As String = """left"""
        Public Property side As String
            Get
                Return m_side
            End Get
            Set(value As String)
                m_side = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default is a single space inside R quotes, emitted as pad=" ".
        ''' </summary>
        Private m_pad As String = """ """
        Public Property pad As String
            Get
                Return m_pad
            End Get
            Set(value As String)
                m_pad = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Arguments are written by name after the column, so their order in the output does not
        ''' affect the R call.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_pad("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    ' Width is pasted verbatim, so "5" becomes the R number 5 and "w" would refer
                    ' to an R object named w.
                    If width <> "" Then
                        str = str & "width=" & width & ", "
                    End If

                    If side <> "" Then
                        str = str & "side=" & side & ", "
                    End If

                    If pad <> "" Then
                        str = str & "pad=" & pad & ", "
                    End If

                    ' For Name "df", colNAme "id2", col "id", width "5" and the default side and
                    ' pad, the result is df <- df %>% dplyr::mutate(id2=stringr::str_pad(id,
                    ' width=5, side="left", pad=" ")).
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Emits str_replace_na, which in R turns missing values into the replacement text. Output goes
    ''' to colNAme, which starts empty.
    ''' </summary>
    <Serializable()> Public Class string_replace_na
        Public parent As DataSet2


        Sub New(par As DataSet2)
            ' Stores the owning data set. Its Name appears on both sides of the generated
            ' assignment.
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_replace_na"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Turn NA into 'NA'" & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default is "NA" with its R quotes, so missing values become the two-character string
        ''' NA rather than staying missing.
        ''' </summary>
        Private m_replacement As String = """NA"""
        Public Property replacement As String
            Get
                Return m_replacement
            End Get
            Set(value As String)
                m_replacement = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_replace_na("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    If replacement <> "" Then
                        ' Written as "replacement =" with no space after the equals sign, for
                        ' example replacement ="NA". R parses this the same as the spaced form.
                        str = str & "replacement =" & replacement & ", "
                    End If

                    ' For Name "df", colNAme "y", col "x" and the default replacement, the result
                    ' is df <- df %>% dplyr::mutate(y=stringr::str_replace_na(x, replacement
                    ' ="NA")).
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Emits str_replace, which in R swaps the first match of pattern in each value. Pattern,
    ''' replacement and output name all start empty.
    ''' </summary>
    <Serializable()> Public Class string_replace
        Public parent As DataSet2

        Sub New(par As DataSet2)
            ' Setters below depend on this reference for their Updated flag.
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_replace"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Replace matched patterns in a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        Private m_pattern As String = ""
        Public Property pattern As String
            Get
                Return m_pattern
            End Get
            Set(value As String)
                m_pattern = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Empty by default. An empty replacement is left out of the call rather than emitted as an
        ''' empty R string, so an empty replacement text has to be stored with its quotes.
        ''' </summary>
        Private m_replacement As String = ""
        Public Property replacement As String
            Get
                Return m_replacement
            End Get
            Set(value As String)
                m_replacement = value
                parent.Updated = True
            End Set
        End Property


        ''' <summary>
        ''' Returns an empty string while colNAme is empty. Otherwise it returns one mutate line
        ''' ending in CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_replace("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    ' The pattern is emitted as "pattern =" plus the stored text, so the quotes
                    ' must be part of the value.
                    If pattern <> "" Then
                        str = str & "pattern =" & pattern & ", "
                    End If

                    If replacement <> "" Then
                        str = str & "replacement =" & replacement & ", "
                    End If

                    ' For Name "df", colNAme "y", col "x", pattern "a" and replacement "b", both
                    ' stored with quotes, the result is df <- df %>%
                    ' dplyr::mutate(y=stringr::str_replace(x, pattern ="a", replacement ="b")).
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Emits str_sub with start and end positions. With the defaults, the substring covers the
    ''' whole value.
    ''' </summary>
    <Serializable()> Public Class string_sub
        Public parent As DataSet2

        Sub New(par As DataSet2)
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_sub"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Extract and replace substrings from a character vector." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The integer default becomes the text "1", so "start =1" is emitted unless the field is
        ''' cleared.
        ''' </summary>
        Private m_start As String = 1
        Public Property start As String
            Get
                Return m_start
            End Get
            Set(value As String)
                m_start = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default becomes "-1". stringr counts negative positions from the end, so -1 is the
        ''' last character, and together with start 1 the whole string is kept.
        ''' </summary>
        Private m_end As String = -1
        Public Property _end As String
            Get
                Return m_end
            End Get
            Set(value As String)
                m_end = value
                parent.Updated = True
            End Set
        End Property

        Private m_value As String = ""
        Public Property value As String
            Get
                Return m_value
            End Get
            Set(value As String)
                m_value = value
                parent.Updated = True
            End Set
        End Property


        Public ReadOnly Property RCode As String
            Get
                ' Blank colNAme yields an empty string. Otherwise it returns one line whose
                ' arguments follow the col, start, end order.
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_sub("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    ' For col "code", start "2" and end "4", the call reads stringr::str_sub(code,
                    ' start =2, end =4), which keeps characters two through four.
                    If start <> "" Then
                        str = str & "start =" & start & ", "
                    End If

                    If _end <> "" Then
                        str = str & "end =" & _end & ", "
                    End If

                    ' With start and end both cleared and col set, only "code, " is left to trim,
                    ' giving str_sub(code).
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Emits str_to_lower with an optional locale. The output column starts empty, so no code is
    ''' produced until it is named.
    ''' </summary>
    <Serializable()> Public Class string_to_lower
        Public parent As DataSet2

        Sub New(par As DataSet2)
            ' Stores the parent whose Name becomes the R object being reassigned.
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_to_lower"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Convert case of a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Empty by default, so the locale argument is omitted and stringr's own default applies. A
        ''' value must be quoted R text.
        ''' </summary>
        Private m_locale As String = ""
        Public Property locale As String
            Get
                Return m_locale
            End Get
            Set(value As String)
                m_locale = value
                parent.Updated = True
            End Set
        End Property


        ''' <summary>
        ''' Returns an empty string while colNAme is blank, otherwise one mutate line.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_to_lower("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    ' For col "x" and locale "tr" stored with quotes, the call reads
                    ' stringr::str_to_lower(x, locale ="tr").
                    If locale <> "" Then
                        str = str & "locale =" & locale & ", "
                    End If

                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Same shape as the lower-case step, but calls str_to_title, which in R capitalises the first
    ''' letter of each word.
    ''' </summary>
    <Serializable()> Public Class string_to_title
        Public parent As DataSet2

        Sub New(par As DataSet2)
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_to_title"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                ' The description text is the same as the other case-conversion steps; only Text
                ' and the emitted function tell them apart.
                Return "Convert case of a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Omitted from the call while empty. Otherwise it is emitted verbatim after "locale =".
        ''' </summary>
        Private m_locale As String = ""
        Public Property locale As String
            Get
                Return m_locale
            End Get
            Set(value As String)
                m_locale = value
                parent.Updated = True
            End Set
        End Property


        ''' <summary>
        ''' For Name "df", colNAme "t", col "x" and no locale, the result is df &lt;- df %&gt;%
        ''' dplyr::mutate(t=stringr::str_to_title(x)).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_to_title("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    If locale <> "" Then
                        str = str & "locale =" & locale & ", "
                    End If

                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Same shape as the other case steps, emitting str_to_upper.
    ''' </summary>
    <Serializable()> Public Class string_to_upper
        Public parent As DataSet2

        Sub New(par As DataSet2)
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_to_upper"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Convert case of a string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Locale text is inserted as is, so it needs R quotes, as with the other steps.
        ''' </summary>
        Private m_locale As String = ""
        Public Property locale As String
            Get
                Return m_locale
            End Get
            Set(value As String)
                m_locale = value
                parent.Updated = True
            End Set
        End Property


        ''' <summary>
        ''' For Name "df", colNAme "u" and col "x", this yields df &lt;- df %&gt;%
        ''' dplyr::mutate(u=stringr::str_to_upper(x)).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_to_upper("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    If locale <> "" Then
                        str = str & "locale =" & locale & ", "
                    End If

                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Emits str_trim with a side argument, which in R removes whitespace from the chosen end or
    ''' ends.
    ''' </summary>
    <Serializable()> Public Class string_trim
        Public parent As DataSet2

        Sub New(par As DataSet2)
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_trim"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Trim whitespace from start and end of string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default is "both" with its R quotes, so a new step trims both ends and always emits
        ''' the side argument.
        ''' </summary>
        Private m_side As String = """both"""
        Public Property side As String
            Get
                Return m_side
            End Get
            Set(value As String)
                m_side = value
                parent.Updated = True
            End Set
        End Property


        ''' <summary>
        ''' Produces nothing while colNAme is blank. Otherwise it produces one line.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_trim("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    ' For Name "df", colNAme "y", col "x" and the default side, the result is df
                    ' <- df %>% dplyr::mutate(y=stringr::str_trim(x, side ="both")).
                    If side <> "" Then
                        str = str & "side =" & side & ", "
                    End If

                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


    ''' <summary>
    ''' Emits str_trunc, which in R shortens each value to a width and marks the cut with the
    ''' ellipsis text.
    ''' </summary>
    <Serializable()> Public Class string_trunc
        Public parent As DataSet2

        Sub New(par As DataSet2)
            parent = par
        End Sub

        'TReeview
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "string_trunc"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        'Tooltip
        Public ReadOnly Property ToolTip As String
            Get
                Return "Truncate a character string." & vbCrLf & Info.ToolTip
            End Get
        End Property

        Private m_col As String = ""
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        Private m_colName As String = ""
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Empty by default, and left out of the call while empty.
        ''' </summary>
        Private m_width As String = ""
        Public Property width As String
            Get
                Return m_width
            End Get
            Set(value As String)
                m_width = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default is three dots inside R quotes.
        ''' </summary>
        Private m_ellipsis As String = """..."""
        Public Property ellipsis As String
            Get
                Return m_ellipsis
            End Get
            Set(value As String)
                m_ellipsis = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default "right" with quotes cuts the end of the text.
        ''' </summary>
        Private m_side As String = """right"""
        Public Property side As String
            Get
                Return m_side
            End Get
            Set(value As String)
                m_side = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Arguments are emitted as col, width, side, ellipsis, independent of field order. As
        ''' named arguments, R does not depend on that order.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If colNAme <> "" Then

                    Dim str As String = ""
                    str = parent.Name & " <- " & parent.Name & " %>% dplyr::mutate("
                    str = str & colNAme & "=stringr::str_trunc("

                    If col <> "" Then
                        str = str & col & ", "
                    End If

                    If width <> "" Then
                        str = str & "width =" & width & ", "
                    End If

                    If side <> "" Then
                        str = str & "side =" & side & ", "
                    End If

                    ' The emitted name has two spaces before the equals sign, which R ignores.
                    If ellipsis <> "" Then
                        str = str & "ellipsis  =" & ellipsis & ", "
                    End If

                    ' For Name "df", colNAme "s", col "desc" and width "10" with the defaults, the
                    ' result is df <- df %>% dplyr::mutate(s=stringr::str_trunc(desc, width =10,
                    ' side ="right", ellipsis  ="...")).
                    If str.EndsWith(", ") Then
                        str = str.Substring(0, str.Length - 2)
                    End If

                    str = str & "))" & vbCrLf

                    Return str
                Else

                    Return ""

                End If

            End Get
        End Property


    End Class


End Class
