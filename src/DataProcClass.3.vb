' Builds R source text for data-preprocessing steps attached to a DataSet2, with one class per
' kind of step: SQL through sqldf, raw R, tidyr reshaping, missing-value handling and dplyr column
' selection. Each step keeps its settings in private fields behind properties, and every setter
' except Info's sets parent.Updated to True so the owning dataset can tell its generated code is
' stale. Text, Image and ToolTip describe the step for display in an object list, and ToolTip
' appends the step's DataSetInfo text. RCode, where a class has one, turns the current settings
' into R text that in most classes reassigns the variable named by parent.Name. Most string
' settings are pasted into the call verbatim, so they must already be valid R (quoted literals,
' c(...) vectors, list(...) expressions), and parent must be assigned before any setter or RCode
' is used.
Imports System.Windows

Partial Public Class DataProcClass

    Partial Public Class data_sql

        'информация о методе обработки данных
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                ' Replacing Info does not touch parent.Updated, so changing only the description
                ' does not mark the dataset as changed.
                m_Info = Value
            End Set
        End Property

        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                ' Text is a fixed label for the kind of step and does not change with the step's
                ' settings.
                Return "data_sql"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' Pack URI of an embedded image resource, returned as a string for the list item's
                ' icon binding.
                Return "/Norvetix;component/Images/Window/SQL_32.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                ' Setters dereference parent, so assigning any setting while parent is Nothing
                ' throws NullReferenceException.
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' The fixed description comes first, then Info.ToolTip on its own line, so Info
                ' must not be Nothing when the tooltip is shown.
                Return "Data preprocessing using SQL language." & vbNewLine & Info.ToolTip
            End Get
        End Property

        Public Property sql As String
            Get
                Return m_sql
            End Get
            Set(ByVal value As String)
                ' The query is stored exactly as typed; escaping for R happens only when RCode is
                ' read, so the property round-trips the user's text unchanged.
                m_sql = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                ' require loads sqldf on every run of this step, and suppressMessages hides its
                ' load-time messages; if the package is missing, require only warns, and the
                ' failure then shows up at the sqldf call.
                Dim cmd = "suppressMessages(require(sqldf))" & vbNewLine
                If sql <> "" Then
                    ' The query goes between R double quotes with its backslashes and double quotes
                    ' escaped, so sqldf receives it unchanged. An empty query emits only the
                    ' package line and leaves the dataset unchanged.
                    cmd &= parent.Name & " <- sqldf(""" & sql.Replace("\", "\\").Replace("""", "\""") & """)" & vbNewLine
                End If
                ' Example with parent.Name "df" and sql  select * from df where k = "a"  gives: df
                ' <- sqldf("select * from df where k = \"a\"") followed by a newline.
                Return cmd
            End Get
        End Property


    End Class

    <Serializable>
    Public Class data_r
        ''' <summary>
        ''' The owning dataset; the step reads its Name for generated code and sets its Updated
        ''' flag. Only the constructor assigns it.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        ''' <summary>
        ''' Holds the step's description object, created with the instance so ToolTip has something
        ''' to read from the start.
        ''' </summary>
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property

        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_r"
            End Get
        End Property
        ''' <summary>
        ''' The icon here differs from data_sql's only in the file name.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                ' This pack resource path resolves only while the image is built as a resource
                ' into the assembly named Norvetix at this folder path.
                Return "/Norvetix;component/Images/Window/R_32.png"
            End Get
        End Property

        ''' <summary>
        ''' Starts True so a new step is active; field initializers bypass the setter, so creating a
        ''' step does not flag parent.Updated.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Same layout as the other tooltips: a fixed line, then the Info text.
                Return "Data preprocessing using R language." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Starts empty, which makes RCode return an empty string until a script is entered.
        ''' </summary>
        Private m_r As String = ""
        Public Property r As String
            Get
                Return m_r
            End Get
            Set(ByVal value As String)
                ' The script is kept verbatim; nothing here checks or escapes it.
                m_r = value
                parent.Updated = True
            End Set
        End Property


        ''' <summary>
        ''' Unlike the other steps, the text never mentions parent.Name, so any change to the
        ''' dataset has to be written out by the user's script itself.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim cmd = ""
                If r <> "" Then
                    ' The trailing newline keeps the next step's code on its own line; a script
                    ' that already ends in a newline just leaves a blank line, which R ignores.
                    cmd &= r & vbNewLine
                End If
                Return cmd
            End Get
        End Property


        ''' <summary>
        ''' The parent is the only state set here; every other setting keeps its field default.
        ''' </summary>
        Public Sub New(ByVal par As Norvetix.DataProcClass.DataSet2)
            parent = par
        End Sub
    End Class

    <Serializable>
    Public Class data_transpose
        ''' <summary>
        ''' The owning dataset, used for its Name in RCode and its Updated flag in IsEnabled's
        ''' setter.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        ''' <summary>
        ''' Only Info and IsEnabled can be changed on this step; the transpose itself has no
        ''' options.
        ''' </summary>
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property


        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_transpose"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                ' Icons for the reshaping steps come from the data images folder, not from the
                ' Window folder used by the SQL and R steps.
                Return "/Norvetix;component/Images/data/data_transpose.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                ' IsEnabled is the only setter on this class that flags the parent.
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Transpose dataset" & vbNewLine & Info.ToolTip
            End Get
        End Property

        Public ReadOnly Property RCode As String
            Get
                ' With parent.Name "df" this emits df <- t(df) %>% as.data.frame() %>%
                ' tibble::rownames_to_column(). t() returns a matrix, so mixed column types are
                ' coerced to one common type, and the former column names become row names, which
                ' rownames_to_column moves into a column called rowname. The pipe is not
                ' namespace-qualified, so %>% must already be available in the R session.
                Return parent.Name & " <- t(" & parent.Name & ") %>% as.data.frame() %>% tibble::rownames_to_column() " & vbNewLine
            End Get
        End Property


        Public Sub New(ByVal par As DataSet2)
            ' Stores the owning dataset; the transpose code reads its Name every time RCode is
            ' evaluated.
            parent = par
        End Sub

    End Class

    <Serializable>
    Public Class data_gather
        ''' <summary>
        ''' The owning dataset for the gather step, read for Name and flagged through Updated.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_gather"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_gather.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' The first tooltip line describes the operation, not the configured columns.
                Return "Gather columns into key-value pairs." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' The default includes the double quotes, making it the R string literal "key", because
        ''' the value is pasted into the call as source text. Setting it to an empty string drops
        ''' the key argument entirely.
        ''' </summary>
        Private m_key As String = """key"""
        Public Property key() As String
            Get
                Return m_key
            End Get
            Set(ByVal value As String)
                m_key = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Same convention as key: the R literal "value" by default, and an empty string omits the
        ''' argument.
        ''' </summary>
        Private m_value As String = """value"""
        Public Property value() As String
            Get
                Return m_value
            End Get
            Set(ByVal value As String)
                m_value = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The three flags below default to False and are always written out explicitly, so R's own
        ''' defaults never apply to them.
        ''' </summary>
        Private m_na_rm As Boolean = False
        Public Property na_rm() As Boolean
            Get
                Return m_na_rm
            End Get
            Set(ByVal value As Boolean)
                m_na_rm = value
                parent.Updated = True
            End Set
        End Property

        Private m_convert As Boolean = False
        Public Property convert() As Boolean
            Get
                Return m_convert
            End Get
            Set(ByVal value As Boolean)
                m_convert = value
                parent.Updated = True
            End Set
        End Property

        Private m_factor_key As Boolean = False
        Public Property factor_key() As Boolean
            Get
                Return m_factor_key
            End Get
            Set(ByVal value As Boolean)
                m_factor_key = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Each entry is one column-selection expression such as a, -b or a:c, placed in the call
        ''' as given. Only replacing the whole list goes through the setter; adding or removing
        ''' items on the returned list leaves parent.Updated unchanged.
        ''' </summary>
        Private m_Expression As New List(Of String)
        Public Property expression() As List(Of String)
            Get
                Return m_Expression
            End Get
            Set(ByVal value As List(Of String))
                m_Expression = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String
                cmd = ""

                ' The call starts with the dataset as its first argument and a trailing ", " so
                ' each following piece can append its own argument plus separator.
                cmd = parent.Name & " <- tidyr::gather(" & parent.Name & ", "
                If key <> "" Then
                    cmd &= "key=" & key & ", "
                End If
                If value <> "" Then
                    cmd &= "value=" & value & ", "
                End If
                If expression.Count > 0 Then
                    ' Entries are joined with " ," and unquoted; for example ["a", "c"] becomes "a
                    ' ,c, ", which R parses as two positional arguments.
                    cmd &= String.Join(" ,", expression.ToArray) & ", "
                End If
                ' The boolean pieces are appended unconditionally, so at least three arguments
                ' always follow the dataset.
                If na_rm Then
                    cmd &= "na.rm=TRUE, "
                Else
                    cmd &= "na.rm=FALSE, "
                End If
                If convert Then
                    cmd &= "convert=TRUE, "
                Else
                    cmd &= "convert=FALSE, "
                End If
                If factor_key Then
                    cmd &= "factor_key=TRUE, "
                Else
                    cmd &= "factor_key=FALSE, "
                End If
                ' Because the factor_key piece is always last, this trim always fires here. With
                ' defaults and expression ["a","b"], the result is df <- tidyr::gather(df,
                ' key="key", value="value", a ,b, na.rm=FALSE, convert=FALSE, factor_key=FALSE).
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        ''' <summary>
        ''' Only the parent is set; the settings start at their field defaults without flagging
        ''' Updated.
        ''' </summary>
        Public Sub New(ByVal par As DataSet2)
            parent = par
        End Sub

    End Class


    <Serializable>
    Public Class data_spread
        ''' <summary>
        ''' The owning dataset whose variable the spread result overwrites.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_spread"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_spread.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Fixed first line, then the step's Info text.
                Return "Spread a key-value pair across multiple columns." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Unlike gather, key starts empty, so no key argument is emitted until a column expression
        ''' is set.
        ''' </summary>
        Private m_key As String = ""
        Public Property key() As String
            Get
                Return m_key
            End Get
            Set(ByVal value As String)
                m_key = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Also empty by default; each of key and value is emitted only when non-empty.
        ''' </summary>
        Private m_value As String = ""
        Public Property value() As String
            Get
                Return m_value
            End Get
            Set(ByVal value As String)
                m_value = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Default is the bare R constant NA, not a string, so the emitted argument is fill=NA.
        ''' </summary>
        Private m_fill As String = "NA"
        Public Property fill() As String
            Get
                Return m_fill
            End Get
            Set(ByVal value As String)
                m_fill = value
                parent.Updated = True
            End Set
        End Property

        Private m_convert As Boolean = False
        Public Property convert() As Boolean
            Get
                Return m_convert
            End Get
            Set(ByVal value As Boolean)
                m_convert = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Defaults True and, like convert, is always written as TRUE or FALSE.
        ''' </summary>
        Private m_drop As Boolean = True
        Public Property drop() As Boolean
            Get
                Return m_drop
            End Get
            Set(ByVal value As Boolean)
                m_drop = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' The default is the text NULL, so sep=NULL is emitted unless the field is cleared, in
        ''' which case the argument is left out.
        ''' </summary>
        Private m_sep As String = "NULL"
        Public Property sep() As String
            Get
                Return m_sep
            End Get
            Set(ByVal value As String)
                m_sep = value
                parent.Updated = True
            End Set
        End Property


        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String
                cmd = ""

                ' Arguments are appended in a fixed order: key, value, fill, convert, drop, sep.
                cmd = parent.Name & " <- tidyr::spread(" & parent.Name & ", "
                If key <> "" Then
                    cmd &= "key=" & key & ", "
                End If
                If value <> "" Then
                    cmd &= "value=" & value & ", "
                End If
                If fill <> "" Then
                    cmd &= "fill=" & fill & ", "
                End If
                If convert Then
                    cmd &= "convert=TRUE, "
                Else
                    cmd &= "convert=FALSE, "
                End If
                If drop Then
                    cmd &= "drop=TRUE, "
                Else
                    cmd &= "drop=FALSE, "
                End If
                If sep <> "" Then
                    cmd &= "sep=" & sep & ", "
                End If
                ' With defaults and key "k", value "v": df <- tidyr::spread(df, key=k, value=v,
                ' fill=NA, convert=FALSE, drop=TRUE, sep=NULL).
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        Public Sub New(ByVal par As DataSet2)
            ' Stores the owning dataset; nothing else is initialized here.
            parent = par
        End Sub

    End Class

    <Serializable>
    Public Class data_unite
        ''' <summary>
        ''' The owning dataset for the unite step.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_unite"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_unite.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Tooltip text for the unite step.
                Return "Unite multiple columns into one." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' R string literal "New_Col" by default: the name of the combined column that unite
        ''' creates.
        ''' </summary>
        Private m_col As String = """New_Col"""
        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property


        ''' <summary>
        ''' The joining string, stored as the R literal "_" with its quotes.
        ''' </summary>
        Private m_sep As String = """_"""
        Public Property sep() As String
            Get
                Return m_sep
            End Get
            Set(ByVal value As String)
                m_sep = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Defaults True, so by default the emitted call removes the input columns after combining
        ''' them.
        ''' </summary>
        Private m_remove As Boolean = True
        Public Property remove() As Boolean
            Get
                Return m_remove
            End Get
            Set(ByVal value As Boolean)
                m_remove = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Column expressions to combine, listed in the call in list order; as with other list
        ''' properties, editing items in place bypasses the setter.
        ''' </summary>
        Private m_cols As New List(Of String)
        Public Property cols() As List(Of String)
            Get
                Return m_cols
            End Get
            Set(ByVal value As List(Of String))
                m_cols = value
                parent.Updated = True
            End Set
        End Property


        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""

                ' col comes before the column list so the new name stays unite's first argument
                ' after the dataset.
                cmd = parent.Name & " <- tidyr::unite(" & parent.Name & ", "

                If col <> "" Then
                    cmd &= "col=" & col & ", "
                End If

                If cols.Count > 0 Then
                    cmd &= String.Join(" ,", cols.ToArray) & ", "
                End If


                If sep <> "" Then
                    cmd &= "sep=" & sep & ", "
                End If

                If remove Then
                    cmd &= "remove=TRUE, "
                Else
                    cmd &= "remove=FALSE, "
                End If

                ' With defaults and cols ["a","b"]: df <- tidyr::unite(df, col="New_Col", a ,b,
                ' sep="_", remove=TRUE). The remove piece is always last, so the trim always
                ' applies.
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        Public Sub New(ByVal par As DataSet2)
            ' The constructor only sets the parent; the defaults above give a working call once
            ' cols is filled.
            parent = par
        End Sub
    End Class

    <Serializable>
    Public Class data_separate
        ''' <summary>
        ''' The owning dataset for the separate step.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_separate"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_separate.png"
            End Get
        End Property

        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Tooltip text for the separate step.
                Return "Separate one column into multiple columns." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' The column to split, as an R expression; empty by default, which leaves the col argument
        ''' out.
        ''' </summary>
        Private m_col As String = ""
        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Target column names as a full R expression, for example c("first","second"); it is
        ''' inserted without any quoting.
        ''' </summary>
        Private m_into As String = ""
        Public Property into() As String
            Get
                Return m_into
            End Get
            Set(ByVal value As String)
                m_into = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Default separator is the R string literal of the regular expression [^[:alnum:]]+, which
        ''' splits at every run of characters that are not letters or digits.
        ''' </summary>
        Private m_sep As String = """[^[:alnum:]]+"""
        Public Property sep() As String
            Get
                Return m_sep
            End Get
            Set(ByVal value As String)
                m_sep = value
                parent.Updated = True
            End Set
        End Property

        Private m_remove As Boolean = True
        Public Property remove() As Boolean
            Get
                Return m_remove
            End Get
            Set(ByVal value As Boolean)
                m_remove = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Always emitted as TRUE or FALSE, defaulting to FALSE.
        ''' </summary>
        Private m_convert As Boolean = False
        Public Property convert() As Boolean
            Get
                Return m_convert
            End Get
            Set(ByVal value As Boolean)
                m_convert = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' R literal "warn" by default; an empty string omits the extra argument.
        ''' </summary>
        Private m_extra As String = """warn"""
        Public Property extra() As String
            Get
                Return m_extra
            End Get
            Set(ByVal value As String)
                m_extra = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Also the R literal "warn"; emitted after extra when non-empty.
        ''' </summary>
        Private m_fill As String = """warn"""
        Public Property fill() As String
            Get
                Return m_fill
            End Get
            Set(ByVal value As String)
                m_fill = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""

                cmd = parent.Name & " <- tidyr::separate(" & parent.Name & ", "

                If col <> "" Then
                    cmd &= "col=" & col & ", "
                End If

                If into <> "" Then
                    cmd &= "into=" & into & ", "
                End If

                If sep <> "" Then
                    cmd &= "sep=" & sep & ", "
                End If

                If remove Then
                    cmd &= "remove=TRUE, "
                Else
                    cmd &= "remove=FALSE, "
                End If

                If convert Then
                    cmd &= "convert=TRUE, "
                Else
                    cmd &= "convert=FALSE, "
                End If

                If extra <> "" Then
                    ' The space before "=" is valid R and does not change the argument's meaning.
                    cmd &= "extra =" & extra & ", "
                End If

                If fill <> "" Then
                    cmd &= "fill =" & fill & ", "
                End If

                ' With defaults, col "x" and into c("a","b"): df <- tidyr::separate(df, col=x,
                ' into=c("a","b"), sep="[^[:alnum:]]+", remove=TRUE, convert=FALSE, extra ="warn",
                ' fill ="warn").
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        Public Sub New(ByVal par As DataSet2)
            ' Sets the parent; every option keeps its default until its setter runs.
            parent = par
        End Sub

    End Class


    <Serializable>
    Public Class data_separate_rows
        ''' <summary>
        ''' The owning dataset for the separate-rows step.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return " data_separate_rows"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_separate_to_rows.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property ToolTip As String
            Get
                ' Tooltip text for splitting values into rows.
                Return "Separate a collapsed column into multiple rows." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Columns whose values are split into rows, joined into the call in list order.
        ''' </summary>
        Private m_cols As New List(Of String)
        Public Property cols() As List(Of String)
            Get
                Return m_cols
            End Get
            Set(ByVal value As List(Of String))
                m_cols = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Same default regular expression as data_separate, also stored as a quoted R literal.
        ''' </summary>
        Private m_sep As String = """[^[:alnum:]]+"""
        Public Property sep() As String
            Get
                Return m_sep
            End Get
            Set(ByVal value As String)
                m_sep = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Always emitted, defaulting to FALSE.
        ''' </summary>
        Private m_convert As Boolean = False
        Public Property convert() As Boolean
            Get
                Return m_convert
            End Get
            Set(ByVal value As Boolean)
                m_convert = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""

                ' Columns come first as positional arguments, then the named sep and convert.
                cmd = parent.Name & " <- tidyr::separate_rows(" & parent.Name & ", "

                If cols.Count > 0 Then
                    cmd &= String.Join(" ,", cols.ToArray) & ", "
                End If


                If sep <> "" Then
                    cmd &= "sep=" & sep & ", "
                End If

                If convert Then
                    cmd &= "convert=TRUE, "
                Else
                    cmd &= "convert=FALSE, "
                End If

                ' With defaults and cols ["tags"]: df <- tidyr::separate_rows(df, tags,
                ' sep="[^[:alnum:]]+", convert=FALSE).
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        Public Sub New(ByVal par As DataSet2)
            ' Stores the owning dataset.
            parent = par
        End Sub

    End Class

    <Serializable>
    Public Class data_drop_na
        ''' <summary>
        ''' The owning dataset for the drop-NA step.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным


        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_drop_na"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_drop_NA.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Tooltip text for dropping rows.
                Return "Drop rows containing missing values." & vbNewLine & Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Columns to check for missing values; when the list is empty no columns are passed and
        ''' tidyr::drop_na checks every column.
        ''' </summary>
        Private m_cols As New List(Of String)
        Public Property cols() As List(Of String)
            Get
                Return m_cols
            End Get
            Set(ByVal value As List(Of String))
                m_cols = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String
                cmd = ""

                ' This step has no other options, so the column list is the only thing that can
                ' follow the dataset.
                cmd = parent.Name & " <- tidyr::drop_na(" & parent.Name & ", "
                If cols.Count > 0 Then
                    cmd &= String.Join(" ,", cols.ToArray) & ", "
                End If

                ' With no columns the text "df <- tidyr::drop_na(df, " is trimmed to "df <-
                ' tidyr::drop_na(df" before the ")" is added; with ["a","b"] it becomes df <-
                ' tidyr::drop_na(df, a ,b).
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        Public Sub New(ByVal par As Norvetix.DataProcClass.DataSet2)
            ' Takes the fully qualified DataSet2 type, the same type as the parent field.
            parent = par
        End Sub

    End Class

    <Serializable>
    Public Class data_replace_na
        ''' <summary>
        ''' The owning dataset for the replace-NA step.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным


        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_replace_na"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_replace_NA.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Tooltip text for replacing missing values.
                Return "Replace missing values." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Column name used only in the single-column form, when replaceList is empty.
        ''' </summary>
        Private m_col As String = ""
        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(ByVal value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' R expression for the replacement value in the single-column form, for example 0 or
        ''' "unknown" with its quotes.
        ''' </summary>
        Private m_replace As String = ""
        Public Property replace() As String
            Get
                Return m_replace
            End Get
            Set(ByVal value As String)
                m_replace = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' A complete R list expression; when non-empty it takes precedence and col and replace are
        ''' ignored.
        ''' </summary>
        Private m_replaceList As String = ""
        Public Property replaceList() As String
            Get
                Return m_replaceList
            End Get
            Set(ByVal value As String)
                m_replaceList = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String
                cmd = ""

                cmd = parent.Name & " <- tidyr::replace_na(" & parent.Name & ", "
                ' Example: replaceList "", col "x", replace "0" gives replace=list(x=0);
                ' replaceList "list(x=0, y=\"?\")" gives replace=list(x=0, y="?") whatever col and
                ' replace hold.
                If replaceList = "" Then
                    If replace <> "" Then
                        cmd &= "replace=list(" & col & "=" & replace & "), "
                    End If
                Else
                    If replaceList <> "" Then
                        cmd &= "replace=" & replaceList & ", "
                    End If
                End If

                ' If replaceList and replace are both empty, no replace argument is added and the
                ' call becomes df <- tidyr::replace_na(df).
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        Public Sub New(ByVal par As Norvetix.DataProcClass.DataSet2)
            ' Stores the owning dataset.
            parent = par
        End Sub

    End Class

    <Serializable>
    Public Class data_fill_na
        ''' <summary>
        ''' The owning dataset for the fill step.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_fill_na"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_fill_NA.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Tooltip text for filling missing values.
                Return "Fill in missing values." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' R string literal "down" by default, so values are carried downward unless another
        ''' direction literal is set.
        ''' </summary>
        Private m_direction As String = """down"""
        Public Property direction() As String
            Get
                Return m_direction
            End Get
            Set(ByVal value As String)
                m_direction = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Columns to fill, joined into the call in list order.
        ''' </summary>
        Private m_cols As New List(Of String)
        Public Property cols() As List(Of String)
            Get
                Return m_cols
            End Get
            Set(ByVal value As List(Of String))
                m_cols = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String
                cmd = ""

                cmd = parent.Name & " <- tidyr::fill(" & parent.Name & ", "

                If cols.Count > 0 Then
                    cmd &= String.Join(" ,", cols.ToArray) & ", "
                End If

                If direction <> "" Then
                    ' The leading dot in .direction matches tidyr::fill's own argument name;
                    ' without it R would treat the argument as another column selection.
                    cmd &= ".direction=" & direction & ", "
                End If

                ' With defaults and cols ["a"]: df <- tidyr::fill(df, a, .direction="down").
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd

            End Get
        End Property

        Public Sub New(ByVal par As DataSet2)
            ' Stores the owning dataset.
            parent = par
        End Sub

    End Class

    <Serializable>
    Public Class data_complete
        ''' <summary>
        ''' The owning dataset for the complete step.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_complete"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_complete.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Tooltip text for completing combinations.
                Return "Complete a data frame with missing combinations of data." & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' R list expression such as list(x=0) giving values for newly created rows; empty omits
        ''' the argument.
        ''' </summary>
        Private m_fill As String = ""
        Public Property fill() As String
            Get
                Return m_fill
            End Get
            Set(ByVal value As String)
                m_fill = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Each entry supplies a column Name and an optional Fun; with a Fun the entry becomes
        ''' Name=Fun, for example year=2000:2005, which lists the values to expand over.
        ''' </summary>
        Private m_cols As New List(Of CheckedColumn)
        Public Property cols() As List(Of CheckedColumn)
            Get
                Return m_cols
            End Get
            Set(ByVal value As List(Of CheckedColumn))
                m_cols = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Columns grouped into one tidyr::nesting() call so only combinations already present
        ''' together are kept; only each entry's Name is used here.
        ''' </summary>
        Private m_nest_cols As New List(Of CheckedColumn)
        Public Property nest_cols() As List(Of CheckedColumn)
            Get
                Return m_nest_cols
            End Get
            Set(ByVal value As List(Of CheckedColumn))
                m_nest_cols = value
                parent.Updated = True
            End Set
        End Property


        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String
                ' A column Name in both cols and nest_cols is left for R to reject ("Names must
                ' be unique"), so the step fails like any other.
                cmd = ""

                cmd = parent.Name & " <- tidyr::complete(" & parent.Name & ", "

                If cols.Count > 0 Then
                    For i As Integer = 0 To cols.Count - 1
                        ' Example: Name "year" with Fun "2000:2005" emits "year=2000:2005, ", and
                        ' Name "id" with empty Fun emits "id, ".
                        If cols(i).Fun <> "" Then
                            cmd &= cols(i).Name & "=" & cols(i).Fun & ", "
                        Else
                            cmd &= cols(i).Name & ", "
                        End If
                    Next
                End If


                If nest_cols.Count > 0 Then
                    ' The nesting call is written as a single argument of complete, opened here
                    ' and closed after its column names.
                    cmd &= "tidyr::nesting("
                    For i As Integer = 0 To nest_cols.Count - 1
                        cmd &= nest_cols(i).Name & ", "
                    Next
                    ' The loop has run at least once, so this strips the separator after the last
                    ' nested name before the closing bracket.
                    If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)
                    cmd &= "), "
                End If


                If fill <> "" Then
                    cmd &= "fill=" & fill & ", "
                End If

                ' Example: cols [id], nest_cols [a, b], fill list(x=0) gives df <-
                ' tidyr::complete(df, id, tidyr::nesting(a, b), fill=list(x=0)).
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        Public Sub New(ByVal par As DataSet2)
            ' Stores the owning dataset.
            parent = par
        End Sub
    End Class

    <Serializable>
    Public Class data_select
        ''' <summary>
        ''' The owning dataset for the column-selection step.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе обработки данных
        Private m_Info As New DataSetInfo
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property
        'структура для отображения обработки в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_select"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_select.png"
            End Get
        End Property
        Private m_IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(ByVal value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Tooltip text for selecting columns.
                Return "Select variables by name" & vbNewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Free-form R selection expression, for example starts_with("x"); when non-empty it
        ''' replaces the checked column list.
        ''' </summary>
        Private m_colsFun As String = ""
        Public Property colsFun() As String
            Get
                Return m_colsFun
            End Get
            Set(ByVal value As String)
                m_colsFun = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Checked columns whose Name values are listed in order; Fun is not read by this step.
        ''' </summary>
        Private m_cols As New List(Of CheckedColumn)
        Public Property cols() As List(Of CheckedColumn)
            Get
                Return m_cols
            End Get
            Set(ByVal value As List(Of CheckedColumn))
                m_cols = value
                parent.Updated = True
            End Set
        End Property

        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String
                cmd = ""
                cmd = parent.Name & " <- dplyr::select(" & parent.Name & ", "
                ' The free expression wins: cols is only used when colsFun is empty.
                If colsFun = "" Then
                    If cols.Count > 0 Then
                        For i = 0 To cols.Count - 1
                            cmd &= cols(i).Name & ", "
                        Next
                    End If
                Else
                    cmd &= colsFun & ", "
                End If
                ' With colsFun "" and cols [a, b]: df <- dplyr::select(df, a, b). With both empty
                ' the call becomes dplyr::select(df) with no columns named.
                If cmd.EndsWith(", ") Then cmd = cmd.Substring(0, cmd.Length - 2)

                cmd &= ")" & vbNewLine

                Return cmd
            End Get
        End Property


        Public Sub New(ByVal par As DataSet2)
            ' Stores the owning dataset.
            parent = par
        End Sub

    End Class


    <Serializable>
    Partial Public Class data_rename
        ''' <summary>
        ''' The owning dataset, set by the constructor as in the other step classes.
        ''' </summary>
        Public parent As DataSet2 'родительский объект для доступа к данным

        'информация о методе 
        Private m_Info As New DataSetInfo
        ''' <summary>
        ''' Holds the rename step's description object, created along with the instance.
        ''' </summary>
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(ByVal Value As DataSetInfo)
                m_Info = Value
            End Set
        End Property

        'структура для отображения в списке объектов
        Public ReadOnly Property Text As String
            Get
                Return "data_rename"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                ' Icon for the rename step, in the same data images folder as the reshaping steps.
                Return "/Norvetix;component/Images/data/data_rename_columns.png"
            End Get
        End Property

        ''' <summary>
        ''' Defaults True, like the other steps' enabled flags.
        ''' </summary>
        Private m_IsEnabled As Boolean = True

        ''' <summary>
        ''' Checked-column list, created empty so it is not Nothing on a new instance.
        ''' </summary>
        Private m_cols As New List(Of CheckedColumn)


        ''' <summary>
        ''' Stores the owning dataset; the remaining fields keep their initializer values.
        ''' </summary>
        Public Sub New(ByVal par As DataSet2)
            parent = par
        End Sub

    End Class

End Class
