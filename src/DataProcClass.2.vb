' Builds R scripts that load a named dataset through a chain of source steps and report its shape
' back through a temporary text file. DataSet2.RCode wraps the RCode of each enabled entry of
' Objects in guard and error-handling code, then adds column renaming, a report line per step, a
' final cleanup or removal, and, when asked, a tab-separated preview of the first 200 rows;
' ExecuteInR hands that script to StreamInput. Each nested step class holds its settings, sets
' parent.Updated whenever one is assigned, and turns them into an R assignment to parent.Name,
' pasting most string settings into the call as R source rather than quoting them. Every read of
' DataSet2.RCode advances RunID and resets the counts in Info, so two reads give scripts that
' write to different files.
Imports System.Text.RegularExpressions

Partial Public Class DataProcClass

    Partial Public Class DataSet2


        ''' <summary>
        ''' Builds the full R script for this dataset from its steps. If anything throws while the
        ''' string is built, the empty Catch lets the getter end without a Return, so the caller
        ''' gets Nothing instead of a script.
        ''' </summary>
        Default Public ReadOnly Property RCode(ByVal Preview As Boolean) As String
            Get
                Try
                    ' Reading this property has a side effect: RunID goes up by one on every read,
                    ' so a preview build and a later run never share a report or preview file
                    ' name.
                    RunID = RunID + 1
                    ' The column lists and the size, row and column counts in Info are zeroed at
                    ' the start of every build, so anything reading them straight after sees empty
                    ' values.
                    Info.Final_Columns.Clear()
                    Info.Final_ColumnsDef.Clear()
                    Info.NColumns = 0
                    Info.NRows = 0
                    Info.Size = 0

                    ' The scripts' files live in one subfolder of the user's temp path, created on
                    ' first use.
                    Dim TempDirectory As String = IO.Path.Combine(IO.Path.GetTempPath(), "Norvetix")
                    If Not (System.IO.Directory.Exists(TempDirectory)) Then System.IO.Directory.CreateDirectory(TempDirectory)

                    ' RunID is part of the name, so each build writes to a new file. Backslashes
                    ' become forward slashes because the path is placed inside an R string
                    ' literal, where a backslash starts an escape. Example: m_Name "df" with RunID
                    ' 3 gives ".../Norvetix/df3.txt".
                    Dim pathX As String = IO.Path.Combine(TempDirectory, String.Concat(m_Name, RunID, ".txt")).Replace("\", "/")
                    ' After this delete the file exists only if the R side writes it during this
                    ' run.
                    If IO.File.Exists(pathX) Then IO.File.Delete(pathX)
                    ' out_x starts as a one-element vector holding an empty string, so the report
                    ' file's first line is blank and report lines follow it.
                    Dim cmd As String = "out_x <-""""" & vbCrLf
                    cmd = cmd & "file <-""" & pathX & """" & vbCrLf
                    ' The success flag starts TRUE so the first enabled step is allowed to run.
                    cmd = cmd & "is_ok_stgr<-TRUE" & vbCrLf

                    ' Steps are emitted in Objects order; a disabled step adds no code at all.
                    ' Each enabled step sits inside an if on the flag, so once one step fails,
                    ' none after it runs.
                    For i = 0 To Objects.Count - 1 Step 1
                        If Objects(i).IsEnabled Then
                            cmd = cmd & "if (is_ok_stgr==TRUE) {" & vbCrLf
                            ' The flag is cleared before the step's code, so it is TRUE again only
                            ' if that code ran to the end.
                            cmd = cmd & "is_ok_stgr<-FALSE" & vbCrLf
                            cmd = cmd & " tryCatch({" & vbCrLf
                            ' A line break follows the step code, so steps whose RCode has no
                            ' trailing newline (the city datasets) still end on their own line.
                            cmd = cmd & Objects(i).RCode & vbCrLf
                            cmd = cmd & "is_ok_stgr<<-TRUE" & vbCrLf
                            ' An error ends the step before is_ok_stgr<<-TRUE. Such a step counts
                            ' as failed, later steps are skipped, and the dataset is removed at the
                            ' end. Warnings and messages reach the console and the step goes on.
                            cmd = cmd & "}, error = function(c){stop(c)}) " & vbCrLf
                            ' The renaming and report section runs only after the step succeeded.
                            cmd = cmd & "if (is_ok_stgr==TRUE) {" & vbCrLf
                            ' This tryCatch has no handlers, so it only evaluates the block; an
                            ' error here still propagates.
                            cmd = cmd & "tryCatch({" & vbCrLf

                            ' Column names are made syntactic and unique, then dots become
                            ' underscores. Example: two columns named "a b" become "a.b" and
                            ' "a.b.1", then "a_b" and "a_b_1".
                            cmd = cmd & vbCrLf & "names(" & Name & ") <- gsub(""\\."", ""\\_"", make.names(names(" & Name & "), unique=TRUE))" & vbCrLf
                            ' A result that is not a data frame gets no report line, but the file
                            ' is still rewritten below.
                            cmd = cmd & "if (is.data.frame(" & m_Name & ")){" & vbCrLf
                            ' Collects one class name per column, the last of its classes (POSIXt
                            ' for a date-time, factor for an ordered factor). The transpose turns
                            ' each dataset column into a row, and the last column of that matrix is
                            ' taken. toString below joins them with ", ".
                            cmd = cmd & "stgr_x<-t(as.data.frame((as.list(sapply(" & m_Name & ",function(x) tail(class(x),1))))))" & vbCrLf
                            cmd = cmd & "stgr_x<-paste(toString(stgr_x[,ncol(stgr_x)]),sep="","")" & vbCrLf
                            ' Report line format, fields separated by ":" and names by "|".
                            ' Example: a 10-row dataset d with numeric a and character b, 1248
                            ' bytes, gives "Norvetix:DT:OK:d:1248:2:10:a|b:numeric, character".
                            cmd = cmd & "out_x<-c(out_x,paste( ""Norvetix:DT:OK:"", deparse(substitute(" & m_Name & ")),"":"", object.size(" & m_Name & "),"":"", ncol(" & m_Name & "),"":"", nrow(" & m_Name & "),"":"", paste(names(" & m_Name & "), collapse = ""|""),"":"", stgr_x, sep="""")) }" & vbCrLf
                            ' The file is rewritten after every successful step with all lines
                            ' gathered so far; with two enabled steps it holds the blank line and
                            ' two report lines.
                            cmd = cmd & "writeLines (out_x , file )" & vbCrLf
                            cmd = cmd & "})" & vbCrLf
                            cmd = cmd & "}" & vbCrLf
                            cmd = cmd & "}" & vbCrLf
                        End If
                    Next

                    ' Failure branch: some enabled step did not reach its end.
                    cmd = cmd & "if (is_ok_stgr==FALSE) {" & vbCrLf
                    ' rm takes the name as a string here; the exists check avoids an error when
                    ' the failing step never created the object.
                    cmd = cmd & "if(exists(""" & m_Name & """)) {rm(""" & m_Name & """)}" & vbCrLf
                    ' This marker goes to the console, not to the report file.
                    cmd = cmd & "print(""Norvetix:DTview:Error"")" & vbCrLf
                    cmd = cmd & "}" & vbCrLf

                    ' Success branch: only the helper variables are removed, and the report file
                    ' stays on disk.
                    cmd = cmd & "if (is_ok_stgr==TRUE) {" & vbCrLf
                    cmd = cmd & "if(exists(""stgr_x"")==T) rm(stgr_x)  " & vbCrLf
                    cmd = cmd & "if(exists(""out_x"")==T)  rm(out_x)" & vbCrLf
                    ' paste's default space separator puts a space after the prefix;
                    ' deparse(substitute(d)) at top level yields "d", so a dataset named d prints
                    ' "...:DT:OK: d".
                    cmd = cmd & "if(exists(""" & m_Name & """)==T) print(paste( ""Norvetix:DT:OK:"", deparse(substitute(" & m_Name & "))))" & vbCrLf
                    cmd = cmd & "}" & vbCrLf

                    ' The preview block is added only on request and only runs if every step
                    ' succeeded.
                    If Preview Then
                        ' The preview file is named like the report file but with the .prw
                        ' extension, e.g. df3.prw next to df3.txt.
                        Dim pathPrew As String = IO.Path.Combine(TempDirectory, String.Concat(m_Name, RunID, ".prw")).Replace("\", "/")
                        If IO.File.Exists(pathPrew) Then IO.File.Delete(pathPrew)
                        cmd = cmd & "if (is_ok_stgr==TRUE) {" & vbCrLf
                        ' At most the first 200 rows are written, tab-separated, without row names
                        ' or quoting, to the forward-slash preview path.
                        cmd = cmd & "if(exists(""" & m_Name & """)==T) tryCatch({write.table(head(" & m_Name & ", " & 200 & "), """ & pathPrew & """, sep=""\t"", row.names = FALSE, quote=FALSE)" & vbCrLf
                        ' The preview marker follows write.table in the same block, so it is
                        ' printed only when the write completed.
                        cmd = cmd & "print(paste( ""Norvetix:DTview:OK:"", deparse(substitute(" & m_Name & "))))})" & vbCrLf
                        cmd = cmd & "}" & vbCrLf
                    End If
                    Return cmd.ToString

                Catch ex As Exception

                End Try
            End Get
        End Property


        ''' <summary>
        ''' Sends the freshly built script to StreamInput; this read of RCode advances RunID like
        ''' any other.
        ''' </summary>
        Public Sub ExecuteInR(ByVal Preview As Boolean)
            StreamInput(RCode(Preview))
        End Sub

    End Class

    ''' <summary>
    ''' Step that assigns an object already present in the running R session to the dataset's name.
    ''' Like every step class below, it exposes IsEnabled and RCode, the members DataSet2.RCode
    ''' reads from each entry of Objects.
    ''' </summary>
    <Serializable()> _
    Public Class from_console
        ''' <summary>
        ''' Owning dataset: setters write parent.Updated and RCode reads parent.Name, so a Nothing
        ''' parent makes those throw.
        ''' </summary>
        Public parent As DataSet2
        ''' <summary>
        ''' Per-step info whose ToolTip is appended to the step's own tooltip text.
        ''' </summary>
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Holds R source, not a quoted name.
        ''' </summary>
        Private m_dataset As String = ""
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "data_terminal"
            End Get
        End Property
        ''' <summary>
        ''' Pack-style resource path to the step's icon.
        ''' </summary>
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/function/DataSet_FromR_32_2.png"
            End Get
        End Property

        ''' <summary>
        ''' DataSet2.RCode checks this to decide whether the step's code is emitted.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                ' Fixed description, a line break, then the tooltip held in Info.
                Return "Attach dataset from currently running R console by tiping its name." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Assigning sets parent.Updated even when the value is unchanged.
        ''' </summary>
        Public Property dataset As String
            Set(value As String)
                m_dataset = value
                parent.Updated = True
            End Set
            Get
                Return m_dataset
            End Get
        End Property
        ''' <summary>
        ''' Pasted as is after the assignment arrow. Example: Name "d" and dataset "mtcars" give
        ''' "d&lt;-mtcars".
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Return parent.Name & "<-" & dataset & vbCrLf
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Step that reads a delimited text file or inline text with read.table. Most string settings
    ''' are R source pasted straight into the call, so text values need their own R quotes; an empty
    ''' string leaves the argument out so read.table's default applies.
    ''' </summary>
    <Serializable()> _
    Public Class CSV
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' No initializer, so it starts as Nothing; VB compares Nothing equal to "", so an unset
        ''' file name omits file= from the call.
        ''' </summary>
        Private m_FileName As String
        Private m_IncludeHeader As Boolean = True
        ''' <summary>
        ''' Stored with its R quotes: this is the R literal "\t", which R reads as a tab.
        ''' </summary>
        Private m_ColumnsSeparator As String = """\t"""
        Private m_DecimalSeparator As String = """."""
        ''' <summary>
        ''' The R literal holds a double quote (escaped) and a single quote, so both are treated as
        ''' quote characters.
        ''' </summary>
        Private m_quote As String = """\""'"""
        Private m_CharacterToFactor As Boolean = True
        ''' <summary>
        ''' Quoted R literal, so R reads it as the text NA.
        ''' </summary>
        Private m_NAstring As String = """NA"""
        Private m_CutomNames As String = ""
        Private m_CutomClasses As String = ""
        ''' <summary>
        ''' Empty omits nrows, so read.table uses its own default.
        ''' </summary>
        Private m_ReadNrows As String = ""
        Private m_SkipNrows As String = ""
        Private m_CheckNames As Boolean = True
        Private m_Fill As Boolean = True
        Private m_StripWhite As Boolean = False
        Private m_SkipBlankLines As Boolean = True
        ''' <summary>
        ''' Empty omits comment.char, so read.table's own default applies.
        ''' </summary>
        Private m_CommentChar As String = ""
        ''' <summary>
        ''' Stored as the R literal "unknown", quotes included.
        ''' </summary>
        Private m_Encoding As String = """unknown"""
        Private m_SkipNull As Boolean = False
        ''' <summary>
        ''' Raw text, not R source: RCode quotes and escapes it before passing it as text=.
        ''' </summary>
        Private m_Text As String = ""
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "data_csv"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/function/Csv_32_2.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import data from CSV file." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property


        ''' <summary>
        ''' Pasted raw after file=, so it must carry its R quotes, e.g. "C:/data/x.csv" in double
        ''' quotes; like every setter in this class, assigning sets parent.Updated even when the
        ''' value is unchanged.
        ''' </summary>
        Public Property FileName As String
            Set(value As String)
                m_FileName = value
                parent.Updated = True
            End Set
            Get
                Return m_FileName
            End Get
        End Property

        Public Property IncludeHeader As Boolean
            Set(value As Boolean)
                m_IncludeHeader = value
                parent.Updated = True
            End Set
            Get
                Return m_IncludeHeader
            End Get
        End Property
        Public Property ColumnsSeparator As String
            Set(value As String)
                m_ColumnsSeparator = value
                parent.Updated = True
            End Set
            Get
                Return m_ColumnsSeparator
            End Get
        End Property

        Public Property DecimalSeparator As String
            Set(value As String)
                m_DecimalSeparator = value
                parent.Updated = True
            End Set
            Get
                Return m_DecimalSeparator
            End Get
        End Property

        ''' <summary>
        ''' An empty value still writes quote= with an empty R string, unlike the other empty
        ''' strings, which drop their argument.
        ''' </summary>
        Public Property quote As String
            Set(value As String)
                m_quote = value
                parent.Updated = True
            End Set
            Get
                Return m_quote
            End Get
        End Property

        ''' <summary>
        ''' Written straight into read.table's as.is argument.
        ''' </summary>
        Public Property CharacterToFactor As Boolean
            Set(value As Boolean)
                m_CharacterToFactor = value
                parent.Updated = True
            End Set
            Get
                Return m_CharacterToFactor
            End Get
        End Property

        Public Property NAstring As String
            Set(value As String)
                m_NAstring = value
                parent.Updated = True
            End Set
            Get
                Return m_NAstring
            End Get
        End Property

        ''' <summary>
        ''' R source for col.names, such as c("id","value").
        ''' </summary>
        Public Property CustomNames As String
            Set(value As String)
                m_CutomNames = value
                parent.Updated = True
            End Set
            Get
                Return m_CutomNames
            End Get
        End Property

        ''' <summary>
        ''' R source for colClasses, e.g. a c(...) vector of class names.
        ''' </summary>
        Public Property CutomClasses As String
            Set(value As String)
                m_CutomClasses = value
                parent.Updated = True
            End Set
            Get
                Return m_CutomClasses
            End Get
        End Property

        ''' <summary>
        ''' Pasted as an R number; empty leaves nrows out.
        ''' </summary>
        Public Property ReadNrows As String
            Set(value As String)
                m_ReadNrows = value
                parent.Updated = True
            End Set
            Get
                Return m_ReadNrows
            End Get
        End Property

        ''' <summary>
        ''' Pasted as an R number; empty leaves skip out.
        ''' </summary>
        Public Property SkipNrows As String
            Set(value As String)
                m_SkipNrows = value
                parent.Updated = True
            End Set
            Get
                Return m_SkipNrows
            End Get
        End Property
        Public Property CheckNames As Boolean
            Set(value As Boolean)
                m_CheckNames = value
                parent.Updated = True
            End Set
            Get
                Return m_CheckNames
            End Get
        End Property

        Public Property Fill As Boolean
            Set(value As Boolean)
                m_Fill = value
                parent.Updated = True
            End Set
            Get
                Return m_Fill
            End Get
        End Property

        Public Property StripWhite As Boolean
            Set(value As Boolean)
                m_StripWhite = value
                parent.Updated = True
            End Set
            Get
                Return m_StripWhite
            End Get
        End Property

        Public Property SkipBlankLines As Boolean
            Set(value As Boolean)
                m_SkipBlankLines = value
                parent.Updated = True
            End Set
            Get
                Return m_SkipBlankLines
            End Get
        End Property

        Public Property CommentChar As String
            Set(value As String)
                m_CommentChar = value
                parent.Updated = True
            End Set
            Get
                Return m_CommentChar
            End Get
        End Property

        Public Property Encoding As String
            Set(value As String)
                m_Encoding = value
                parent.Updated = True
            End Set
            Get
                Return m_Encoding
            End Get
        End Property


        Public Property SkipNull As Boolean
            Set(value As Boolean)
                m_SkipNull = value
                parent.Updated = True
            End Set
            Get
                Return m_SkipNull
            End Get
        End Property

        ''' <summary>
        ''' Raw inline data; when set, read.table parses it instead of a file.
        ''' </summary>
        Public Property _Text As String
            Set(value As String)
                m_Text = value
                parent.Updated = True
            End Set
            Get
                Return m_Text
            End Get
        End Property

        ''' <summary>
        ''' Emits arguments in a fixed order and trims the last ", ". Example with Name "d",
        ''' FileName "x.csv" in R quotes and all other defaults: d&lt;- read.table(file="x.csv",
        ''' header=TRUE, sep= "\t", dec= ".", quote= "\"'", as.is=TRUE, na.strings= "NA",
        ''' check.names=TRUE, fill=TRUE, strip.white=FALSE, blank.lines.skip=TRUE,
        ''' encoding="unknown", skipNul=FALSE).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                cmd = parent.Name & "<- read.table("

                If Not (FileName = "") Then
                    cmd = cmd & "file=" & Me.FileName & ", "
                End If

                ' header is always written, so the call always ends in ", " before the trim below.
                If IncludeHeader = True Then
                    cmd = cmd & "header=TRUE, "
                Else
                    cmd = cmd & "header=FALSE, "
                End If

                If Not (ColumnsSeparator = "") Then
                    cmd = cmd & "sep= " & ColumnsSeparator & ", "
                End If

                If Not (DecimalSeparator = "") Then
                    cmd = cmd & "dec= " & Me.DecimalSeparator & ", "
                End If


                If Not (quote = "") Then
                    cmd = cmd & "quote= " & quote & ", "
                Else
                    cmd = cmd & "quote= """", "
                End If

                If Not (CustomNames = "") Then
                    cmd = cmd & "col.names= " & Me.CustomNames & ", "
                End If

                If CharacterToFactor = True Then
                    cmd = cmd & "as.is=TRUE, "
                Else
                    cmd = cmd & "as.is=FALSE, "
                End If

                If Not (Me.NAstring = "") Then
                    cmd = cmd & "na.strings= " & Me.NAstring & ", "
                End If

                If Not (Me.CutomClasses = "") Then
                    cmd = cmd & "colClasses= " & Me.CutomClasses & ", "
                End If

                If Not (Me.ReadNrows = "") Then
                    cmd = cmd & "nrows= " & Me.ReadNrows & ", "
                End If

                If Not (Me.SkipNrows = "") Then
                    cmd = cmd & "skip= " & Me.SkipNrows & ", "
                End If

                If Me.CheckNames = True Then
                    cmd = cmd & "check.names=TRUE, "
                Else
                    cmd = cmd & "check.names=FALSE, "
                End If


                If Me.Fill = True Then
                    cmd = cmd & "fill=TRUE, "
                Else
                    cmd = cmd & "fill=FALSE, "
                End If

                If Me.StripWhite = True Then
                    cmd = cmd & "strip.white=TRUE, "
                Else
                    cmd = cmd & "strip.white=FALSE, "
                End If

                If Me.SkipBlankLines = True Then
                    cmd = cmd & "blank.lines.skip=TRUE, "
                Else
                    cmd = cmd & "blank.lines.skip=FALSE, "
                End If

                If Not (Me.CommentChar = "") Then
                    cmd = cmd & "comment.char=" & Me.CommentChar & ", "
                End If

                If Not (Me.Encoding = "") Then
                    cmd = cmd & "encoding=" & Me.Encoding & ", "
                End If


                If Me.SkipNull = True Then
                    cmd = cmd & "skipNul=TRUE, "
                Else
                    cmd = cmd & "skipNul=FALSE, "
                End If

                If Not (Me._Text = "") Then
                    ' _Text is wrapped in double quotes here, so unlike the other string fields it
                    ' holds raw text rather than an R literal; its backslashes and quotes are escaped.
                    cmd = cmd & "text= """ & Me._Text.Replace("\", "\\").Replace("""", "\""") & """, "
                End If

                ' Removes the separator left by the last argument so the call closes cleanly.
                If cmd.EndsWith(", ") Then
                    cmd = cmd.Substring(0, cmd.Length - 2)
                End If

                cmd = cmd & ")" & vbCrLf

                Return cmd
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Step whose RCode is R text typed by the user, passed through verbatim.
    ''' </summary>
    <Serializable()> _
    Public Class create
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_dataset As String = ""
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "data_create"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/function/CreateDataset_32_2.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Create dataset directly inside Norvetix." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Assigning sets parent.Updated even when the value is unchanged.
        ''' </summary>
        Public Property dataset As String
            Set(value As String)
                m_dataset = value
                parent.Updated = True

            End Set
            Get
                Return m_dataset
            End Get
        End Property


        ''' <summary>
        ''' names() is applied to the dataset right after this code, so the text needs to leave an
        ''' object with parent's name or that call errors. Empty text gives just a line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                If Not dataset = "" Then
                    cmd = dataset & vbCrLf
                Else
                    cmd = vbCrLf
                End If
                Return cmd
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Step that runs one SQL query through RODBC and assigns the result to the dataset's name.
    ''' </summary>
    <Serializable()> _
    Public Class Database
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_connectionString As String = ""
        Private m_SQLcommand As String = ""
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "data_database"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/function/Database_32_2.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import data from database via ODBC connection." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Raw ODBC connection string; RCode escapes it for the R literal.
        ''' </summary>
        Public Property connectionString As String
            Set(value As String)
                m_connectionString = value
                parent.Updated = True
            End Set
            Get
                Return m_connectionString
            End Get
        End Property

        ''' <summary>
        ''' Raw SQL, possibly spanning several lines; RCode flattens it onto one line.
        ''' </summary>
        Public Property SQLcommand As String
            Set(value As String)
                m_SQLcommand = value
                parent.Updated = True
            End Set
            Get
                Return m_SQLcommand
            End Get
        End Property

        ''' <summary>
        ''' Opens a connection, runs the query, closes the connection; all three are
        ''' package-qualified, so RODBC needs no attach.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                ' Double quotes become single quotes so the connection string can't close the
                ' surrounding R string literal, and backslashes (server\instance, paths) are doubled.
                cmd = cmd & "ch <- RODBC::odbcDriverConnect(""" & connectionString.Replace("\", "\\").Replace("""", "'") & """)" & vbCrLf
                ' CRLF pairs become spaces, then runs of two or more whitespace characters become
                ' one. Example: "SELECT *" CRLF "   FROM t" gives "SELECT * FROM t".
                Dim txt As String = System.Text.RegularExpressions.Regex.Replace(SQLcommand.Replace(vbCrLf, " ").ToString(), "\s{2,}", " ")
                ' Backslashes and double quotes are escaped for the R literal only; the database
                ' receives the SQL unchanged.
                txt = txt.Trim.Replace("\", "\\").Replace("""", "\""")
                ' paste with a single argument returns that string unchanged.
                cmd = cmd & parent.Name & " <- RODBC::sqlQuery(ch, paste(""" & txt & """))" & vbCrLf
                cmd = cmd & "RODBC::odbcClose(ch)" & vbCrLf
                Return cmd
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Step whose RCode is custom R import code typed by the user, passed through verbatim.
    ''' </summary>
    <Serializable()> _
    Public Class custom
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_dataset As String = ""
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "data_custom"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/function/CusomImport_32_2.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Create custom data import using R language." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Assigning sets parent.Updated even when the value is unchanged.
        ''' </summary>
        Public Property dataset As String
            Set(value As String)
                m_dataset = value
                parent.Updated = True

            End Set
            Get
                Return m_dataset
            End Get
        End Property

        ''' <summary>
        ''' Same pass-through as create: the text needs to leave an object named after parent, and
        ''' empty text gives a bare line break.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                If Not dataset = "" Then
                    cmd = dataset & vbCrLf
                Else
                    cmd = vbCrLf
                End If
                Return cmd
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Step that reads a worksheet with readxl::read_excel. String settings are R source pasted
    ''' into the call; empty ones leave their argument out.
    ''' </summary>
    <Serializable()> _
    Public Class excel
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' No initializer, so Nothing; it compares equal to "" and omits path=.
        ''' </summary>
        Private m_FileName As String
        Private m_Sheet As String = ""
        Private m_Range As String = ""
        Private m_ColNames As Boolean = True
        Private m_ColTypes As String = ""
        Private m_na As String = ""
        Private m_trim_ws As Boolean = True
        ''' <summary>
        ''' The integer 0 is converted to the string "0" on assignment.
        ''' </summary>
        Private m_skip As String = 0
        ''' <summary>
        ''' R's Inf, i.e. no row limit, pasted unquoted.
        ''' </summary>
        Private m_n_max As String = "Inf"
        ''' <summary>
        ''' Pasted as the R number 1000.
        ''' </summary>
        Private m_guess_max As String = "1000"
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "data_excel"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/Excel_32.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import data from Excel file." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property


        ''' <summary>
        ''' Pasted raw after path=, so it must include R quotes; assigning sets parent.Updated even
        ''' when the value is unchanged.
        ''' </summary>
        Public Property FileName As String
            Set(value As String)
                m_FileName = value
                parent.Updated = True

            End Set
            Get
                Return m_FileName
            End Get
        End Property


        ''' <summary>
        ''' Raw R source: a sheet name needs R quotes, a sheet position does not.
        ''' </summary>
        Public Property Sheet As String
            Set(value As String)
                m_Sheet = value
                parent.Updated = True

            End Set
            Get
                Return m_Sheet
            End Get
        End Property

        ''' <summary>
        ''' Raw R source, so a cell range such as A1:C10 needs R quotes.
        ''' </summary>
        Public Property Range As String
            Set(value As String)
                m_Range = value
                parent.Updated = True

            End Set
            Get
                Return m_Range
            End Get
        End Property


        Public Property ColNames As Boolean
            Set(value As Boolean)
                m_ColNames = value
                parent.Updated = True

            End Set
            Get
                Return m_ColNames
            End Get
        End Property


        ''' <summary>
        ''' R source for col_types, such as a quoted type or a c(...) vector.
        ''' </summary>
        Public Property ColTypes As String
            Set(value As String)
                m_ColTypes = value
                parent.Updated = True

            End Set
            Get
                Return m_ColTypes
            End Get
        End Property


        ''' <summary>
        ''' R source for na, such as a quoted string or a c(...) vector.
        ''' </summary>
        Public Property na As String
            Set(value As String)
                m_na = value
                parent.Updated = True

            End Set
            Get
                Return m_na
            End Get
        End Property


        Public Property trim_ws As Boolean
            Set(value As Boolean)
                m_trim_ws = value
                parent.Updated = True

            End Set
            Get
                Return m_trim_ws
            End Get
        End Property


        ''' <summary>
        ''' Empty leaves skip out, so read_excel uses its own default.
        ''' </summary>
        Public Property skip As String
            Set(value As String)
                m_skip = value
                parent.Updated = True

            End Set
            Get
                Return m_skip
            End Get
        End Property


        Public Property n_max As String
            Set(value As String)
                m_n_max = value
                parent.Updated = True

            End Set
            Get
                Return m_n_max
            End Get
        End Property


        Public Property guess_max As String
            Set(value As String)
                m_guess_max = value
                parent.Updated = True

            End Set
            Get
                Return m_guess_max
            End Get
        End Property


        ''' <summary>
        ''' Example with Name "d", FileName "x.xlsx" in R quotes and the defaults: d&lt;-
        ''' readxl::read_excel(path="x.xlsx", col_names=TRUE, trim_ws=TRUE, skip=0, n_max=Inf,
        ''' guess_max=1000).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                cmd = parent.Name & "<- readxl::read_excel("

                If Not (FileName = "") Then
                    cmd = cmd & "path=" & Me.FileName & ", "
                End If

                If Not (Me.Sheet = "") Then
                    cmd = cmd & "sheet=" & Me.Sheet & ", "
                End If

                If Not (Me.Range = "") Then
                    cmd = cmd & "range=" & Me.Range & ", "
                End If

                If Me.ColNames = True Then
                    cmd = cmd & "col_names=TRUE, "
                Else
                    cmd = cmd & "col_names=FALSE, "
                End If

                If Not (Me.ColTypes = "") Then
                    cmd = cmd & "col_types=" & Me.ColTypes & ", "
                End If

                If Not (Me.na = "") Then
                    cmd = cmd & "na= " & Me.na & ", "
                End If

                If Me.trim_ws = True Then
                    cmd = cmd & "trim_ws=TRUE, "
                Else
                    cmd = cmd & "trim_ws=FALSE, "
                End If

                If Not (Me.skip = "") Then
                    cmd = cmd & "skip=" & Me.skip & ", "
                End If

                If Not (Me.n_max = "") Then
                    cmd = cmd & "n_max=" & Me.n_max & ", "
                End If

                If Not (Me.guess_max = "") Then
                    cmd = cmd & "guess_max=" & Me.guess_max & ", "
                End If

                ' col_names and trim_ws are always written, so there is always a trailing ", " to
                ' trim.
                If cmd.EndsWith(", ") Then
                    cmd = cmd.Substring(0, cmd.Length - 2)
                End If

                cmd = cmd & ")" & vbCrLf

                Return cmd
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Step that reads a dBase file with foreign::read.dbf.
    ''' </summary>
    <Serializable()> _
    Public Class dbf
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' No initializer, so Nothing; it compares equal to "" and leaves out the file argument.
        ''' </summary>
        Private m_FileName As String
        Private m_as_is As Boolean = True
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Return "data_dbf"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_dbf.png"
            End Get
        End Property


        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import data from dbf file." & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property


        ''' <summary>
        ''' Pasted raw as the first positional argument, so it must include R quotes; assigning sets
        ''' parent.Updated even when the value is unchanged.
        ''' </summary>
        Public Property FileName As String
            Set(value As String)
                m_FileName = value
                parent.Updated = True
            End Set
            Get
                Return m_FileName
            End Get
        End Property


        Public Property as_is As Boolean
            Set(value As Boolean)
                m_as_is = value
                parent.Updated = True
            End Set
            Get
                Return m_as_is
            End Get
        End Property

        ''' <summary>
        ''' Example: FileName "x.dbf" in R quotes with as_is True gives d&lt;-
        ''' foreign::read.dbf("x.dbf", as.is=TRUE).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                cmd = parent.Name & "<- foreign::read.dbf("

                If Not (FileName = "") Then
                    cmd = cmd & FileName & ", "
                End If

                ' as.is is always written, so the trim below always has a ", " to remove.
                If as_is = True Then
                    cmd = cmd & "as.is=TRUE, "
                Else
                    cmd = cmd & "as.is=FALSE, "
                End If

                If cmd.EndsWith(", ") Then
                    cmd = cmd.Substring(0, cmd.Length - 2)
                End If

                cmd = cmd & ")" & vbCrLf

                Return cmd
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Step that copies the maps package's us.cities data frame to the dataset's name.
    ''' </summary>
    <Serializable()> _
    Public Class us_cities
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "data_us_cities"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_map.png"
            End Get
        End Property


        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import dataset that contais US Cities" & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' No trailing line break; DataSet2.RCode adds one after every step's code.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Return parent.Name & " <- maps::us.cities"
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Step that copies maps::world.cities to the dataset's name.
    ''' </summary>
    <Serializable()> _
    Public Class world_cities
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "data_world_cities"
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_map.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import dataset that contais World cities" & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' No trailing line break; the wrapper adds it.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Return parent.Name & " <- maps::world.cities"
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Step that copies maps::canada.cities to the dataset's name.
    ''' </summary>
    <Serializable()> _
    Public Class canada_cities
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return "data_canada_cities"
            End Get
        End Property

        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_map.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import dataset that contais Canada Cities" & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' No trailing line break; the wrapper adds it.
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Return parent.Name & " <- maps::canada.cities"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Step that builds a region outline data set from a named map with map_data.
    ''' </summary>
    <Serializable()> _
    Public Class maps
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        Private m_Map As String = ""
        Private m_SelectedRegions As String = ""

        Public Sub New(par As DataSet2)
            parent = par
        End Sub

        Property Info As DataSetInfo
            Set(value As DataSetInfo)
                m_Info = value
            End Set
            Get
                Return m_Info
            End Get
        End Property
        ''' <summary>
        ''' Includes the chosen map, so Map "world" gives "data_maps_world".
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Return "data_maps_" & Map
            End Get
        End Property
        Public ReadOnly Property Image As String
            Get
                Return "/Norvetix;component/Images/data/data_map.png"
            End Get
        End Property

        Public Property IsEnabled As Boolean
            Set(value As Boolean)
                m_IsEnabled = True
            End Set
            Get
                Return m_IsEnabled
            End Get
        End Property
        Public ReadOnly Property ToolTip As String
            Get
                Return "Import map dataset" & ControlChars.NewLine & Info.ToolTip
            End Get
        End Property

        ''' <summary>
        ''' Bare map name; RCode puts the R quotes around it.
        ''' </summary>
        Public Property Map As String
            Set(value As String)
                m_Map = value
                parent.Updated = True
            End Set
            Get
                Return m_Map
            End Get
        End Property


        ''' <summary>
        ''' Raw R source for regions, e.g. a quoted name or a c(...) vector; empty leaves regions
        ''' out.
        ''' </summary>
        Public Property SelectedRegions As String
            Set(value As String)
                m_SelectedRegions = value
                parent.Updated = True
            End Set
            Get
                Return m_SelectedRegions
            End Get
        End Property


        ''' <summary>
        ''' Example: Name "d", Map "state", SelectedRegions c("texas") give d  &lt;-
        ''' map_data("state", regions= c("texas")).
        ''' </summary>
        Public ReadOnly Property RCode As String
            Get
                Dim cmd As String = ""
                ' suppressMessages keeps the package startup text out of the console.
                cmd = "suppressMessages(require(maps))" & vbCrLf
                ' map_data is called unqualified, so it has to resolve in the session's search
                ' path.
                cmd = cmd & parent.Name & "  <- map_data(""" & Map & """, "
                If Not SelectedRegions = "" Then
                    cmd = cmd & "regions= " & Me.SelectedRegions & ", "
                End If

                ' With no regions the call is still followed by ", " after the map name; trimming
                ' gives map_data("state").
                If cmd.EndsWith(", ") Then
                    cmd = cmd.Substring(0, cmd.Length - 2)
                End If

                cmd = cmd & ")" & vbCrLf

                Return cmd
            End Get
        End Property


    End Class

    <Serializable()> _
    Partial Public Class data_sql
        ''' <summary>
        ''' Owning dataset, set by the constructor.
        ''' </summary>
        Public parent As DataSet2
        Private m_Info As New DataProcClass.DataSetInfo
        Private m_IsEnabled As Boolean = True
        ''' <summary>
        ''' Starts empty.
        ''' </summary>
        Private m_sql As String = ""


        ''' <summary>
        ''' Only stores the owning dataset.
        ''' </summary>
        Public Sub New(par As DataSet2)
            parent = par
        End Sub

    End Class
End Class
