' Generates one line of R code per data-manipulation step. Each nested class models a single dplyr
' verb, or a base head or tail call, applied to a dataset. Every step holds its DataSet2 owner and
' uses parent.Name as both the source and the target of the assignment. Any setting other than
' Info, when assigned, sets parent.Updated to True so the owner can tell the step changed.
' User-entered settings are strings pasted verbatim into the call, so they must already be valid
' R. Most RCode getters append each argument followed by ", ", then cut the last separator before
' the closing parenthesis, which also covers the case where no argument was added.
Partial Public Class DataProcClass


    Partial Public Class data_rename
        ''' <summary>
        ''' RCode does not consult this flag. Assigning it always marks the owner updated, even when
        ''' the stored value does not change.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                ' parent must be assigned before any setter runs, since every setter dereferences
                ' it to raise the owner's Updated flag.
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Puts the fixed one-line description first and Info's own tooltip text on the line below
        ''' it.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Rename dataset variables" & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Only replacing the whole list passes through this setter and flags the owner. Adding,
        ''' removing or editing items in the returned list leaves parent.Updated untouched.
        ''' </summary>
        Public Property cols As List(Of CheckedColumn)
            Get
                Return m_cols
            End Get
            Set(value As List(Of CheckedColumn))
                m_cols = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' With parent Name "ds" and one column whose Fun is "weight" and Name is "wt", the result
        ''' is "ds &lt;- dplyr::rename(ds, weight=wt)" plus a newline. Because rename takes new =
        ''' old pairs, Fun supplies the new name and Name the existing column.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::rename(" & parent.Name & ", "
                If cols.Count > 0 Then
                    For i = 0 To cols.Count - 1
                        ' A pair is written only when both Fun and Name are non-empty, so
                        ' half-filled rows are skipped without any message.
                        If cols(i).Fun <> "" And cols(i).Name <> "" Then
                            tstr &= cols(i).Fun & "=" & cols(i).Name & ", "
                        End If
                    Next

                End If

                ' Removes the separator left by the last argument. When no pair qualified, the
                ' separator trimmed is the one after the dataset name, so "ds <- dplyr::rename(ds,
                ' " becomes "ds <- dplyr::rename(ds)".
                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Sorts rows with dplyr::arrange, using only the checked entries of cols, ordered by ArrangeID
    ''' and each optionally descending.
    ''' </summary>
    <Serializable()> Public Class data_arrange
        ''' <summary>
        ''' Owning dataset. RCode reads its Name, and the IsEnabled and cols setters set its Updated
        ''' flag, so it must arrive through the constructor before either is used.
        ''' </summary>
        Public parent As DataSet2
        ''' <summary>
        ''' Created per instance so Info and ToolTip work before anything is assigned. Replacing it
        ''' through Info does not flag the parent.
        ''' </summary>
        Private m_Info As New DataSetInfo
        ''' <summary>
        ''' The only constructor, so every step is tied to its owner at creation.
        ''' </summary>
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        ''' <summary>
        ''' Fixed identifier equal to the class name.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "data_arrange"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' WPF pack path to an image embedded in the Norvetix assembly.
                Return "/Norvetix;component/Images/data/data_arrange.png"
            End Get
        End Property
        ''' <summary>
        ''' New steps start enabled.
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Arrange rows by variables." & vbCrLf & Info.ToolTip
            End Get
        End Property
        Private m_cols As New List(Of CheckedColumn)
        Public Property cols As List(Of CheckedColumn)
            Get
                Return m_cols
            End Get
            Set(value As List(Of CheckedColumn))
                m_cols = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Example: column "a" (ArrangeID 1, ascending) and column "b" (ArrangeID 0, descending),
        ''' both checked, on dataset "ds" give "ds &lt;- dplyr::arrange(ds, dplyr::desc(b), a)".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::arrange(" & parent.Name & ", "
                If cols.Count > 0 Then
                    ' Columns are emitted in ascending ArrangeID order, so ArrangeID sets sort
                    ' priority and the smallest ID (the panel numbers ticked columns from 0)
                    ' becomes the primary key.
                    Dim sortedCols = From x In cols Order By x.ArrangeID
                    ' sortedCols is a deferred LINQ query, so Count and each indexed access
                    ' enumerate the ordering again over cols. Order By is stable, so columns with
                    ' equal ArrangeID keep their list order.
                    For i = 0 To sortedCols.Count - 1
                        ' Unchecked columns stay in the list but are left out of the sort.
                        If sortedCols(i).Checked Then
                            ' desc() reverses the order for that one column only. ArrangeID 0
                            ' "year" descending and ArrangeID 1 "name" ascending give
                            ' "dplyr::desc(year), name".
                            If sortedCols(i).Desc Then
                                tstr &= "dplyr::desc(" & sortedCols(i).Name & "), "
                            Else
                                tstr &= sortedCols(i).Name & ", "
                            End If

                        End If
                    Next
                End If


                ' If no column is checked, this strips the separator after the dataset name and
                ' gives "ds <- dplyr::arrange(ds)", which leaves the row order as it was.
                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Keeps unique rows via dplyr::distinct. Uniqueness is judged on the listed columns, or on all
    ''' columns when the list is empty.
    ''' </summary>
    <Serializable()> Public Class data_distinct
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_distinct"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_distinct.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Select distinct rows." & vbCrLf & Info.ToolTip
            End Get
        End Property
        Private m_cols As New List(Of CheckedColumn)
        Public Property cols As List(Of CheckedColumn)
            Get
                Return m_cols
            End Get
            Set(value As List(Of CheckedColumn))
                m_cols = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to False, so distinct returns only the listed columns. True also keeps every
        ''' other column, taken from the first row of each distinct combination.
        ''' </summary>
        Private m_keep_all As Boolean = False
        Public Property keep_all As Boolean
            Get
                Return m_keep_all
            End Get
            Set(value As Boolean)
                m_keep_all = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Unlike arrange, every entry of cols is written whether or not its Checked flag is set.
        ''' With columns "a" and "b" and keep_all False, the line is "ds &lt;- dplyr::distinct(ds,
        ''' a, b, .keep_all=FALSE)".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::distinct(" & parent.Name & ", "
                If cols.Count > 0 Then
                    For i = 0 To cols.Count - 1
                        tstr &= cols(i).Name & ", "
                    Next
                End If

                ' .keep_all is always written, so the trim below always removes the comma after
                ' it, never the one after the dataset name.
                If keep_all Then
                    tstr &= ".keep_all=TRUE, "
                Else
                    tstr &= ".keep_all=FALSE, "
                End If

                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Draws a fixed number of rows at random with dplyr::sample_n.
    ''' </summary>
    <Serializable()> Public Class data_sample_n
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_sample_n"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_sample.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Sample n rows from a table." & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Defaults to empty, in which case no size argument is written. Any text goes into the
        ''' call unchanged, e.g. "10" or an R expression such as "nrow(ds) %/% 2".
        ''' </summary>
        Private m_size As String = ""
        Public Property size As String
            Get
                Return m_size
            End Get
            Set(value As String)
                m_size = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' False samples without replacement, so in R the size may not exceed the row count. True
        ''' allows the same row to be drawn more than once.
        ''' </summary>
        Private m_replace As Boolean = False
        Public Property replace As Boolean
            Get
                Return m_replace
            End Get
            Set(value As Boolean)
                m_replace = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Optional column name or R expression giving sampling weights. Left empty, no weight
        ''' argument is emitted.
        ''' </summary>
        Private m_weight As String = ""
        Public Property weight As String
            Get
                Return m_weight
            End Get
            Set(value As String)
                m_weight = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' replace is always present, so the argument list is never empty. Example: size "10",
        ''' replace False and weight "w" on "ds" give "ds &lt;- dplyr::sample_n(ds, size=10,
        ''' replace=FALSE, weight=w)".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::sample_n(" & parent.Name & ", "

                ' An empty size is left out rather than written as a bare "size=".
                If size <> "" Then
                    tstr &= "size=" & size & ", "
                End If

                If replace Then
                    tstr &= "replace=TRUE, "
                Else
                    tstr &= "replace=FALSE, "
                End If

                If weight <> "" Then
                    tstr &= "weight=" & weight & ", "
                End If


                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Handles arguments the same way as data_sample_n, but size is a fraction of the rows and the
    ''' call is dplyr::sample_frac.
    ''' </summary>
    <Serializable()> Public Class data_sample_frac
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_sample_frac"
            End Get
        End Property
        ''' <summary>
        ''' Shares its icon with data_sample_n.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_sample.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Sample rows fraction from a table." & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Defaults to "1", the whole table. With replace False, that returns every row in shuffled
        ''' order, while "0.25" would keep a quarter of the rows.
        ''' </summary>
        Private m_size As String = "1"
        Public Property size As String
            Get
                Return m_size
            End Get
            Set(value As String)
                m_size = value
                parent.Updated = True
            End Set
        End Property
        Private m_replace As Boolean = False
        Public Property replace As Boolean
            Get
                Return m_replace
            End Get
            Set(value As Boolean)
                m_replace = value
                parent.Updated = True
            End Set
        End Property
        Private m_weight As String = ""
        Public Property weight As String
            Get
                Return m_weight
            End Get
            Set(value As String)
                m_weight = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' With size "0.5" and the other defaults, the result is "ds &lt;- dplyr::sample_frac(ds,
        ''' size=0.5, replace=FALSE)".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::sample_frac(" & parent.Name & ", "

                If size <> "" Then
                    tstr &= "size=" & size & ", "
                End If

                If replace Then
                    tstr &= "replace=TRUE, "
                Else
                    tstr &= "replace=FALSE, "
                End If

                If weight <> "" Then
                    tstr &= "weight=" & weight & ", "
                End If


                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Keeps rows by position using dplyr::slice with a free-text index expression.
    ''' </summary>
    <Serializable()> Public Class data_slice
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_slice"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_slice.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Select rows by position." & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Pasted verbatim as slice's index argument, and R counts rows from 1. For example, "1:5"
        ''' keeps rows one to five and "-1" drops the first row.
        ''' </summary>
        Private m_slice As String = ""
        Public Property slice As String
            Get
                Return m_slice
            End Get
            Set(value As String)
                m_slice = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' With slice "1:5" on "ds", the result is "ds &lt;- dplyr::slice(ds, 1:5)". An empty slice
        ''' becomes "ds &lt;- dplyr::slice(ds)" after the trim.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::slice(" & parent.Name & ", "

                If slice <> "" Then
                    tstr &= slice & ", "
                End If


                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Keeps the n rows with the largest values of wt using dplyr::top_n. A negative n gives the
    ''' smallest values instead.
    ''' </summary>
    <Serializable()> Public Class data_top_n
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_top_n"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_top_n.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Select top (or bottom) n rows (by value)." & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Defaults to "20", and a negative value such as "-5" selects the bottom five. top_n keeps
        ''' ties, so more than n rows can come back.
        ''' </summary>
        Private m_n As String = "20"
        Public Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Column used for ranking. When it is empty, no wt argument is written and top_n ranks by
        ''' the last column of the table.
        ''' </summary>
        Private m_wt As String = ""
        Public Property wt As String
            Get
                Return m_wt
            End Get
            Set(value As String)
                m_wt = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' With n "20" and wt "score" on "ds", the result is "ds &lt;- dplyr::top_n(ds, n=20,
        ''' wt=score)".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::top_n(" & parent.Name & ", "

                If n <> "" Then
                    tstr &= "n=" & n & ", "
                End If


                If wt <> "" Then
                    tstr &= "wt=" & wt & ", "
                End If


                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Keeps the first rows with base R head, written without a namespace prefix.
    ''' </summary>
    <Serializable()> Public Class data_head
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_head"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_head.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Select the first n rows of an dataset." & vbCrLf & Info.ToolTip
            End Get
        End Property
        Private m_n As String = "12"
        Public Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                ' The comma is added together with n below, so this getter needs no
                ' trailing-separator trim.
                tstr = parent.Name & " <- head(" & parent.Name

                ' n is the second positional argument of head. The default "12" keeps the first 12
                ' rows, and a negative value such as "-2" keeps all but the last two.
                ' An empty n leaves R's default of 6 rows.
                If n <> "" Then tstr &= ", " & n
                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Keeps the last rows with base R tail, built the same way as data_head.
    ''' </summary>
    <Serializable()> Public Class data_tail
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_tail"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_tail.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Select the last n rows of an dataset." & vbCrLf & Info.ToolTip
            End Get
        End Property
        Private m_n As String = "12"
        Public Property n As String
            Get
                Return m_n
            End Get
            Set(value As String)
                m_n = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                ' As in data_head, the separator and n are appended together, so nothing is
                ' trimmed.
                tstr = parent.Name & " <- tail(" & parent.Name

                ' n is the second positional argument of tail. The default "12" keeps the last 12
                ' rows, and a negative value such as "-2" keeps all but the first two.
                ' An empty n leaves R's default of 6 rows.
                If n <> "" Then tstr &= ", " & n
                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Keeps rows that match a free-text condition through dplyr::filter.
    ''' </summary>
    <Serializable()> Public Class data_filter
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_filter"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_filter_NA.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Return rows with matching conditions" & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Pasted verbatim, so it must be valid R. Comma-separated conditions such as "age &gt; 30,
        ''' sex == 'F'" must all hold, while "age &gt; 30 | sex == 'F'" keeps rows meeting either
        ''' one.
        ''' </summary>
        Private m_conds As String = ""
        Public Property conds As String
            Get
                Return m_conds
            End Get
            Set(value As String)
                m_conds = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Unlike the sibling steps, the newline goes before the closing parenthesis and the result
        ''' ends with ")" rather than a newline. For example, conds "x &gt; 1" on "ds" gives "ds
        ''' &lt;- dplyr::filter(ds, x &gt; 1" then a newline then ")". Text appended after this
        ''' result continues on the same line as that parenthesis.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::filter(" & parent.Name & ", "

                If conds <> "" Then
                    tstr &= conds & vbNewLine
                End If

                tstr &= ")"

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Groups the dataset by every column in cols with dplyr::group_by. Later verbs such as
    ''' summarize then work per group until an ungroup call removes the grouping.
    ''' </summary>
    <Serializable()> Public Class data_group_by
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_group_by"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_group.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Group by one or more variables" & vbCrLf & Info.ToolTip
            End Get
        End Property
        Private m_cols As New List(Of CheckedColumn)
        Public Property cols As List(Of CheckedColumn)
            Get
                Return m_cols
            End Get
            Set(value As List(Of CheckedColumn))
                m_cols = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' As in distinct, Checked is not consulted. Columns "a" and "b" give "ds &lt;-
        ''' dplyr::group_by(ds, a, b)", and an empty list gives "ds &lt;- dplyr::group_by(ds)".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get

                Dim tstr As String = ""

                tstr = parent.Name & " <- dplyr::group_by(" & parent.Name & ", "
                If cols.Count > 0 Then
                    For i = 0 To cols.Count - 1
                        tstr &= cols(i).Name & ", "
                    Next

                End If

                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Has no settings besides IsEnabled and removes any grouping from the dataset with
    ''' dplyr::ungroup.
    ''' </summary>
    <Serializable()> Public Class data_ungroup
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_ungroup"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_ungroup.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Ungroup selected dataset" & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Built in one expression because there are no optional arguments and so no separator to
        ''' trim.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim tstr As String
                tstr = parent.Name & " <- dplyr::ungroup(" & parent.Name & ")" & vbNewLine
                Return tstr
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Collapses the dataset, or each of its groups, to one row with dplyr::summarize. The row
    ''' comes either from a column plus an aggregate function or from a free-text expression.
    ''' </summary>
    <Serializable()> Public Class data_summarize
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_summarize"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_summarize.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Summarize by one or more variables" & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Column fed to AggregateFunction. It is not read when CustomSum is set.
        ''' </summary>
        Private m_Column As String = ""
        Public Property Column As String
            Get
                Return m_Column
            End Get
            Set(value As String)
                m_Column = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Name of the result column, defaulting to "new_column". When it is set to empty, the
        ''' summarized column's own name is reused.
        ''' </summary>
        Private m_ColumnName As String = "new_column"
        Public Property ColumnName As String
            Get
                Return m_ColumnName
            End Get
            Set(value As String)
                m_ColumnName = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Name of an R function, written as AggregateFunction(Column). It defaults to mean.
        ''' </summary>
        Private m_AggregateFunction As String = "mean"
        Public Property AggregateFunction As String
            Get
                Return m_AggregateFunction
            End Get
            Set(value As String)
                m_AggregateFunction = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' When non-empty, it overrides Column, ColumnName and AggregateFunction and is pasted
        ''' verbatim, e.g. "n = n(), avg = mean(x)".
        ''' </summary>
        Private m_CustomSum As String = ""
        Public Property CustomSum As String
            Get
                Return m_CustomSum
            End Get
            Set(value As String)
                m_CustomSum = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' With the defaults and Column "wt" on "ds", the result is "ds &lt;- dplyr::summarize(ds,
        ''' new_column=mean(wt))". An empty ColumnName gives "wt=mean(wt)" instead.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim tstr As String

                tstr = ""
                tstr = parent.Name & " <- dplyr::summarize(" & parent.Name & ", "
                If CustomSum = "" Then
                    If ColumnName <> "" Then
                        tstr &= ColumnName & "=" & AggregateFunction & "(" & Column & "), "
                    Else
                        tstr &= Column & "=" & AggregateFunction & "(" & Column & "), "
                    End If
                Else
                    tstr &= CustomSum & ", "
                End If

                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If
                tstr &= ")" & vbNewLine

                Return tstr
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Applies one or more functions to each selected column with dplyr::summarize_at.
    ''' </summary>
    <Serializable()> Public Class data_summarize_at
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_summarize_at"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_summarize_each.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Summarise multiple columns" & vbCrLf & Info.ToolTip
            End Get
        End Property
        Private m_cols As New List(Of CheckedColumn)
        Public Property cols As List(Of CheckedColumn)
            Get
                Return m_cols
            End Get
            Set(value As List(Of CheckedColumn))
                m_cols = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Contents of the list() wrapper, e.g. "mean", or "mean, sd" for two functions per column.
        ''' It defaults to mean.
        ''' </summary>
        Private m_funs As String = "mean"
        Public Property funs As String
            Get
                Return m_funs
            End Get
            Set(value As String)
                m_funs = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Extra arguments passed on to each function in funs. The default "na.rm=FALSE" keeps
        ''' missing values, so mean returns NA for any column that contains one.
        ''' </summary>
        Private m_args As String = "na.rm=FALSE"
        Public Property args As String
            Get
                Return m_args
            End Get
            Set(value As String)
                m_args = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Builds one summarize_at call. With columns a and b, funs "mean" and args "na.rm=TRUE"
        ''' the result is "ds &lt;- dplyr::summarize_at(ds, vars(a, b), list(mean), na.rm=TRUE)".
        ''' funs() is not written: dplyr deprecates it.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim tstr As String

                tstr = ""
                tstr = parent.Name & " <- dplyr::summarize_at(" & parent.Name & ", "
                If cols.Count > 0 Then
                    ' vars(...) gets its own trim so that the column separator and the outer
                    ' argument separator stay distinct. With no columns, the whole vars() argument
                    ' is left out.
                    tstr &= "vars("
                    For i = 0 To cols.Count - 1
                        tstr &= cols(i).Name & ", "
                    Next

                    If tstr.EndsWith(", ") Then
                        tstr = tstr.Substring(0, tstr.Length - 2)
                    End If
                    tstr &= "), "
                End If


                ' An empty funs is omitted entirely rather than written as an empty list().
                If funs <> "" Then
                    tstr &= "list(" & funs & "), "

                End If

                If args <> "" Then
                    tstr &= args & ", "
                End If

                ' Removes the separator after whichever of vars, list or args was written last.
                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If
                tstr &= ")" & vbNewLine

                Return tstr
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Adds or changes columns through dplyr::mutate from a free-text script and keeps all existing
    ''' columns.
    ''' </summary>
    <Serializable()> Public Class data_mutate
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_mutate"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_mutate.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Add new variables" & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Pasted verbatim as mutate's arguments, e.g. "bmi = weight / height^2". Several
        ''' assignments are separated by commas inside the script itself.
        ''' </summary>
        Private m_script As String = ""
        Public Property script As String
            Get
                Return m_script
            End Get
            Set(value As String)
                m_script = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Script "z = x + y" on "ds" gives "ds &lt;- dplyr::mutate(ds, z = x + y)". An empty
        ''' script gives "ds &lt;- dplyr::mutate(ds)", which returns the dataset unchanged.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim tstr As String
                tstr = ""
                tstr = parent.Name & " <- dplyr::mutate(" & parent.Name & ", "
                If script <> "" Then
                    tstr &= script & ", "
                End If

                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Has the same code shape as data_mutate, but dplyr::transmute keeps only the columns the
    ''' script creates or names and drops the rest.
    ''' </summary>
    <Serializable()> Public Class data_transmute
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Public Sub New(par As DataSet2)
            parent = par
        End Sub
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
                Return "data_transmute"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_transmute.png"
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
        Public ReadOnly Property ToolTip As String
            Get
                Return "Add new variables and drop existing" & vbCrLf & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Pasted verbatim as transmute's arguments. A bare column name such as "id" keeps that
        ''' column alongside the new ones.
        ''' </summary>
        Private m_script As String = ""
        Public Property script As String
            Get
                Return m_script
            End Get
            Set(value As String)
                m_script = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Script "id, total = a + b" on "ds" gives "ds &lt;- dplyr::transmute(ds, id, total = a +
        ''' b)", leaving only id and total.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim tstr As String
                tstr = ""
                tstr = parent.Name & " <- dplyr::transmute(" & parent.Name & ", "
                If script <> "" Then
                    tstr &= script & ", "
                End If

                If tstr.EndsWith(", ") Then
                    tstr = tstr.Substring(0, tstr.Length - 2)
                End If

                tstr &= ")" & vbNewLine

                Return tstr
            End Get
        End Property
    End Class
    <Serializable()> Partial Public Class data_join
        ''' <summary>
        ''' Owning dataset for the join step, typed like the parent field of the other steps.
        ''' </summary>
        Public parent As DataSet2

    End Class

End Class
