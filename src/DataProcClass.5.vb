' Builds one line of R source for each data-processing step. Each nested class holds the settings
' of one join, set operation, row or column binding, or lubridate date step, and its read-only
' RCode property turns those settings into an assignment statement. A step is tied to its owning
' DataSet2 through parent, and RCode reads parent.Name both as the table it works on and as the
' assignment target, so each generated statement writes back into that dataset. Every setter
' except Info's sets parent.Updated. Text, Image and ToolTip give the step's label, icon path and
' hint, and ToolTip appends the text held in Info. Every RCode builder follows one pattern: it
' appends each argument with a trailing ", ", strips the last separator, then closes the call and
' ends the line with CRLF.
Partial Public Class DataProcClass

    Partial Public Class data_join
        ''' <summary>
        ''' Info supplies the extra tooltip text; unlike every other setting, replacing it does not
        ''' set parent.Updated.
        ''' </summary>
        Private m_Info As New DataSetInfo
        ''' <summary>
        ''' Enabled by default; changing it sets parent.Updated like the other settings.
        ''' </summary>
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The join kind becomes the dplyr function name; RCode recognises inner_join, left_join,
        ''' right_join, full_join, semi_join and anti_join.
        ''' </summary>
        Private m_Join_Type As String = "left_join"
        ''' <summary>
        ''' The second table is pasted raw as an R expression, such as a variable name; an empty
        ''' value leaves that argument out.
        ''' </summary>
        Private m_y As String = ""
        ''' <summary>
        ''' xid and yid are comma-separated column lists matched by position: the i-th name of xid
        ''' is paired with the i-th name of yid.
        ''' </summary>
        Private m_xid As String = ""
        Private m_yid As String = ""
        ''' <summary>
        ''' The suffix is an R expression rather than a plain string, so it carries its own c() and
        ''' doubled quotes; the default yields suffix=c(".x", ".y").
        ''' </summary>
        Private m_suffix As String = "c("".x"", "".y"")"
        ''' <summary>
        ''' RCode always writes copy, as copy=TRUE or copy=FALSE.
        ''' </summary>
        Private m_copy As Boolean = False

        ''' <summary>
        ''' Binds the step to its owning dataset; RCode reads parent.Name and the setters write
        ''' parent.Updated, so both raise a NullReferenceException if par is Nothing.
        ''' </summary>
        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub

        ''' <summary>
        ''' Replacing Info leaves parent.Updated untouched, so swapping the tooltip source alone
        ''' does not flag the owner.
        ''' </summary>
        Public Property Info As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        ''' <summary>
        ''' Fixed identifier of the step kind, the same for every join type.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "data_join"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' A WPF pack URI to a resource in the Norvetix assembly. The same icon is shown
                ' whatever Join_Type is.
                Return "/Norvetix;component/Images/data/data_left_join.png"
            End Get
        End Property
        ''' <summary>
        ''' This setter and all the setters below it set parent.Updated = True, even when the new
        ''' value equals the old one.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' The fixed description comes first, and Info.ToolTip follows on its own line.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Join two tables together" & vbCrLf &
                    Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Not validated here; only the six names in RCode's Select Case produce a call head.
        ''' </summary>
        Public Property Join_Type As String
            Get
                Return m_Join_Type
            End Get
            Set(value As String)
                m_Join_Type = value
                parent.Updated = True
            End Set
        End Property
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
                parent.Updated = True
            End Set
        End Property
        Public Property xid As String
            Get
                Return m_xid
            End Get
            Set(value As String)
                m_xid = value
                parent.Updated = True
            End Set
        End Property
        Public Property yid As String
            Get
                Return m_yid
            End Get
            Set(value As String)
                m_yid = value
                parent.Updated = True
            End Set
        End Property
        Public Property suffix As String
            Get
                Return m_suffix
            End Get
            Set(value As String)
                m_suffix = value
                parent.Updated = True
            End Set
        End Property
        Public Property copy As Boolean
            Get
                Return m_copy
            End Get
            Set(value As Boolean)
                m_copy = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Builds the join statement. Worked example: parent.Name "df", y "other", xid "a,b", yid
        ''' "c,d", copy False, the default suffix and left_join give df &lt;- dplyr::left_join(df,
        ''' other, by=c("a"="c", "b"="d"), copy=FALSE, suffix=c(".x", ".y")) followed by CRLF.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""

                ' The head names the dataset twice: once as the assignment target and once as
                ' dplyr's x argument.
                Select Case Join_Type
                    Case "inner_join" : Out = parent.Name & " <- dplyr::inner_join(" & parent.Name & ", "
                    Case "left_join" : Out = parent.Name & " <- dplyr::left_join(" & parent.Name & ", "
                    Case "right_join" : Out = parent.Name & " <- dplyr::right_join(" & parent.Name & ", "
                    Case "full_join" : Out = parent.Name & " <- dplyr::full_join(" & parent.Name & ", "
                    Case "semi_join" : Out = parent.Name & " <- dplyr::semi_join(" & parent.Name & ", "
                    Case "anti_join" : Out = parent.Name & " <- dplyr::anti_join(" & parent.Name & ", "
                End Select

                ' With y empty, no second table argument is written.
                If y <> "" Then
                    Out &= y & ", "
                End If
                ' by= is written only when both lists are non-empty; otherwise dplyr's default
                ' applies, which joins on every column name the two tables share.
                If xid <> "" And yid <> "" Then
                    ' Split keeps surrounding spaces, so "a, b" yields "a" and " b", and that
                    ' space then sits inside the quoted column name.
                    Dim xs() As String = xid.Split(CChar(","))
                    Dim ys() As String = yid.Split(CChar(","))
                    ' Lists of different lengths, for example "a,b" against "c", leave out by=
                    ' without any message and fall back to the same default as empty lists.
                    If xs.Length = ys.Length Then
                        Out &= "by=c("
                        For i As Integer = 0 To xs.Length - 1
                            ' Each pair becomes "x"="y", the dplyr form that matches a column of x
                            ' to a differently named column of y.
                            Out &= Chr(34) & xs(i) & Chr(34) & "=" & Chr(34) & ys(i) & Chr(34) & ", "
                        Next
                        ' Split always returns at least one element, so the loop runs at least
                        ' once and this trim always removes the last pair's separator before c()
                        ' is closed.
                        If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                        Out &= "), "
                    End If
                End If
                ' Because copy is always written, Out always ends in ", " when it reaches the
                ' final trim.
                If copy = True Then
                    Out &= "copy=TRUE, "
                Else
                    Out &= "copy=FALSE, "
                End If
                ' semi_join and anti_join return only the columns of x and take no suffix, so it
                ' is left out for them; an empty suffix is left out for every type.
                If suffix <> "" And Join_Type <> "semi_join" And Join_Type <> "anti_join" Then
                    Out &= "suffix=" & suffix & ", "
                End If

                ' Strips the separator after the last argument before the call is closed.
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf

                Return Out
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Emits dplyr::intersect between the owning dataset and y, which keeps the rows present in
    ''' both.
    ''' </summary>
    <Serializable()> _
    Public Class data_intersect
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The second table as a raw R expression, pasted unquoted; an empty value leaves the call
        ''' with only the dataset.
        ''' </summary>
        Private m_y As String = ""
        ''' <summary>
        ''' A public field, so a caller can rebind the step to another dataset after construction;
        ''' every setter and RCode go through it.
        ''' </summary>
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        ''' <summary>
        ''' As in the other steps, replacing Info does not set parent.Updated.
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
                Return "data_intersect"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_intersect.png"
            End Get
        End Property
        ''' <summary>
        ''' Sets parent.Updated just as the y setter does.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' The fixed description is followed by Info.ToolTip on a new line.
        ''' </summary>
        Public ReadOnly Property ToolTip As String
            Get
                Return "Selects rows that appear in both tables" & vbCrLf &
                    Info.ToolTip
            End Get
        End Property
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' With parent.Name "df" and y "b" the result is df &lt;- dplyr::intersect(df, b). With y
        ''' empty, the trim removes the head's own separator and the call becomes
        ''' dplyr::intersect(df).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""
                Out = parent.Name & " <- dplyr::intersect(" & parent.Name & ", "
                If y <> "" Then Out &= y & ", "
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf
                Return Out
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Emits dplyr::union of the owning dataset and y; dplyr's union drops duplicate rows.
    ''' </summary>
    <Serializable()> _
    Public Class data_union
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The second table as a raw R expression; empty omits it.
        ''' </summary>
        Private m_y As String = ""
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "data_union"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_union.png"
            End Get
        End Property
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
                Return "Selects all rows that appear in tables. (Duplicates removed)" & vbCrLf &
                Info.ToolTip
            End Get
        End Property
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Same shape as intersect: y "b" gives df &lt;- dplyr::union(df, b), and an empty y gives
        ''' dplyr::union(df).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""
                Out = parent.Name & " <- dplyr::union(" & parent.Name & ", "
                If y <> "" Then Out &= y & ", "
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf
                Return Out
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Emits dplyr::union_all, which stacks the rows of both tables and keeps duplicates, unlike
    ''' data_union.
    ''' </summary>
    <Serializable()> _
    Public Class data_union_all
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_y As String = ""
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "data_union_all"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_union_all.png"
            End Get
        End Property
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
                Return "Selects all rows that appear in tables. (Retains duplicates)" & vbCrLf & Info.ToolTip
            End Get
        End Property
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' y "b" gives df &lt;- dplyr::union_all(df, b); the trim handles the empty y case as in
        ''' the other set steps.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""
                Out = parent.Name & " <- dplyr::union_all(" & parent.Name & ", "
                If y <> "" Then Out &= y & ", "
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf
                Return Out
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Emits dplyr::setdiff between the owning dataset and y, in the direction chosen by Mode.
    ''' </summary>
    <Serializable()> _
    Public Class data_setdiff
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_y As String = ""
        ''' <summary>
        ''' "xy" keeps the rows of the dataset that are absent from y; "yx" keeps the rows of y that
        ''' are absent from the dataset.
        ''' </summary>
        Private m_Mode As String = "xy" 'either "xy" or "yx"
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                ' The identifier reads data_set_diff, which is not the class name.
                Return "data_set_diff"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_setdiff.png"
            End Get
        End Property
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
                Return "Selects rows that appear in one table but not in the second." & vbCrLf &
                    Info.ToolTip
            End Get
        End Property
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Not validated; RCode builds a call only for the two listed values.
        ''' </summary>
        Public Property Mode As String
            Get
                Return m_Mode
            End Get
            Set(value As String)
                m_Mode = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Either way, the result is assigned to parent.Name, so in yx mode the dataset is replaced
        ''' by rows taken from y. With parent.Name "df" and y "b", xy gives df &lt;-
        ''' dplyr::setdiff(df, b) and yx gives df &lt;- dplyr::setdiff(b, df).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""
                If Mode = "xy" Then
                    Out = parent.Name & " <- dplyr::setdiff(" & parent.Name & ", "
                    If y <> "" Then Out &= y & ", "
                ElseIf Mode = "yx" Then
                    ' In yx mode with y empty, only the dataset is written, and after the trim the
                    ' call is dplyr::setdiff(df).
                    Out = parent.Name & " <- dplyr::setdiff("
                    If y <> "" Then Out &= y & ", "
                    Out &= parent.Name & ", "
                End If

                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf
                Return Out
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Emits dplyr::bind_rows to stack the rows of y under the owning dataset.
    ''' </summary>
    <Serializable()> _
    Public Class data_bind_rows
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' y is pasted unchanged, so it may be one table or a comma-separated list of tables, which
        ''' bind_rows takes as further arguments.
        ''' </summary>
        Private m_y As String = ""
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "data_bind_rows"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_bind_rows.png"
            End Get
        End Property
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
                Return "Efficiently bind datasets by rows" & vbCrLf &
                    Info.ToolTip
            End Get
        End Property
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' y "b" gives df &lt;- dplyr::bind_rows(df, b); bind_rows fills columns missing from one
        ''' side with NA.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""
                Out = parent.Name & " <- dplyr::bind_rows(" & parent.Name & ", "
                If y <> "" Then Out &= y & ", "
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf
                Return Out
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Emits dplyr::bind_cols to place the columns of y beside the owning dataset's columns.
    ''' </summary>
    <Serializable()> _
    Public Class data_bind_cols
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The second table as a raw R expression; dplyr requires it to have the same number of
        ''' rows as the dataset.
        ''' </summary>
        Private m_y As String = ""
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "data_bind_cols"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_bind_cols.png"
            End Get
        End Property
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
                Return "Efficiently bind datasets by columns" & vbCrLf &
                    Info.ToolTip
            End Get
        End Property
        Public Property y As String
            Get
                Return m_y
            End Get
            Set(value As String)
                m_y = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' y "b" gives df &lt;- dplyr::bind_cols(df, b); with y empty the call is
        ''' dplyr::bind_cols(df).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""
                Out = parent.Name & " <- dplyr::bind_cols(" & parent.Name & ", "

                If y <> "" Then Out &= y & ", "

                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf

                Return Out
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Parses a column with the lubridate parser named by format and stores the result back in that
    ''' column or in a new one.
    ''' </summary>
    <Serializable()> _
    Public Class date_parse
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The format text is pasted as the lubridate function name, such as ymd, dmy_hms, yq or
        ''' hms, and it also decides which optional arguments RCode writes.
        ''' </summary>
        Private m_format As String = "ymd"
        ''' <summary>
        ''' The source column is written unquoted after $, so it takes the form of an R name.
        ''' </summary>
        Private m_col As String = ""
        ''' <summary>
        ''' When non-empty, this names a new target column instead of overwriting the source column.
        ''' </summary>
        Private m_colName As String = ""
        ''' <summary>
        ''' RCode always writes quiet, as quiet=TRUE or quiet=FALSE.
        ''' </summary>
        Private m_quiet As Boolean = False
        ''' <summary>
        ''' tz, locale and truncated are pasted as raw R expressions, so a time zone needs its own
        ''' quotes. An empty value omits the argument, and lubridate's default applies. Formats
        ''' whose function lacks the argument omit it too: yq has no truncated, and hms, hm and ms
        ''' take none of the three.
        ''' </summary>
        Private m_tz As String = ""
        ''' <summary>
        ''' The default locale is an R call, so it is evaluated when the generated code runs, not
        ''' here.
        ''' </summary>
        Private m_locale As String = "Sys.getlocale(""LC_TIME"")"
        ''' <summary>
        ''' With this default, truncated=0 is written for every format that accepts the argument.
        ''' </summary>
        Private m_truncated As String = "0"
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "date_parse"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                ' The same icon is used by all the date steps in this class.
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property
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
                Return "Parse date-times with year, month, and day, hour, minute, and second components." & vbCrLf & _
                    Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Not validated; any text becomes the name of the function that is called.
        ''' </summary>
        Public Property format As String
            Get
                Return m_format
            End Get
            Set(value As String)
                m_format = value
                parent.Updated = True
            End Set
        End Property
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
        ''' Spelled colNAme; the property reads and writes m_colName.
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
        Public Property quiet As Boolean
            Get
                Return m_quiet
            End Get
            Set(value As Boolean)
                m_quiet = value
                parent.Updated = True
            End Set
        End Property
        Public Property tz As String
            Get
                Return m_tz
            End Get
            Set(value As String)
                m_tz = value
                parent.Updated = True
            End Set
        End Property
        Public Property locale As String
            Get
                Return m_locale
            End Get
            Set(value As String)
                m_locale = value
                parent.Updated = True
            End Set
        End Property
        Public Property truncated As String
            Get
                Return m_truncated
            End Get
            Set(value As String)
                m_truncated = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Example with parent.Name "df", col "d", format "ymd", colName empty and the default
        ''' settings: df$d &lt;- lubridate::ymd(df$d, quiet=FALSE, locale=Sys.getlocale("LC_TIME"),
        ''' truncated=0). With format "hms" the same settings give df$d &lt;- lubridate::hms(df$d,
        ''' quiet=FALSE).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""

                If colNAme <> "" Then
                    ' The new name is quoted after $, which R accepts as a column name, so it may
                    ' contain spaces; the source column on the right stays unquoted.
                    Out = parent.Name & "$" & Chr(34) & colNAme & Chr(34) & " <- lubridate::" & format & "(" & parent.Name & "$" & col & ", "
                Else
                    Out = parent.Name & "$" & col & " <- lubridate::" & format & "(" & parent.Name & "$" & col & ", "
                End If

                If quiet = True Then
                    Out &= "quiet=TRUE, "
                Else
                    Out &= "quiet=FALSE, "
                End If
                ' period flags hms, hm and ms, which return lubridate periods rather than
                ' date-times and so receive no tz, locale or truncated.
                Dim period As Boolean = format = "hms" Or format = "hm" Or format = "ms"
                If tz <> "" And Not period Then
                    Out &= "tz=" & tz & ", "
                End If
                If locale <> "" And Not period Then
                    Out &= "locale=" & locale & ", "
                End If
                If truncated <> "" And Not period And format <> "yq" Then
                    Out &= "truncated=" & truncated & ", "
                End If

                ' Because quiet is always written, this trim always removes a separator.
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf

                Return Out
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Extracts one component of a date-time column with the lubridate accessor named by format,
    ''' such as year, month or wday, into the same column or a new one.
    ''' </summary>
    <Serializable()> _
    Public Class date_component
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The format text is pasted as the accessor function name and is not validated.
        ''' </summary>
        Private m_format As String = "year"
        Private m_col As String = ""
        Private m_colName As String = ""
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "date_component"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property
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
                Return "Get component of a date-time" & vbCrLf & _
                    Info.ToolTip
            End Get
        End Property

        Public Property format As String
            Get
                Return m_format
            End Get
            Set(value As String)
                m_format = value
                parent.Updated = True
            End Set
        End Property
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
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
        ''' Only the column argument is written, so the head's trailing ", " is always trimmed. For
        ''' example, format "month", col "d" and colName "m" give df$"m" &lt;-
        ''' lubridate::month(df$d).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""

                If colNAme <> "" Then
                    Out = parent.Name & "$" & Chr(34) & colNAme & Chr(34) & " <- lubridate::" & format & "(" & parent.Name & "$" & col & ", "
                Else
                    Out = parent.Name & "$" & col & " <- lubridate::" & format & "(" & parent.Name & "$" & col & ", "
                End If
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf

                Return Out
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Builds a new column from separate component values with lubridate::make_date or
    ''' lubridate::make_datetime.
    ''' </summary>
    <Serializable()> _
    Public Class date_make
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' The target name always comes from this field, which defaults to new_col; there is no
        ''' source column to fall back on.
        ''' </summary>
        Private m_colName As String = "new_col"
        ''' <summary>
        ''' Each component is pasted raw after its argument name, so it can be a number or an R
        ''' expression; empty components are left to lubridate's defaults.
        ''' </summary>
        Private m_year As String = ""
        Private m_month As String = ""
        Private m_day As String = ""
        Private m_hour As String = ""
        Private m_min As String = ""
        Private m_sec As String = ""
        Private m_tz As String = ""
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "date_make"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property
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
                Return "Efficient creation of date-times from numeric representations" & vbCrLf & _
                    Info.ToolTip
            End Get
        End Property
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Public Property year As String
            Get
                Return m_year
            End Get
            Set(value As String)
                m_year = value
                parent.Updated = True
            End Set
        End Property
        Public Property month As String
            Get
                Return m_month
            End Get
            Set(value As String)
                m_month = value
                parent.Updated = True
            End Set
        End Property
        Public Property day As String
            Get
                Return m_day
            End Get
            Set(value As String)
                m_day = value
                parent.Updated = True
            End Set
        End Property
        Public Property hour As String
            Get
                Return m_hour
            End Get
            Set(value As String)
                m_hour = value
                parent.Updated = True
            End Set
        End Property
        Public Property min As String
            Get
                Return m_min
            End Get
            Set(value As String)
                m_min = value
                parent.Updated = True
            End Set
        End Property
        Public Property sec As String
            Get
                Return m_sec
            End Get
            Set(value As String)
                m_sec = value
                parent.Updated = True
            End Set
        End Property
        Public Property tz As String
            Get
                Return m_tz
            End Get
            Set(value As String)
                m_tz = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' make_date takes only year, month and day, so setting any of hour, min, sec or tz
        ''' switches to make_datetime. For example, year "y", month "m" and day "1" give
        ''' df$"new_col" &lt;- lubridate::make_date(year=y, month=m, day=1), and adding hour "h"
        ''' gives make_datetime(year=y, month=m, day=1, hour=h).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""

                'Possible types of datetime
                If hour = "" And min = "" And sec = "" And tz = "" Then
                    Out = parent.Name & "$" & Chr(34) & colNAme & Chr(34) & " <- lubridate::" & "make_date" & "("
                Else
                    Out = parent.Name & "$" & Chr(34) & colNAme & Chr(34) & " <- lubridate::" & "make_datetime" & "("
                End If

                If year <> "" Then Out &= "year=" & year & ", "
                If month <> "" Then Out &= "month=" & month & ", "
                If day <> "" Then Out &= "day=" & day & ", "
                If hour <> "" Then Out &= "hour=" & hour & ", "
                If min <> "" Then Out &= "min=" & min & ", "
                If sec <> "" Then Out &= "sec=" & sec & ", "
                If tz <> "" Then Out &= "tz=" & tz & ", "

                ' With every component empty, nothing follows the open parenthesis, the trim does
                ' nothing and the call is make_date().
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf

                Return Out
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Changes components of an existing date or date-time column through R's update generic, which
    ''' dispatches to lubridate's methods.
    ''' </summary>
    <Serializable()> _
    Public Class date_update
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' When non-empty, this names the target column; col is always the source.
        ''' </summary>
        Private m_colName As String = ""
        Private m_col As String = ""
        ''' <summary>
        ''' Component values are raw R expressions passed as named arguments to update; empty ones
        ''' are left out.
        ''' </summary>
        Private m_year As String = ""
        Private m_month As String = ""
        Private m_day As String = ""
        Private m_hour As String = ""
        Private m_min As String = ""
        Private m_sec As String = ""
        Private m_tz As String = ""
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "date_update"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property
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
                Return "Changes the components of a date object" & vbCrLf & _
                    Info.ToolTip
            End Get
        End Property
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Public Property year As String
            Get
                Return m_year
            End Get
            Set(value As String)
                m_year = value
                parent.Updated = True
            End Set
        End Property
        Public Property month As String
            Get
                Return m_month
            End Get
            Set(value As String)
                m_month = value
                parent.Updated = True
            End Set
        End Property
        Public Property day As String
            Get
                Return m_day
            End Get
            Set(value As String)
                m_day = value
                parent.Updated = True
            End Set
        End Property
        Public Property hour As String
            Get
                Return m_hour
            End Get
            Set(value As String)
                m_hour = value
                parent.Updated = True
            End Set
        End Property
        Public Property min As String
            Get
                Return m_min
            End Get
            Set(value As String)
                m_min = value
                parent.Updated = True
            End Set
        End Property
        Public Property sec As String
            Get
                Return m_sec
            End Get
            Set(value As String)
                m_sec = value
                parent.Updated = True
            End Set
        End Property
        Public Property tz As String
            Get
                Return m_tz
            End Get
            Set(value As String)
                m_tz = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' Returns two lines: the namespace load, then the assignment. With parent.Name "df", col
        ''' "d", colName empty and month "1": invisible(loadNamespace("lubridate")) followed by df$d
        ''' &lt;- update(df$d, month=1).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""

                If colNAme = "" Then
                    Out = parent.Name & "$" & col & " <- update(" & parent.Name & "$" & col & ", "
                Else
                    ' Here the target name follows $ without quotes, so it takes the form of an R
                    ' name.
                    Out = parent.Name & "$" & colNAme & " <- update(" & parent.Name & "$" & col & ", "
                End If
                ' lubridate exports no update(); R's generic update reaches lubridate's Date and
                ' POSIXt methods only once its namespace is loaded, so the step loads it first.
                Out = "invisible(loadNamespace(""lubridate""))" & vbCrLf & Out

                If year <> "" Then Out &= "year=" & year & ", "
                If month <> "" Then Out &= "month=" & month & ", "
                If day <> "" Then Out &= "day=" & day & ", "
                If hour <> "" Then Out &= "hour=" & hour & ", "
                If min <> "" Then Out &= "min=" & min & ", "
                If sec <> "" Then Out &= "sec=" & sec & ", "
                If tz <> "" Then Out &= "tz=" & tz & ", "

                ' If no component is set, the trim leaves update(df$d) with only the column.
                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf

                Return Out
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Rounds a date-time column to the nearest unit with lubridate::round_date, into the same
    ''' column or a new one.
    ''' </summary>
    <Serializable()> _
    Public Class date_round
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_col As String = ""
        Private m_colName As String = ""
        ''' <summary>
        ''' The unit is pasted as a raw R expression, so the default carries its own quotes and
        ''' yields unit="second"; a bare second would be read as an R variable.
        ''' </summary>
        Private m_unit As String = Chr(34) & "second" & Chr(34)
        ''' <summary>
        ''' Written only when set; when it is empty, lubridate's own week start applies.
        ''' </summary>
        Private m_week_start As String = ""
        Public parent As DataSet2
        Sub New(ByVal par As DataSet2)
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
                Return "date_round"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property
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
                Return "Round methods for date-time objects" & vbCrLf & _
                    Info.ToolTip
            End Get
        End Property
        Public Property col As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Public Property colNAme As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Public Property unit As String
            Get
                Return m_unit
            End Get
            Set(value As String)
                m_unit = value
                parent.Updated = True
            End Set
        End Property
        Public Property week_start As String
            Get
                Return m_week_start
            End Get
            Set(value As String)
                m_week_start = value
                parent.Updated = True
            End Set
        End Property

        ''' <summary>
        ''' With parent.Name "df", col "d", colName empty and the default unit: df$d &lt;-
        ''' lubridate::round_date(df$d, unit="second"). Clearing both unit and week_start leaves
        ''' round_date(df$d), and lubridate's default unit then applies.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim Out As String = ""

                If colNAme <> "" Then
                    ' As in date_parse, the new name is quoted after $ and the source column is
                    ' not.
                    Out = parent.Name & "$" & Chr(34) & colNAme & Chr(34) & " <- lubridate::round_date(" & parent.Name & "$" & col & ", "
                Else
                    Out = parent.Name & "$" & col & " <- lubridate::round_date(" & parent.Name & "$" & col & ", "
                End If

                If unit <> "" Then Out &= "unit=" & unit & ", "
                If week_start <> "" Then Out &= "week_start=" & week_start & ", "

                If Out.EndsWith(", ") Then Out = Out.Substring(0, Out.Length - 2)
                Out &= ")" & vbCrLf

                Return Out
            End Get
        End Property
    End Class

End Class
