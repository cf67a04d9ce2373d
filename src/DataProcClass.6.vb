' Defines step types nested in DataProcClass. Most of them turn a few user-set options into one
' line of R code that acts on a column of the owning DataSet2. Each step gets a reference to that
' DataSet2 in its constructor. Option setters raise the owner's Updated flag so changes are
' noticed, and RCode reads the owner's Name to build the data-frame prefix. RCode appends
' "name=value, " for each non-empty option, trims the last separator, then closes the parenthesis
' and adds a newline. Date steps call lubridate functions, factor steps call base factor or
' forcats functions, and Text, Image and ToolTip supply display strings.
Imports System.Runtime.Serialization.Formatters.Binary


Partial Public Class DataProcClass


    ''' <summary>
    ''' Step that rewrites a date-time column by rounding each value down to the start of a chosen
    ''' unit through lubridate::floor_date. It is marked Serializable, so when it is serialized its
    ''' public parent field is carried along as part of the object graph.
    ''' </summary>
    <Serializable()> Public Class date_floor
        ''' <summary>
        ''' Owning data set. RCode reads its Name as the R object prefix, and every option setter
        ''' writes its Updated flag. It must therefore be non-null before either is used, or a
        ''' NullReferenceException follows.
        ''' </summary>
        Public parent As DataSet2

        ''' <summary>
        ''' The owner is set once here; afterwards only direct assignment to the public field can
        ''' change it.
        ''' </summary>
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        ''' <summary>
        ''' Extra descriptive info whose ToolTip is appended below this step's own text. Unlike the
        ''' option properties, replacing it does not mark the parent as updated.
        ''' </summary>
        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        ''' <summary>
        ''' Fixed identifier for this step type, spelled the same as the class name.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return "date_floor"
            End Get
        End Property

        ''' <summary>
        ''' This is a WPF pack URI to an image resource compiled into the Norvetix assembly.
        ''' </summary>
        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property

        ''' <summary>
        ''' Enabled flag, true by default. RCode never reads it, so skipping a disabled step is left
        ''' to whoever collects the generated code.
        ''' </summary>
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                ' Marks the owner updated on every assignment, even when the new value equals the
                ' old one.
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Two lines: a fixed description of the operation, then whatever the attached info
                ' contributes.
                Return "Floor methods for date-time objects" + vbNewLine + Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Source column name, pasted unquoted after the dollar sign. It must be a syntactically
        ''' valid R name, or carry its own backticks.
        ''' </summary>
        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        ''' <summary>
        ''' Optional target column. When it is empty, the result overwrites the source column in
        ''' place.
        ''' </summary>
        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        Public Property unit() As String
            Get
                Return m_unit
            End Get
            Set(value As String)
                m_unit = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' The default already carries its own double quotes, because RCode pastes option values
        ''' into R verbatim. A caller who sets unit must also supply the quotes, e.g. "month" with
        ''' the quote characters included.
        ''' </summary>
        Private m_unit As String = Chr(34) + "second" + Chr(34)

        Public Property week_start() As String
            Get
                Return m_week_start
            End Get
            Set(value As String)
                m_week_start = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Empty means the week_start argument is left out of the call, so lubridate's own default
        ''' applies.
        ''' </summary>
        Private m_week_start As String = ""

        ''' <summary>
        ''' Builds the statement in three stages: assignment target and call opening, then each
        ''' non-empty option as "name=value, ", then trim and close. Example with parent Name df,
        ''' col time, empty colNAme and the default unit: df$time &lt;-
        ''' lubridate::floor_date(df$time, unit="second") followed by a newline.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme <> "" Then
                    ' The target name is wrapped in double quotes. With colNAme t2 the left side
                    ' becomes df$"t2", which R treats like df$t2 and creates if absent.
                    line = parent.Name + "$" + Chr(34) + colNAme + Chr(34) + " <- lubridate::floor_date(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + col + " <- lubridate::floor_date(" + parent.Name + "$" + col + ", "
                End If
                ' Options are appended in a fixed order, unit first, then week_start.
                If unit <> "" Then line = line + "unit=" + unit + ", "
                If week_start <> "" Then line = line + "week_start=" + week_start + ", "

                ' The call opening already ends with ", ", so this trim always runs. With unit and
                ' week_start both cleared it leaves df$time <- lubridate::floor_date(df$time
                ' before the closing parenthesis is added.
                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                ' Each statement ends with a newline, so output from several steps can be
                ' concatenated into one script.
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Counterpart of the floor step that rounds values up with lubridate::ceiling_date. It adds a
    ''' change_on_boundary option; the fields, defaults and change marking otherwise match.
    ''' </summary>
    <Serializable()> Public Class date_ceiling
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        ''' <summary>
        ''' Starts as a fresh DataSetInfo, so ToolTip can read Info.ToolTip without a null check
        ''' unless Info is later set to Nothing.
        ''' </summary>
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                Return "date_ceiling"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property
        ''' <summary>
        ''' Same enabled flag as the floor step: true by default, flags the owner on each set, and
        ''' is ignored by RCode.
        ''' </summary>
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Fixed description line followed by the attached info's tooltip.
                Return "Ceiling methods for date-time objects" + vbNewLine + Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Source column. Its value appears twice in the output: once as the default target and
        ''' once as the function argument.
        ''' </summary>
        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        Public Property unit() As String
            Get
                Return m_unit
            End Get
            Set(value As String)
                m_unit = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Same pre-quoted default as the floor step. Clearing it drops the unit argument entirely
        ''' rather than passing an empty value.
        ''' </summary>
        Private m_unit As String = Chr(34) + "second" + Chr(34)

        Public Property week_start() As String
            Get
                Return m_week_start
            End Get
            Set(value As String)
                m_week_start = value
                parent.Updated = True
            End Set
        End Property
        Private m_week_start As String = ""

        ''' <summary>
        ''' Passed through as raw R text, so it is expected to hold an R logical such as TRUE or
        ''' FALSE. Empty leaves the argument out and lubridate decides.
        ''' </summary>
        Public Property change_on_boundary() As String
            Get
                Return m_change_on_boundary
            End Get
            Set(value As String)
                m_change_on_boundary = value
                parent.Updated = True
            End Set
        End Property
        Private m_change_on_boundary As String = ""

        ''' <summary>
        ''' Appends unit, week_start, then change_on_boundary. With unit set to "hour" in quotes and
        ''' change_on_boundary TRUE, the result is df$time &lt;- lubridate::ceiling_date(df$time,
        ''' unit="hour", change_on_boundary=TRUE) and a newline.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme <> "" Then
                    ' The target name is quoted as in the floor step; the other steps below insert
                    ' colNAme bare.
                    line = parent.Name + "$" + Chr(34) + colNAme + Chr(34) + " <- lubridate::ceiling_date(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + col + " <- lubridate::ceiling_date(" + parent.Name + "$" + col + ", "
                End If
                If unit <> "" Then line = line + "unit=" + unit + ", "
                If week_start <> "" Then line = line + "week_start=" + week_start + ", "
                If change_on_boundary <> "" Then line = line + "change_on_boundary=" + change_on_boundary + ", "
                ' The trim always fires, because even with no options the call opening ends with a
                ' separator.
                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that shifts a date column by adding period components, each built with a lubridate
    ''' constructor and summed onto the column.
    ''' </summary>
    <Serializable()> Public Class date_add
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "date_add"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' The description text is followed on a new line by the attached info's tooltip.
                Return "Add custom days / hours / years / seconds ... components to date object" + vbNewLine + Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Optional target column. Unlike the floor and ceiling steps, it is inserted without
        ''' quotes.
        ''' </summary>
        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Source column, also reused as the target when colNAme is empty.
        ''' </summary>
        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        ''' <summary>
        ''' Each component holds R text placed inside its constructor call, e.g. 1 or a vector
        ''' expression. Empty components are skipped, and a component set to 0 is still emitted.
        ''' </summary>
        Public Property year() As String
            Get
                Return m_year
            End Get
            Set(value As String)
                m_year = value
                parent.Updated = True
            End Set
        End Property
        Private m_year As String = ""

        ''' <summary>
        ''' Month goes out through lubridate::period(month=...), while every other component uses
        ''' its own plural helper such as days or hours.
        ''' </summary>
        Public Property month() As String
            Get
                Return m_month
            End Get
            Set(value As String)
                m_month = value
                parent.Updated = True
            End Set
        End Property
        Private m_month As String = ""

        Public Property day() As String
            Get
                Return m_day
            End Get
            Set(value As String)
                m_day = value
                parent.Updated = True
            End Set
        End Property
        Private m_day As String = ""

        Public Property hour() As String
            Get
                Return m_hour
            End Get
            Set(value As String)
                m_hour = value
                parent.Updated = True
            End Set
        End Property
        Private m_hour As String = ""

        ''' <summary>
        ''' Minutes component, emitted through lubridate::minutes.
        ''' </summary>
        Public Property min() As String
            Get
                Return m_min
            End Get
            Set(value As String)
                m_min = value
                parent.Updated = True
            End Set
        End Property
        Private m_min As String = ""

        Public Property sec() As String
            Get
                Return m_sec
            End Get
            Set(value As String)
                m_sec = value
                parent.Updated = True
            End Set
        End Property
        Private m_sec As String = ""

        ''' <summary>
        ''' Builds an addition chain inside parentheses, with each present component followed by "+
        ''' ". Example: col d, year 1 and day 2 yield df$d &lt;- (df$d + lubridate::years(1)+
        ''' lubridate::days(2)) and a newline.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- (" + parent.Name + "$" + col + " + "
                Else
                    ' Because the target name is bare here, it must be a valid R name or already
                    ' carry backticks.
                    line = parent.Name + "$" + colNAme + " <- (" + parent.Name + "$" + col + " + "
                End If
                ' Components are added in the fixed order year, month, day, hour, minute, second.
                ' R evaluates the sum left to right, so this order decides how month-end and
                ' leap-day cases resolve.
                If year <> "" Then line = line + "lubridate::years(" + Me.year + ")+ "
                If month <> "" Then line = line + "lubridate::period(month=" + Me.month + ")+ "
                If day <> "" Then line = line + "lubridate::days(" + Me.day + ")+ "
                If hour <> "" Then line = line + "lubridate::hours(" + Me.hour + ")+ "
                If min <> "" Then line = line + "lubridate::minutes(" + Me.min + ")+ "
                If sec <> "" Then line = line + "lubridate::seconds(" + Me.sec + ")+ "
                ' Removes the separator after the last component. When no component is set, it
                ' removes the one after the source column instead, giving df$d <- (df$d ) so the
                ' column is reassigned to itself.
                If line.EndsWith("+ ") Then line = line.Substring(0, line.Length - 2)
                ' Closes the parenthesis opened before the source column.
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that moves dates back to the previous month end, or to the first of the current month,
    ''' through lubridate::rollback.
    ''' </summary>
    <Serializable()> Public Class date_rollback
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "date_rollback"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Fixed description, then the info tooltip on its own line.
                Return "Roll back date to last day of previous month" + vbNewLine + Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Source column, pasted unquoted into both sides of the assignment when no target is
        ''' given.
        ''' </summary>
        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Boolean, so unlike the string options of other steps it can never be left out. It is
        ''' false by default.
        ''' </summary>
        Public Property roll_to_first() As Boolean
            Get
                Return m_roll_to_first
            End Get
            Set(value As Boolean)
                m_roll_to_first = value
                parent.Updated = True
            End Set
        End Property
        Private m_roll_to_first As Boolean = False

        Public Property preserve_hms() As Boolean
            Get
                Return m_preserve_hms
            End Get
            Set(value As Boolean)
                m_preserve_hms = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' True by default, so preserve_hms=TRUE is emitted unless a caller clears it.
        ''' </summary>
        Private m_preserve_hms As Boolean = True
        ''' <summary>
        ''' Both Boolean options are written every time as the R literals TRUE or FALSE, so a
        ''' trailing separator always exists. With the defaults the result is df$d &lt;-
        ''' lubridate::rollback(df$d, roll_to_first=FALSE, preserve_hms=TRUE) and a newline.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- lubridate::rollback(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + colNAme + " <- lubridate::rollback(" + parent.Name + "$" + col + ", "
                End If
                ' The single-line If/Else picks the literal; whatever the value, exactly one of
                ' the two strings is appended.
                If roll_to_first Then line = line + "roll_to_first=TRUE, " Else line = line + "roll_to_first=FALSE, "
                If preserve_hms Then line = line + "preserve_hms=TRUE, " Else line = line + "preserve_hms=FALSE, "
                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that re-expresses a date-time column in another time zone through lubridate::with_tz.
    ''' </summary>
    <Serializable()>
    Public Class date_set_timezone
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "date_set_timezone"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_datetime.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Replace time zone to create new date-time" + vbNewLine + Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Source column; it becomes the target as well when colNAme is empty.
        ''' </summary>
        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Inserted verbatim, so a zone name needs its own quotes. Empty omits tzone and leaves
        ''' with_tz to its default.
        ''' </summary>
        Public Property tzone() As String
            Get
                Return m_tzone
            End Get
            Set(value As String)
                m_tzone = value
                parent.Updated = True
            End Set
        End Property
        Private m_tzone As String = ""

        ''' <summary>
        ''' Example: col t and tzone "UTC" with quotes give df$t &lt;- lubridate::with_tz(df$t,
        ''' tzone="UTC") and a newline. With tzone empty, only the source column is passed.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- lubridate::with_tz(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + colNAme + " <- lubridate::with_tz(" + parent.Name + "$" + col + ", "
                End If
                If tzone <> "" Then line = line + "tzone=" + tzone + ", "

                ' The opening ends with a separator, so this trim runs whether or not tzone was
                ' added.
                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Step that converts a column to a factor with base R factor(). The caller supplies levels,
    ''' labels and exclude as R expressions.
    ''' </summary>
    <Serializable()>
    Public Class factor
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "factor"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                ' The factor steps share one category image path, distinct from the one used by
                ' the date steps.
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Fixed description, then the info tooltip.
                Return "Format variable as factor." + vbNewLine + Info.ToolTip
            End Get
        End Property

        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Raw R expression such as a c(...) vector of level values. It is pasted as is, and empty
        ''' omits the argument.
        ''' </summary>
        Public Property levels() As String
            Get
                Return m_levels
            End Get
            Set(value As String)
                m_levels = value
                parent.Updated = True
            End Set
        End Property
        Private m_levels As String = ""

        ''' <summary>
        ''' Raw R expression for the display labels. R expects it to line up with levels in length
        ''' when both are given.
        ''' </summary>
        Public Property labels() As String
            Get
                Return m_labels
            End Get
            Set(value As String)
                m_labels = value
                parent.Updated = True
            End Set
        End Property
        Private m_labels As String = ""

        ''' <summary>
        ''' Raw R expression for values to exclude from the levels. Empty leaves base R's default in
        ''' place.
        ''' </summary>
        Public Property exclude() As String
            Get
                Return m_exclude
            End Get
            Set(value As String)
                m_exclude = value
                parent.Updated = True
            End Set
        End Property
        Private m_exclude As String = ""

        ''' <summary>
        ''' Arguments are appended in the order levels, labels, exclude. Example: col sex, levels
        ''' c(1,2) and labels c("m","f") give df$sex &lt;- factor(df$sex, levels=c(1,2),
        ''' labels=c("m","f")) and a newline.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- factor(" + parent.Name + "$" + col + ", "
                Else
                    ' The target column is written bare, so it must be a valid R name.
                    line = parent.Name + "$" + colNAme + " <- factor(" + parent.Name + "$" + col + ", "
                End If
                If levels <> "" Then line = line + "levels=" + levels + ", "
                If labels <> "" Then line = line + "labels=" + labels + ", "
                If exclude <> "" Then line = line + "exclude=" + exclude + ", "

                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that replaces factor level names with anonymous identifiers through forcats::fct_anon.
    ''' </summary>
    <Serializable()>
    Public Class factor_anon
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "factor_anon"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                ' Fixed description, then the info tooltip.
                Return "Anonymise factor levels." + vbNewLine + Info.ToolTip
            End Get
        End Property

        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Raw R text, so a literal prefix needs its own quotes, e.g. "id" with quotes. Empty
        ''' leaves the argument out.
        ''' </summary>
        Public Property prefix() As String
            Get
                Return m_prefix
            End Get
            Set(value As String)
                m_prefix = value
                parent.Updated = True
            End Set
        End Property
        Private m_prefix As String = ""


        ''' <summary>
        ''' Example: col f and prefix "g" with quotes give df$f &lt;- forcats::fct_anon(df$f,
        ''' prefix="g") and a newline.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- forcats::fct_anon(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + colNAme + " <- forcats::fct_anon(" + parent.Name + "$" + col + ", "
                End If
                If prefix <> "" Then line = line + "prefix=" + prefix + ", "

                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that merges factor levels into named groups with forcats::fct_collapse.
    ''' </summary>
    <Serializable()>
    Public Class factor_collapse
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "factor_collapse"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Collapse factor levels into manually defined groups." + vbNewLine + Info.ToolTip
            End Get
        End Property

        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Free R argument text placed after the column with no name= in front. It must therefore
        ''' hold the complete grouping arguments, e.g. low = c("1","2").
        ''' </summary>
        Public Property code() As String
            Get
                Return m_code
            End Get
            Set(value As String)
                m_code = value
                parent.Updated = True
            End Set
        End Property
        Private m_code As String = ""

        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- forcats::fct_collapse(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + colNAme + " <- forcats::fct_collapse(" + parent.Name + "$" + col + ", "
                End If
                ' Example: code low = c("1","2") gives df$f <- forcats::fct_collapse(df$f, low =
                ' c("1","2")). Empty code yields only the column argument.
                If code <> "" Then line = line + code + ", "

                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that removes unused factor levels through forcats::fct_drop.
    ''' </summary>
    <Serializable()>
    Public Class factor_drop
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "factor_drop"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Drop unused levels." + vbNewLine + Info.ToolTip
            End Get
        End Property

        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Raw R expression passed as the only argument, e.g. a quoted level name or c(...) vector.
        ''' Empty omits it.
        ''' </summary>
        Public Property only() As String
            Get
                Return m_only
            End Get
            Set(value As String)
                m_only = value
                parent.Updated = True
            End Set
        End Property
        Private m_only As String = ""

        ''' <summary>
        ''' Example: col f and only "x" with quotes give df$f &lt;- forcats::fct_drop(df$f,
        ''' only="x") and a newline.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- forcats::fct_drop(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + colNAme + " <- forcats::fct_drop(" + parent.Name + "$" + col + ", "
                End If
                If only <> "" Then line = line + "only=" + only + ", "


                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that adds levels to a factor through forcats::fct_expand.
    ''' </summary>
    <Serializable()>
    Public Class factor_expand
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "factor_expand"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Add additional levels to a factor." + vbNewLine + Info.ToolTip
            End Get
        End Property

        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Like the collapse step's code, this text is inserted positionally without a name. It
        ''' should list the extra levels as quoted R strings separated by commas.
        ''' </summary>
        Public Property add() As String
            Get
                Return m_add
            End Get
            Set(value As String)
                m_add = value
                parent.Updated = True
            End Set
        End Property
        Private m_add As String = ""

        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- forcats::fct_expand(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + colNAme + " <- forcats::fct_expand(" + parent.Name + "$" + col + ", "
                End If
                ' Example: add "x", "y" with quotes gives df$f <- forcats::fct_expand(df$f, "x",
                ' "y") and a newline.
                If add <> "" Then line = line + add + ", "


                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that turns missing values into an explicit factor level through
    ''' forcats::fct_explicit_na.
    ''' </summary>
    <Serializable()>
    Public Class factor_explicit_na
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "factor_explicit_na"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Make missing values explicit." + vbNewLine + Info.ToolTip
            End Get
        End Property

        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Raw R text naming the level that will hold missing values, so it needs its own quotes.
        ''' Empty lets forcats pick its default label.
        ''' </summary>
        Public Property na_level() As String
            Get
                Return m_na_level
            End Get
            Set(value As String)
                m_na_level = value
                parent.Updated = True
            End Set
        End Property
        Private m_na_level As String = ""

        ''' <summary>
        ''' Example: col f and na_level "none" with quotes give df$f &lt;-
        ''' forcats::fct_explicit_na(df$f, na_level="none") and a newline.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- forcats::fct_explicit_na(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + colNAme + " <- forcats::fct_explicit_na(" + parent.Name + "$" + col + ", "
                End If
                If na_level <> "" Then line = line + "na_level=" + na_level + ", "

                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    ''' <summary>
    ''' Step that reorders factor levels by first appearance through forcats::fct_inorder.
    ''' </summary>
    <Serializable()>
    Public Class factor_inorder
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "factor_inorder"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        Public ReadOnly Property ToolTip() As String
            Get
                Return "Reorder factors levels by first appearance." + vbNewLine + Info.ToolTip
            End Get
        End Property

        Public Property col() As String
            Get
                Return m_col
            End Get
            Set(value As String)
                m_col = value
                parent.Updated = True
            End Set
        End Property
        Private m_col As String = ""

        Public Property colNAme() As String
            Get
                Return m_colName
            End Get
            Set(value As String)
                m_colName = value
                parent.Updated = True
            End Set
        End Property
        Private m_colName As String = ""

        ''' <summary>
        ''' Holds the R text for the ordered argument, e.g. TRUE, FALSE or NA.
        ''' </summary>
        Public Property ordered() As String
            Get
                Return m_ordered
            End Get
            Set(value As String)
                m_ordered = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to the R literal NA rather than empty, so ordered=NA is written unless a caller
        ''' clears it.
        ''' </summary>
        Private m_ordered As String = "NA"

        ''' <summary>
        ''' With the default, the output is df$f &lt;- forcats::fct_inorder(df$f, ordered=NA) and a
        ''' newline. Clearing ordered leaves just the column argument.
        ''' </summary>
        Public ReadOnly Property RCode() As String
            Get
                Dim line As String = ""
                If colNAme = "" Then
                    line = parent.Name + "$" + col + " <- forcats::fct_inorder(" + parent.Name + "$" + col + ", "
                Else
                    line = parent.Name + "$" + colNAme + " <- forcats::fct_inorder(" + parent.Name + "$" + col + ", "
                End If
                If ordered <> "" Then line = line + "ordered=" + ordered + ", "

                If line.EndsWith(", ") Then
                    line = line.Substring(0, line.Length - 2)
                End If
                line = line + ")" & vbNewLine
                Return line
            End Get
        End Property


    End Class
    <Serializable()>
    Partial Public Class factor_infreq
        ''' <summary>
        ''' Owning data set, set in the constructor; the IsEnabled setter below writes its Updated
        ''' flag.
        ''' </summary>
        Public parent As DataSet2

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Public Property Info() As DataSetInfo
            Get
                Return m_Info
            End Get
            Set(value As DataSetInfo)
                m_Info = value
            End Set
        End Property
        Private m_Info As New DataSetInfo

        Public ReadOnly Property Text() As String
            Get
                ' Display identifier matching the class name.
                Return "factor_infreq"
            End Get
        End Property

        Public ReadOnly Property Image() As String
            Get
                ' Same category image as the other factor steps.
                Return "/Norvetix;component/Images/data/data_categories.png"
            End Get
        End Property

        ''' <summary>
        ''' Enabled flag, true by default. Setting it flags the owner as updated.
        ''' </summary>
        Public Property IsEnabled() As Boolean
            Get
                Return m_IsEnabled
            End Get
            Set(value As Boolean)
                m_IsEnabled = value
                parent.Updated = True
            End Set
        End Property
        Private m_IsEnabled As Boolean = True

        ''' <summary>
        ''' Backing value for the source column, starting empty like the other steps' col fields.
        ''' </summary>
        Private m_col As String = ""

        ''' <summary>
        ''' Backing value for the target column; empty by default.
        ''' </summary>
        Private m_colName As String = ""

        ''' <summary>
        ''' Same NA default as the inorder step's ordered field, so it starts as a non-empty R
        ''' literal.
        ''' </summary>
        Private m_ordered As String = "NA"

    End Class

End Class
