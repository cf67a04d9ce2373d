Imports System.Windows.Controls
Imports FastColoredTextBoxNS
Imports System.Text.RegularExpressions

''' <summary>
''' Query panel for one data_sql object: it shows the object's saved SQL and writes every edit back
''' to it, offering SQLite keywords, functions and dataset names and columns as completions.
''' </summary>
Public Class prop_data_sql
    ''' <summary>
    ''' Shows a data_sql object's saved SQL in a FastColoredTextBox and copies each edit back to
    ''' that object. The first Loaded event builds an autocomplete menu from a fixed list of SQLite
    ''' words plus the names and columns of the application's datasets, then puts CurrentObject.sql
    ''' into the editor. After that, the TextChanged handler writes the editor text back, but only
    ''' once firstLoad is False. The caller must set CurrentObject before the control loads, because
    ''' both handlers use it without a null check. The firstLoad flag is the only state that orders
    ''' the two handlers.
    ''' </summary>
    Public CurrentObject As DataProcClass.data_sql

    ''' <summary>
    ''' Stays True until the first Loaded run is done. WPF can raise Loaded again each time the
    ''' control re-enters the visual tree, and this flag keeps the menu from being rebuilt and the
    ''' editor text from being reloaded. It also keeps TextChanged from writing to CurrentObject
    ''' before the saved text is in the editor.
    ''' </summary>
    Private firstLoad As Boolean = True

    ''' <summary>
    ''' InitializeComponent creates myEditor from the XAML and wires its TextChanged handler, so it
    ''' must run before Loaded touches the editor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' All setup happens only on the first Loaded. Datasets added later are not offered as
    ''' completions in this instance of the panel.
    ''' </summary>
    Private Sub prop_data_sql_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' Every later Loaded event skips the whole block, including reloading the text. The block
        ' clears firstLoad at its end whether or not the Try succeeds.
        If firstLoad Then
            ' Any exception while building the menu lands in the empty Catch, and the editor is
            ' left without completions. Execution then continues after End Try, so the saved text
            ' is still loaded.
            Try
                If firstLoad Then
                    ' The constructor binds the menu to myEditor. Because acm is a local, its
                    ' settings can only be set here, during this first run.
                    Dim acm As New AutocompleteMenu(myEditor)
                    ' The list collects fixed words first and dataset entries after, and
                    ' duplicates are removed only once, just before the list is handed to the
                    ' menu.
                    Dim items As New List(Of AutocompleteItem)

                    ' Uppercase entries are SQL keywords and lowercase entries are SQLite
                    ' functions. Some words appear in both spellings, such as GLOB and glob, so
                    ' either spelling is matched while typing.
                    items.Add(New AutocompleteItem("ABORT"))
                    ' Each item wraps one literal. Choosing it inserts that literal exactly as
                    ' written, casing included.
                    items.Add(New AutocompleteItem("abs"))
                    items.Add(New AutocompleteItem("ACTION"))
                    items.Add(New AutocompleteItem("ADD"))
                    items.Add(New AutocompleteItem("AFTER"))
                    items.Add(New AutocompleteItem("ALL"))
                    items.Add(New AutocompleteItem("ALTER"))
                    ' A multi-word entry such as ALTER TABLE is a single item, so choosing it
                    ' inserts the whole phrase at once.
                    items.Add(New AutocompleteItem("ALTER TABLE"))
                    items.Add(New AutocompleteItem("ANALYZE"))
                    items.Add(New AutocompleteItem("AND"))
                    items.Add(New AutocompleteItem("AS"))
                    items.Add(New AutocompleteItem("AS SELECT"))
                    items.Add(New AutocompleteItem("ASC"))
                    items.Add(New AutocompleteItem("ATTACH"))
                    items.Add(New AutocompleteItem("AUTOINCREMENT"))
                    items.Add(New AutocompleteItem("avg"))


                    items.Add(New AutocompleteItem("BEFORE"))
                    items.Add(New AutocompleteItem("BEGIN"))
                    items.Add(New AutocompleteItem("BETWEEN"))
                    items.Add(New AutocompleteItem("BIGINT"))
                    items.Add(New AutocompleteItem("BY"))

                    items.Add(New AutocompleteItem("CASCADE"))
                    items.Add(New AutocompleteItem("CASE"))
                    items.Add(New AutocompleteItem("CAST"))
                    items.Add(New AutocompleteItem("coalesce"))
                    items.Add(New AutocompleteItem("COLLATE"))
                    items.Add(New AutocompleteItem("COLUMN"))
                    items.Add(New AutocompleteItem("COMMIT"))
                    items.Add(New AutocompleteItem("CONFLICT"))
                    items.Add(New AutocompleteItem("CONSTRAINT"))
                    ' COUNT is listed in uppercase with the keywords, while the other aggregates,
                    ' such as avg, max and sum, are lowercase.
                    items.Add(New AutocompleteItem("COUNT"))
                    items.Add(New AutocompleteItem("CREATE"))
                    ' The trailing space belongs to the item text, so it is inserted along with
                    ' the words. The same applies to "instr " and "UNIQUE " further down.
                    items.Add(New AutocompleteItem("CREATE TABLE "))
                    items.Add(New AutocompleteItem("CREATE TABLE AS"))
                    items.Add(New AutocompleteItem("CREATE VIEW"))
                    items.Add(New AutocompleteItem("CROSS"))
                    items.Add(New AutocompleteItem("CROSS JOIN"))
                    items.Add(New AutocompleteItem("CURRENT_DATE"))
                    items.Add(New AutocompleteItem("CURRENT_TIME"))
                    items.Add(New AutocompleteItem("CURRENT_TIMESTAMP"))

                    items.Add(New AutocompleteItem("DATABASE"))
                    items.Add(New AutocompleteItem("date"))
                    items.Add(New AutocompleteItem("datetime"))
                    items.Add(New AutocompleteItem("DEFAULT"))
                    items.Add(New AutocompleteItem("DEFAULT VALUES"))
                    items.Add(New AutocompleteItem("DEFERRABLE"))
                    items.Add(New AutocompleteItem("DEFERRED"))
                    items.Add(New AutocompleteItem("DELETE"))
                    items.Add(New AutocompleteItem("DELETE FROM"))
                    items.Add(New AutocompleteItem("DESC"))
                    items.Add(New AutocompleteItem("DETACH"))
                    items.Add(New AutocompleteItem("DISTINCT"))
                    items.Add(New AutocompleteItem("DROP"))
                    items.Add(New AutocompleteItem("DROP INDEX"))
                    items.Add(New AutocompleteItem("DROP TABLE"))
                    items.Add(New AutocompleteItem("DROP VIEW"))

                    items.Add(New AutocompleteItem("EACH"))
                    items.Add(New AutocompleteItem("ELSE"))
                    items.Add(New AutocompleteItem("END"))
                    items.Add(New AutocompleteItem("ESCAPE"))
                    items.Add(New AutocompleteItem("EXCEPT"))
                    items.Add(New AutocompleteItem("EXCLUSIVE"))
                    items.Add(New AutocompleteItem("EXISTS"))
                    items.Add(New AutocompleteItem("EXPLAIN"))

                    items.Add(New AutocompleteItem("FAIL"))
                    items.Add(New AutocompleteItem("FOR"))
                    items.Add(New AutocompleteItem("FOREIGN"))
                    items.Add(New AutocompleteItem("FOREIGN KEY"))
                    items.Add(New AutocompleteItem("FROM"))
                    items.Add(New AutocompleteItem("FULL"))

                    items.Add(New AutocompleteItem("GLOB"))
                    items.Add(New AutocompleteItem("glob"))
                    items.Add(New AutocompleteItem("GROUP"))
                    items.Add(New AutocompleteItem("GROUP BY"))
                    items.Add(New AutocompleteItem("group_concat"))

                    items.Add(New AutocompleteItem("HAVING"))
                    items.Add(New AutocompleteItem("hex"))

                    items.Add(New AutocompleteItem("changes"))
                    items.Add(New AutocompleteItem("char"))
                    items.Add(New AutocompleteItem("CHECK"))
                    ' IF, IF EXISTS and IF NOT EXISTS are separate items, so a fragment such as IF
                    ' can bring up all three phrases together.
                    items.Add(New AutocompleteItem("IF"))
                    items.Add(New AutocompleteItem("IF EXISTS"))
                    items.Add(New AutocompleteItem("IF NOT EXISTS"))
                    items.Add(New AutocompleteItem("ifnull"))
                    items.Add(New AutocompleteItem("IGNORE"))
                    items.Add(New AutocompleteItem("IMMEDIATE"))
                    items.Add(New AutocompleteItem("IN"))
                    items.Add(New AutocompleteItem("INDEX"))
                    items.Add(New AutocompleteItem("INDEXED"))
                    items.Add(New AutocompleteItem("INDEXED BY"))
                    items.Add(New AutocompleteItem("INITIALLY"))
                    items.Add(New AutocompleteItem("INNER"))
                    items.Add(New AutocompleteItem("INNER JOIN"))
                    items.Add(New AutocompleteItem("INSERT"))
                    items.Add(New AutocompleteItem("INSERT OR"))
                    items.Add(New AutocompleteItem("INSTEAD"))
                    items.Add(New AutocompleteItem("instr "))
                    items.Add(New AutocompleteItem("INT"))
                    items.Add(New AutocompleteItem("INTEGER"))
                    items.Add(New AutocompleteItem("INTERSECT"))
                    items.Add(New AutocompleteItem("INTO"))
                    items.Add(New AutocompleteItem("IS"))
                    items.Add(New AutocompleteItem("IS NOT"))
                    items.Add(New AutocompleteItem("ISNULL"))

                    items.Add(New AutocompleteItem("JOIN"))

                    items.Add(New AutocompleteItem("julianday"))

                    items.Add(New AutocompleteItem("KEY"))

                    items.Add(New AutocompleteItem("last_insert_rowid"))
                    items.Add(New AutocompleteItem("LEFT"))
                    items.Add(New AutocompleteItem("LEFT JOIN"))
                    items.Add(New AutocompleteItem("LEFT OUTER JOIN"))
                    items.Add(New AutocompleteItem("length"))
                    items.Add(New AutocompleteItem("LIKE"))
                    items.Add(New AutocompleteItem("like"))
                    items.Add(New AutocompleteItem("likelihood"))
                    items.Add(New AutocompleteItem("likely"))
                    items.Add(New AutocompleteItem("LIMIT"))
                    items.Add(New AutocompleteItem("load_extension"))
                    items.Add(New AutocompleteItem("lower"))
                    items.Add(New AutocompleteItem("ltrim"))

                    items.Add(New AutocompleteItem("MATCH"))
                    items.Add(New AutocompleteItem("max"))
                    items.Add(New AutocompleteItem("min"))

                    items.Add(New AutocompleteItem("NATURAL"))
                    items.Add(New AutocompleteItem("NO"))
                    items.Add(New AutocompleteItem("NONE"))
                    items.Add(New AutocompleteItem("NOT"))
                    items.Add(New AutocompleteItem("NOT INDEXED"))
                    items.Add(New AutocompleteItem("NOTNULL"))
                    items.Add(New AutocompleteItem("NULL"))
                    items.Add(New AutocompleteItem("nullif"))
                    items.Add(New AutocompleteItem("NUMERIC"))

                    items.Add(New AutocompleteItem("OF"))
                    items.Add(New AutocompleteItem("OFFSET"))
                    items.Add(New AutocompleteItem("ON"))
                    items.Add(New AutocompleteItem("ON CONFLICT"))
                    items.Add(New AutocompleteItem("OR"))
                    items.Add(New AutocompleteItem("ORDER BY"))
                    items.Add(New AutocompleteItem("OUTER"))

                    items.Add(New AutocompleteItem("PLAN"))
                    items.Add(New AutocompleteItem("PRAGMA"))
                    items.Add(New AutocompleteItem("PRIMARY"))
                    items.Add(New AutocompleteItem("PRIMARY KEY"))
                    items.Add(New AutocompleteItem("PRIMARY KEY DESC"))
                    items.Add(New AutocompleteItem("printf"))

                    items.Add(New AutocompleteItem("QUERY"))
                    items.Add(New AutocompleteItem("quote"))

                    items.Add(New AutocompleteItem("RAISE"))
                    items.Add(New AutocompleteItem("random"))
                    items.Add(New AutocompleteItem("randomblob"))
                    items.Add(New AutocompleteItem("REAL"))
                    items.Add(New AutocompleteItem("RECURSIVE"))
                    items.Add(New AutocompleteItem("REFERENCES"))
                    items.Add(New AutocompleteItem("REGEXP"))
                    items.Add(New AutocompleteItem("REINDEX"))
                    items.Add(New AutocompleteItem("RELEASE"))
                    items.Add(New AutocompleteItem("RENAME"))
                    items.Add(New AutocompleteItem("REPLACE"))
                    items.Add(New AutocompleteItem("replace"))
                    items.Add(New AutocompleteItem("RESTRICT"))
                    items.Add(New AutocompleteItem("RIGHT"))
                    items.Add(New AutocompleteItem("ROLLBACK"))
                    items.Add(New AutocompleteItem("round"))
                    items.Add(New AutocompleteItem("ROW"))
                    items.Add(New AutocompleteItem("ROWID"))
                    items.Add(New AutocompleteItem("rtrim"))

                    items.Add(New AutocompleteItem("SAVEPOINT"))
                    items.Add(New AutocompleteItem("SELECT"))
                    items.Add(New AutocompleteItem("SELECT DISTINCT"))
                    items.Add(New AutocompleteItem("SET"))
                    items.Add(New AutocompleteItem("SHORT INTEGER"))
                    items.Add(New AutocompleteItem("soundex"))
                    items.Add(New AutocompleteItem("sqlite_compileoption_get"))
                    items.Add(New AutocompleteItem("sqlite_compileoption_used"))
                    items.Add(New AutocompleteItem("SQLITE_LIMIT_ATTACHED"))
                    items.Add(New AutocompleteItem("sqlite_source_id"))
                    items.Add(New AutocompleteItem("sqlite_version"))
                    items.Add(New AutocompleteItem("strftime"))
                    items.Add(New AutocompleteItem("substr"))
                    items.Add(New AutocompleteItem("sum"))

                    items.Add(New AutocompleteItem("TABLE"))
                    items.Add(New AutocompleteItem("TEMP"))
                    items.Add(New AutocompleteItem("TEMPORARY"))
                    items.Add(New AutocompleteItem("TEXT"))
                    items.Add(New AutocompleteItem("THEN"))
                    items.Add(New AutocompleteItem("time"))
                    items.Add(New AutocompleteItem("TO"))
                    items.Add(New AutocompleteItem("total"))
                    items.Add(New AutocompleteItem("total_changes"))
                    items.Add(New AutocompleteItem("TRANSACTION"))
                    items.Add(New AutocompleteItem("TRIGGER"))
                    items.Add(New AutocompleteItem("trim"))

                    items.Add(New AutocompleteItem("typeof"))

                    items.Add(New AutocompleteItem("unicode"))
                    items.Add(New AutocompleteItem("UNION"))
                    items.Add(New AutocompleteItem("UNIQUE "))
                    items.Add(New AutocompleteItem("unlikely"))
                    items.Add(New AutocompleteItem("UNSIGNED INTEGER"))
                    items.Add(New AutocompleteItem("UPDATE"))
                    items.Add(New AutocompleteItem("upper"))
                    items.Add(New AutocompleteItem("USING"))

                    items.Add(New AutocompleteItem("VACUUM"))
                    items.Add(New AutocompleteItem("VALUES"))
                    items.Add(New AutocompleteItem("VIEW"))
                    items.Add(New AutocompleteItem("VIRTUAL"))
                    items.Add(New AutocompleteItem("VIRTUAL TABLE"))

                    items.Add(New AutocompleteItem("WHEN"))
                    items.Add(New AutocompleteItem("WHERE"))
                    items.Add(New AutocompleteItem("WITH"))
                    items.Add(New AutocompleteItem("WITHOUT"))
                    items.Add(New AutocompleteItem("WITHOUT ROWID"))

                    items.Add(New AutocompleteItem("zeroblob"))

                    ' Only datasets whose Columns is not Nothing and not empty contribute. The
                    ' dataset name is added first, then each column name, all converted with CStr.
                    For I As Integer = 0 To My.Application.lst_DataSets.Count - 1
                        ' This null test must come before Columns.Count is read. Otherwise a
                        ' dataset with no Columns object would throw into the Catch, and the menu
                        ' would never be configured.
                        If Not IsNothing(My.Application.lst_DataSets(I).Columns) Then
                            If My.Application.lst_DataSets(I).Columns.Count > 0 Then
                                ' The name is added only after a non-empty column list is found.
                                ' For example, a dataset named Sales with columns Id and Total
                                ' adds the three items Sales, Id and Total, while a dataset with
                                ' zero columns adds nothing, not even its name.
                                items.Add(New AutocompleteItem(CStr(My.Application.lst_DataSets(I).Name)))
                                ' Column names are added on their own, with no dataset prefix. Two
                                ' datasets that both have a column called Id therefore each add a
                                ' plain Id item.
                                For J As Integer = 0 To My.Application.lst_DataSets(I).Columns.Count - 1
                                    items.Add(New AutocompleteItem(CStr(My.Application.lst_DataSets(I).Columns(J))))
                                Next
                            End If
                        End If
                    Next

                    ' Distinct is applied to AutocompleteItem objects. Which entries count as
                    ' duplicates depends on that type's equality, not on the text shown.
                    acm.Items.SetAutocompleteItems(items.Distinct.ToList)
                    ' The menu can appear after a single typed character.
                    acm.MinFragmentLength = 1
                    ' Delay in milliseconds before the menu shows.
                    acm.AppearInterval = 5
                    ' AutoSize lets the menu size itself to fit the items it lists.
                    acm.AutoSize = True
                    ' The colour comes from System.Drawing because the menu is a Windows Forms
                    ' component hosted in this WPF control, not a WPF element.
                    acm.HoveredColor = System.Drawing.Color.Yellow
                    ' In milliseconds: 50000 ms keeps an item's tooltip visible for 50 seconds.
                    acm.ToolTipDuration = 50000
                    ' This line is reached only when every step above succeeded. Setting it here,
                    ' before the editor text is assigned, decides whether the TextChanged raised
                    ' by that assignment writes back.
                    firstLoad = False
                End If
            Catch ex As Exception

            End Try
            ' FastColoredTextBox raises TextChanged when Text is assigned. If the Try finished,
            ' firstLoad is already False, and the handler stores this same text back into
            ' CurrentObject.sql. If the Try threw, firstLoad is still True and that write is
            ' skipped.
            myEditor.Text = CurrentObject.sql
            ' Cleared here as well, so the Catch path also ends the first load and later edits are
            ' saved.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Wired in the XAML rather than with Handles. Each change copies the whole editor text into
    ''' CurrentObject.sql, so the object always holds the latest query without a separate save step.
    ''' </summary>
    Private Sub myEditor_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs)
        ' No parsing or validation happens here. Whatever the editor holds, valid SQL or not,
        ' becomes CurrentObject.sql.
        If Not firstLoad Then
            ' Each change replaces the whole string, so CurrentObject.sql passes through every
            ' partial state of the query while it is being typed.
            CurrentObject.sql = myEditor.Text
        End If
   End Sub


End Class
