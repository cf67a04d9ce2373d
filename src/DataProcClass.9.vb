' Defines serializable step classes that each describe one transformation of a parent DataSet2 and
' render it as R code. Each step keeps its options as strings or booleans. Every option setter,
' IsEnabled included but not Info, sets parent.Updated to True. RCode reads parent.Name and the
' current options, joins an R assignment by string concatenation, trims a trailing ", " separator
' and ends the line with CRLF. Text, Image and ToolTip supply each step's label, icon resource
' path and help text.
Partial Public Class DataProcClass

    ''' <summary>
    ''' Builds a dplyr::mutate pipeline that stores the output of stringr::word in a named column.
    ''' Unlike the numeric steps below, it produces nothing when the target column name is empty.
    ''' </summary>
    <Serializable()> Public Class string_word
        ''' <summary>
        ''' Owning data set. Its Name is the R variable the generated code reads and reassigns.
        ''' Every option setter writes its Updated property, so it must be non-Nothing before any
        ''' option is set.
        ''' </summary>
        Public parent As DataSet2
        ''' <summary>
        ''' Per-step metadata whose ToolTip text is appended below this step's own description.
        ''' </summary>
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        Private m_colName As String = "new_col"
        ''' <summary>
        ''' Declared String but initialised from the integer 1, which Visual Basic converts to the
        ''' text "1", so start=1 is emitted by default.
        ''' </summary>
        Private m_start As String = 1
        ''' <summary>
        ''' Empty by default, so end= is left out of the call until a value is entered.
        ''' </summary>
        Private m_end As String = ""
        ''' <summary>
        ''' Holds R source rather than a literal separator character; the default renders as
        ''' sep=stringr::fixed(" ") in the generated call.
        ''' </summary>
        Private m_sep As String = "stringr::fixed("" "")"


        ''' <summary>
        ''' Only records the parent; every option keeps its field default until a setter runs.
        ''' </summary>
        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        ''' <summary>
        ''' Replacing Info does not set parent.Updated, unlike the option setters.
        ''' </summary>
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ''' <summary>
        ''' Fixed identifier for this step type.
        ''' </summary>
        ReadOnly Property Text As String
            Get
                Return "string_word"
            End Get
        End Property
        ''' <summary>
        ''' Resource path of the step's icon; this step uses data_string.png, while every numeric
        ''' step in this file uses data_numeric.png.
        ''' </summary>
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_string.png"
            End Get
        End Property
        ''' <summary>
        ''' Toggling the flag also marks the parent as updated; RCode does not read this flag.
        ''' </summary>
        Property IsEnabled As Boolean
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
                ' Fixed description, then CRLF, then whatever Info.ToolTip returns.
                ToolTip = "Extract words from a sentence." + vbCrLf + Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Inserted unquoted as the first argument of stringr::word, so it must be valid R inside
        ''' mutate, such as a bare column name.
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
        ''' Column that mutate creates or overwrites; defaults to new_col, and an empty value makes
        ''' RCode return an empty string.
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
        Public Property start As String
            Get
                Return m_start
            End Get
            Set(value As String)
                m_start = value
                parent.Updated = True
            End Set
        End Property
        Public Property _end As String
            Get
                Return m_end
            End Get
            Set(value As String)
                m_end = value
                parent.Updated = True
            End Set
        End Property
        Public Property sep As String
            Get
                Return m_sep
            End Get
            Set(value As String)
                m_sep = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Returns one R line that reassigns the data set to itself piped through dplyr::mutate, or
        ''' an empty string when colNAme is empty.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                If Me.colNAme <> "" Then
                    Dim rtn_string As String = ""

                    ' The whole data frame variable is overwritten with the mutated copy rather
                    ' than one column being assigned with $.
                    rtn_string = parent.Name + " <- " + parent.Name + " %>% dplyr::mutate("
                    rtn_string += Me.colNAme + "=paste(stringr::word("
                    ' Each optional argument is appended with a trailing ", " so the next can
                    ' follow without checking what came before.
                    If Me.col <> "" Then
                        rtn_string += Me.col + ", "
                    End If
                    ' start and end are passed through as text exactly as entered, with no numeric
                    ' check.
                    If Me.start <> "" Then
                        rtn_string += "start=" + Me.start + ", "
                    End If
                    If Me._end <> "" Then
                        rtn_string += "end=" + Me._end + ", "
                    End If
                    If Me.sep <> "" Then
                        rtn_string += "sep=" + Me.sep + ", "
                    End If
                    ' Removes only the last separator; if col, start, end and sep are all empty
                    ' nothing is trimmed and the call closes as stringr::word().
                    If rtn_string.EndsWith(", ") Then
                        rtn_string = rtn_string.Substring(0, rtn_string.Length - 2)
                    End If
                    ' The three parentheses close word, paste and mutate in that order. With
                    ' parent df, col txt and the defaults the result is df <- df %>%
                    ' dplyr::mutate(new_col=paste(stringr::word(txt, start=1, sep=stringr::fixed("
                    ' ")))) followed by CRLF.
                    rtn_string += ")))" + vbCrLf
                    Return rtn_string
                Else
                    Return ""
                End If

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Converts a column with as.numeric, writing the result back to the same column or to colNAme
    ''' when one is given.
    ''' </summary>
    <Serializable()> Public Class numeric
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        ''' <summary>
        ''' Empty by default, which makes RCode overwrite the source column in place.
        ''' </summary>
        Private m_colName As String = ""

        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "numeric"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_numeric.png"
            End Get
        End Property
        Property IsEnabled As Boolean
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
                ToolTip = "Format variable as numeric." + vbCrLf + Info.ToolTip
            End Get
        End Property
        ''' <summary>
        ''' Inserted unquoted after parent.Name and $, so it must be a column name that R accepts in
        ''' that position.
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
        ''' Emits a base R $ assignment. For parent df and col age with no colNAme this yields
        ''' df$age &lt;- as.numeric(df$age) and CRLF; with colNAme age_n it yields df$age_n &lt;-
        ''' as.numeric(df$age).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim rtn_string As String = ""
                ' The two branches differ only in the column on the left-hand side.
                If Me.colNAme = "" Then
                    rtn_string = parent.Name + "$" + Me.col + " <- as.numeric(" + parent.Name + "$" + Me.col + ")" + vbCrLf
                Else
                    rtn_string = parent.Name + "$" + Me.colNAme + " <- as.numeric(" + parent.Name + "$" + Me.col + ")" + vbCrLf
                End If

                Return rtn_string

            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape as numeric, but applies R ceiling to the column.
    ''' </summary>
    <Serializable()> Public Class numeric_ceiling
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        Private m_colName As String = ""

        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "numeric_ceiling"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_numeric.png"
            End Get
        End Property
        Property IsEnabled As Boolean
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
                ToolTip = "Returns the smallest integers not less than the corresponding elements." + vbCrLf + Info.ToolTip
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
        ''' <summary>
        ''' Example: parent df, col x and empty colNAme give df$x &lt;- ceiling(df$x); when R runs
        ''' it, 2.1 becomes 3 and -2.1 becomes -2.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim rtn_string As String = ""
                ' An empty colNAme means the column is rounded up in place.
                If Me.colNAme = "" Then
                    rtn_string = parent.Name + "$" + Me.col + " <- ceiling(" + parent.Name + "$" + Me.col + ")" + vbCrLf
                Else
                    rtn_string = parent.Name + "$" + Me.colNAme + " <- ceiling(" + parent.Name + "$" + Me.col + ")" + vbCrLf
                End If

                Return rtn_string

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same pattern with R floor, which rounds each value down.
    ''' </summary>
    <Serializable()> Public Class numeric_floor
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        Private m_colName As String = ""

        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "numeric_floor"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_numeric.png"
            End Get
        End Property
        Property IsEnabled As Boolean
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
                ToolTip = "Returns a numeric vector containing the largest integers not greater than the corresponding elements." + vbCrLf + Info.ToolTip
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
        ''' <summary>
        ''' With colNAme low and col x on parent df the output is df$low &lt;- floor(df$x); in R,
        ''' 2.9 becomes 2 and -2.1 becomes -3.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim rtn_string As String = ""
                If Me.colNAme = "" Then
                    rtn_string = parent.Name + "$" + Me.col + " <- floor(" + parent.Name + "$" + Me.col + ")" + vbCrLf
                Else
                    rtn_string = parent.Name + "$" + Me.colNAme + " <- floor(" + parent.Name + "$" + Me.col + ")" + vbCrLf
                End If

                Return rtn_string

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same pattern with R trunc, which drops the fractional part toward zero.
    ''' </summary>
    <Serializable()> Public Class numeric_trunc
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        Private m_colName As String = ""

        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "numeric_trunc"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_numeric.png"
            End Get
        End Property
        Property IsEnabled As Boolean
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
                ToolTip = "Returns a numeric vector containing the integers formed by truncating the values in x toward 0." + vbCrLf + Info.ToolTip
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
        ''' <summary>
        ''' Example: the emitted trunc call turns 2.9 and -2.9 into 2 and -2, whereas floor would
        ''' give -3 for the second value.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim rtn_string As String = ""
                If Me.colNAme = "" Then
                    rtn_string = parent.Name + "$" + Me.col + " <- trunc(" + parent.Name + "$" + Me.col + ")" + vbCrLf
                Else
                    rtn_string = parent.Name + "$" + Me.colNAme + " <- trunc(" + parent.Name + "$" + Me.col + ")" + vbCrLf
                End If

                Return rtn_string

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Emits a round call on one column with an optional digits argument.
    ''' </summary>
    <Serializable()> Public Class numeric_round
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        Private m_colName As String = ""
        ''' <summary>
        ''' Declared String but initialised from the integer 0, so it holds the text "0" and
        ''' digits=0 appears by default.
        ''' </summary>
        Private m_digits As String = 0

        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "numeric_round"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_numeric.png"
            End Get
        End Property
        Property IsEnabled As Boolean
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
                ToolTip = "Rounds the values in its first argument to the specified number of decimal places (default 0)." + vbCrLf + Info.ToolTip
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
        ''' <summary>
        ''' Inserted verbatim, so any R expression giving a number of decimal places is passed
        ''' through; empty text omits the argument.
        ''' </summary>
        Public Property digits As String
            Get
                Return Me.m_digits
            End Get
            Set(value As String)
                Me.m_digits = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Opens the call with a trailing separator, adds digits when present, then trims the
        ''' separator before closing the parenthesis.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim rtn_string As String = ""
                If Me.colNAme = "" Then
                    rtn_string = parent.Name + "$" + Me.col + " <- round(" + parent.Name + "$" + Me.col + ", "
                Else
                    rtn_string = parent.Name + "$" + Me.colNAme + " <- round(" + parent.Name + "$" + Me.col + ", "
                End If
                If Me.digits <> "" Then
                    rtn_string += "digits=" + Me.digits + ", "
                End If
                ' Example: parent df, col x and digits 2 give df$x <- round(df$x, digits=2). With
                ' digits empty, the separator after df$x is trimmed and the output is df$x <-
                ' round(df$x).
                If rtn_string.EndsWith(", ") Then
                    rtn_string = rtn_string.Substring(0, rtn_string.Length - 2)
                End If
                rtn_string += ")" + vbCrLf
                Return rtn_string
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Applies one of a fixed set of single-argument R math functions, or log with an optional
    ''' base, chosen by the mode text.
    ''' </summary>
    <Serializable()> Public Class numeric_math
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        Private m_colName As String = ""
        ''' <summary>
        ''' Must match one of the function names tested in RCode exactly, case included; the default
        ''' log is the only mode that uses sec_par.
        ''' </summary>
        Private m_mode As String = "log"
        ''' <summary>
        ''' R source for the log base; exp(1) is Euler's number in R, so the default produces a
        ''' natural logarithm.
        ''' </summary>
        Private m_sec_par As String = "exp(1)"

        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "numeric_math"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_numeric.png"
            End Get
        End Property
        Property IsEnabled As Boolean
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
                ToolTip = "Basic mathematical functions." + vbCrLf + Info.ToolTip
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
        Public Property mode As String
            Get
                Return Me.m_mode
            End Get
            Set(value As String)
                Me.m_mode = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Ignored by every mode except log.
        ''' </summary>
        Public Property sec_par As String
            Get
                Return Me.m_sec_par
            End Get
            Set(value As String)
                Me.m_sec_par = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Chooses the left-hand column first, then appends the function call selected by mode.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim rtn_string As String = ""
                If Me.colNAme = "" Then
                    rtn_string = parent.Name + "$" + Me.col + " <- "
                Else
                    rtn_string = parent.Name + "$" + Me.colNAme + " <- "
                End If
                ' Each branch writes the function name and column followed by a separator that is
                ' trimmed below, so a single-argument function closes as, for example, sqrt(df$x).
                If Me.mode = "abs" Then
                    rtn_string += "abs(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "sqrt" Then
                    rtn_string += "sqrt(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "sign" Then
                    rtn_string += "sign(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "exp" Then
                    rtn_string += "exp(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "expm1" Then
                    rtn_string += "expm1(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "log1p" Then
                    rtn_string += "log1p(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "cos" Then
                    rtn_string += "cos(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "sin" Then
                    rtn_string += "sin(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "tan" Then
                    rtn_string += "tan(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "cospi" Then
                    rtn_string += "cospi(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "sinpi" Then
                    rtn_string += "sinpi(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "tanpi" Then
                    rtn_string += "tanpi(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "acos" Then
                    rtn_string += "acos(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "asin" Then
                    rtn_string += "asin(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "atan" Then
                    rtn_string += "atan(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "cosh" Then
                    rtn_string += "cosh(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "sinh" Then
                    rtn_string += "sinh(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "tanh" Then
                    rtn_string += "tanh(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "acosh" Then
                    rtn_string += "acosh(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "asinh" Then
                    rtn_string += "asinh(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "atanh" Then
                    rtn_string += "atanh(" + parent.Name + "$" + Me.col + ", "
                ElseIf Me.mode = "log" Then
                    rtn_string += "log(" + parent.Name + "$" + Me.col + ", "
                    If Me.sec_par <> "" Then
                        rtn_string += Me.sec_par + ", "
                    End If
                End If
                ' One trim covers both the single-argument branches and log with or without its
                ' base.
                If rtn_string.EndsWith(", ") Then
                    rtn_string = rtn_string.Substring(0, rtn_string.Length - 2)
                End If
                rtn_string += ")" + vbCrLf
                Return rtn_string
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Rescales a column to a target range with scales::rescale; its Text reports the name
    ''' numeric_rescale.
    ''' </summary>
    <Serializable()> Public Class numeric_recsale
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        Private m_colName As String = ""
        ''' <summary>
        ''' Both bounds are Strings initialised from integers, so the default range is 0 to 1.
        ''' </summary>
        Private m_min As String = 0
        Private m_max As String = 1

        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "numeric_rescale"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_numeric.png"
            End Get
        End Property
        Property IsEnabled As Boolean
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
                ToolTip = "Rescale numeric vector to have dpecified minimum and maximum." + vbCrLf + Info.ToolTip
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
        ''' <summary>
        ''' Lower bound, placed first in the c() range; if it is empty, both bounds are left out of
        ''' the call.
        ''' </summary>
        Public Property min As String
            Get
                Return Me.m_min
            End Get
            Set(value As String)
                Me.m_min = value
                parent.Updated = True
            End Set
        End Property
        Public Property max As String
            Get
                Return Me.m_max
            End Get
            Set(value As String)
                Me.m_max = value
                parent.Updated = True
            End Set
        End Property
        ''' <summary>
        ''' Builds the assignment, adds the range only when both bounds are set, then trims and
        ''' closes the call.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim rtn_string As String = ""
                If Me.colNAme = "" Then
                    rtn_string = parent.Name + "$" + Me.col + " <- scales::rescale(" + parent.Name + "$" + Me.col + ", "
                Else
                    rtn_string = parent.Name + "$" + Me.colNAme + " <- scales::rescale(" + parent.Name + "$" + Me.col + ", "
                End If
                ' The range is written only when both bounds are non-empty, as c(min, max) in the
                ' second argument position. For example, min 0 and max 100 on col score of df give
                ' df$score <- scales::rescale(df$score, c(0, 100)).
                If Me.min <> "" And Me.max <> "" Then
                    rtn_string += "c(" + min + ", " + Me.max + "), "
                End If
                If rtn_string.EndsWith(", ") Then
                    rtn_string = rtn_string.Substring(0, rtn_string.Length - 2)
                End If
                rtn_string += ")" + vbCrLf
                Return rtn_string
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Turns a numeric column into categories with base cut or one of the ggplot2 helpers
    ''' cut_interval, cut_number or cut_width, as chosen by Mode. Each helper reads only its own
    ''' option fields, and the options of the other modes are ignored.
    ''' </summary>
    <Serializable()> Public Class numeric_cut
        Public parent As DataSet2
        Private m_Info As New DataSetInfo
        Private m_IsEnabled As Boolean = True

        Private m_col As String = ""
        Private m_colName As String = ""
        ''' <summary>
        ''' The stored text includes its own double quotes, and RCode compares against these quoted
        ''' forms, so an unquoted value matches none of its branches; the default selects
        ''' cut_number.
        ''' </summary>
        Private m_Mode As String = """number"""
        Private m_breaks As String = ""
        Private m_labels As String = ""
        ''' <summary>
        ''' The boolean options and dig_lab apply only in basic mode; the three booleans are always
        ''' written out there as TRUE or FALSE.
        ''' </summary>
        Private m_include_lowest As Boolean = False
        Private m_right As Boolean = True
        ''' <summary>
        ''' Holds the text "3" from an integer initialiser and is emitted as dig.lab in basic mode.
        ''' </summary>
        Private m_dig_lab As String = 3
        Private m_ordered_result As Boolean = False
        ''' <summary>
        ''' The interval, number and width options start empty, so each helper is called with only
        ''' the column until one is set.
        ''' </summary>
        Private m_interval_n As String = ""
        Private m_interval_length As String = ""
        Private m_number_n As String = ""
        Private m_width_width As String = ""
        Private m_width_center As String = ""
        Private m_width_boundary As String = ""
        ''' <summary>
        ''' Carries its own quotes, so it is emitted as closed="right" in width mode.
        ''' </summary>
        Private m_width_closed As String = """right"""

        Sub New(ByVal par As DataSet2)
            parent = par
        End Sub
        Public Property Info() As DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal value As DataSetInfo)
                Me.m_Info = value
            End Set
        End Property
        ReadOnly Property Text As String
            Get
                Return "numeric_cut"
            End Get
        End Property
        ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_numeric.png"
            End Get
        End Property
        Property IsEnabled As Boolean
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
                ToolTip = "Transform discretise numeric data into categorical" + vbCrLf + Info.ToolTip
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
        ''' <summary>
        ''' Set to one of the quoted forms "basic", "interval", "number" or "width" to choose which
        ''' R function is emitted.
        ''' </summary>
        Public Property Mode As String
            Get
                Return Me.m_Mode
            End Get
            Set(value As String)
                Me.m_Mode = value
                parent.Updated = True
            End Set
        End Property
        Public Property breaks As String
            Get
                Return Me.m_breaks
            End Get
            Set(value As String)
                Me.m_breaks = value
                parent.Updated = True
            End Set
        End Property
        Public Property labels As String
            Get
                Return Me.m_labels
            End Get
            Set(value As String)
                Me.m_labels = value
                parent.Updated = True
            End Set
        End Property
        Public Property include_lowest As Boolean
            Get
                Return Me.m_include_lowest
            End Get
            Set(value As Boolean)
                Me.m_include_lowest = value
                parent.Updated = True
            End Set
        End Property
        Public Property right As Boolean
            Get
                Return Me.m_right
            End Get
            Set(value As Boolean)
                Me.m_right = value
                parent.Updated = True
            End Set
        End Property
        Public Property dig_lab As String
            Get
                Return Me.m_dig_lab
            End Get
            Set(value As String)
                Me.m_dig_lab = value
                parent.Updated = True
            End Set
        End Property
        Public Property ordered_result As Boolean
            Get
                Return Me.m_ordered_result
            End Get
            Set(value As Boolean)
                Me.m_ordered_result = value
                parent.Updated = True
            End Set
        End Property
        Public Property interval_n As String
            Get
                Return Me.m_interval_n
            End Get
            Set(value As String)
                Me.m_interval_n = value
                parent.Updated = True
            End Set
        End Property
        Public Property interval_length As String
            Get
                Return Me.m_interval_length
            End Get
            Set(value As String)
                Me.m_interval_length = value
                parent.Updated = True
            End Set
        End Property
        Public Property number_n As String
            Get
                Return Me.m_number_n
            End Get
            Set(value As String)
                Me.m_number_n = value
                parent.Updated = True
            End Set
        End Property
        Public Property width_width As String
            Get
                Return Me.m_width_width
            End Get
            Set(value As String)
                Me.m_width_width = value
                parent.Updated = True
            End Set
        End Property
        Public Property width_center As String
            Get
                Return Me.m_width_center
            End Get
            Set(value As String)
                Me.m_width_center = value
                parent.Updated = True
            End Set
        End Property
        Public Property width_boundary As String
            Get
                Return Me.m_width_boundary
            End Get
            Set(value As String)
                Me.m_width_boundary = value
                parent.Updated = True
            End Set
        End Property
        Public Property width_closed As String
            Get
                Return Me.m_width_closed
            End Get
            Set(value As String)
                Me.m_width_closed = value
                parent.Updated = True
            End Set
        End Property
        Public ReadOnly Property RCode As String
            Get
                Dim rtn_string As String = ""

                ' The three boolean options always add arguments in basic mode. For example,
                ' breaks 4 with the other defaults gives df$x <- cut(df$x, breaks=4,
                ' include.lowest=FALSE, right=TRUE, dig.lab=3, ordered_result=FALSE).
                If Me.Mode = """basic""" Then
                    If Me.colNAme = "" Then
                        rtn_string = parent.Name + "$" + Me.col + " <- cut(" + parent.Name + "$" + Me.col + ", "
                    Else
                        rtn_string = parent.Name + "$" + Me.colNAme + " <- cut(" + parent.Name + "$" + Me.col + ", "
                    End If
                    If Me.breaks <> "" Then
                        rtn_string += "breaks=" + Me.breaks + ", "
                    End If
                    If Me.labels <> "" Then
                        rtn_string += "labels=" + Me.labels + ", "
                    End If
                    If Me.include_lowest Then
                        rtn_string += "include.lowest=TRUE, "
                    Else
                        rtn_string += "include.lowest=FALSE, "
                    End If
                    If Me.right Then
                        rtn_string += "right=TRUE, "
                    Else
                        rtn_string += "right=FALSE, "
                    End If
                    If Me.dig_lab <> "" Then
                        rtn_string += "dig.lab=" + Me.dig_lab + ", "
                    End If
                    If Me.ordered_result Then
                        rtn_string += "ordered_result=TRUE, "
                    Else
                        rtn_string += "ordered_result=FALSE, "
                    End If
                ElseIf Me.Mode = """interval""" Then
                    If Me.colNAme = "" Then
                        rtn_string = parent.Name + "$" + Me.col + " <- ggplot2::cut_interval(" + parent.Name + "$" + Me.col + ", "
                    Else
                        rtn_string = parent.Name + "$" + Me.colNAme + " <- ggplot2::cut_interval(" + parent.Name + "$" + Me.col + ", "
                    End If
                    If Me.interval_n <> "" Then
                        rtn_string += "n=" + Me.interval_n + ", "
                    End If
                    If Me.interval_length <> "" Then
                        rtn_string += "length=" + Me.interval_length + ", "
                    End If
                ElseIf Me.Mode = """number""" Then
                    If Me.colNAme = "" Then
                        rtn_string = parent.Name + "$" + Me.col + " <- ggplot2::cut_number(" + parent.Name + "$" + Me.col + ", "
                    Else
                        rtn_string = parent.Name + "$" + Me.colNAme + " <- ggplot2::cut_number(" + parent.Name + "$" + Me.col + ", "
                    End If
                    If Me.number_n <> "" Then
                        rtn_string += "n=" + Me.number_n + ", "
                    End If
                ElseIf Me.Mode = """width""" Then
                    If Me.colNAme = "" Then
                        rtn_string = parent.Name + "$" + Me.col + " <- ggplot2::cut_width(" + parent.Name + "$" + Me.col + ", "
                    Else
                        rtn_string = parent.Name + "$" + Me.colNAme + " <- ggplot2::cut_width(" + parent.Name + "$" + Me.col + ", "
                    End If
                    If Me.width_width <> "" Then
                        rtn_string += "width=" + Me.width_width + ", "
                    End If
                    If Me.width_center <> "" Then
                        rtn_string += "center=" + Me.width_center + ", "
                    End If
                    If Me.width_boundary <> "" Then
                        rtn_string += "boundary=" + Me.width_boundary + ", "
                    End If
                    ' closed is non-empty by default, so width mode normally ends with this
                    ' argument.
                    If Me.width_closed <> "" Then
                        rtn_string += "closed=" + Me.width_closed + ", "
                    End If
                End If

                ' Shared by every mode: removes the final separator, or the one after the column
                ' when no options are set, before the closing parenthesis is added.
                If rtn_string.EndsWith(", ") Then
                    rtn_string = rtn_string.Substring(0, rtn_string.Length - 2)
                End If
                rtn_string += ")" + vbCrLf
                Return rtn_string
            End Get
        End Property

    End Class

End Class
