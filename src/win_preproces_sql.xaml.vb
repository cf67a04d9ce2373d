' A dialog window where SQL text is edited in a FastColoredTextBox, with completion suggestions
' offered while typing. On its first Loaded event it attaches an AutocompleteMenu to myEditor. The
' menu is filled with a fixed list of SQL keywords and function names, followed by the name and
' column names of every entry in My.Application.lst_DataSets that has at least one column. The two
' button handlers record in isApply whether the window was closed by the applying button or the
' other one, and then close it. isApply is public so its value can be read once the window has
' closed.
Imports FastColoredTextBoxNS

''' <summary>
''' Code-behind for the window. Only the FirstLoad flag links the Loaded handler to later events,
''' and only isApply carries a result out of the window.
''' </summary>
Class win_Preproces_SQL
    ''' <summary>
    ''' Outcome of the dialog. It starts as False and is changed only by the two button handlers, so
    ''' closing the window any other way leaves it False.
    ''' </summary>
    Public isApply As Boolean = False
    ''' <summary>
    ''' Guards the one-time autocomplete setup. A WPF element can raise Loaded more than once, and
    ''' without this flag each Loaded would attach another menu and rebuild the list.
    ''' </summary>
    Private FirstLoad As Boolean = True
    ''' <summary>
    ''' Builds the suggestion list and attaches it to the editor, but only on the first successful
    ''' load. Any exception inside the block is caught and ignored, so the window still opens even
    ''' if setup fails part way.
    ''' </summary>
    Private Sub win_Preproces_SQL_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            ' FirstLoad is cleared only as the last statement of this block. If an exception is
            ' thrown earlier, the flag stays True and the setup runs again on the next Loaded
            ' event.
            If FirstLoad Then
                ' Constructing the menu with myEditor binds it to that editor. Nothing further is
                ' needed to connect them beyond filling its items below.
                Dim ServerData = New AutocompleteMenu(myEditor)
                ' Accumulates every suggestion in one list, which is handed to the menu in a
                ' single call once all entries have been added.
                Dim colList = New List(Of AutocompleteItem)
                ' The fixed entries are SQL keywords in upper case, multi-word phrases, and
                ' function names in lower case. Entries are inserted exactly as written, so the
                ' case shown is the case that lands in the editor.
                colList.Add(New AutocompleteItem("ABORT"))
                colList.Add(New AutocompleteItem("abs"))
                colList.Add(New AutocompleteItem("ACTION"))
                colList.Add(New AutocompleteItem("ADD"))
                colList.Add(New AutocompleteItem("AFTER"))
                colList.Add(New AutocompleteItem("ALL"))
                colList.Add(New AutocompleteItem("ALTER"))
                colList.Add(New AutocompleteItem("ALTER TABLE"))
                colList.Add(New AutocompleteItem("ANALYZE"))
                colList.Add(New AutocompleteItem("AND"))
                colList.Add(New AutocompleteItem("AS"))
                colList.Add(New AutocompleteItem("AS SELECT"))
                colList.Add(New AutocompleteItem("ASC"))
                colList.Add(New AutocompleteItem("ATTACH"))
                colList.Add(New AutocompleteItem("AUTOINCREMENT"))
                colList.Add(New AutocompleteItem("avg"))

                colList.Add(New AutocompleteItem("BEFORE"))
                colList.Add(New AutocompleteItem("BEGIN"))
                colList.Add(New AutocompleteItem("BETWEEN"))
                colList.Add(New AutocompleteItem("BIGINT"))
                colList.Add(New AutocompleteItem("BY"))
                colList.Add(New AutocompleteItem("CASCADE"))
                colList.Add(New AutocompleteItem("CASE"))
                colList.Add(New AutocompleteItem("CAST"))
                colList.Add(New AutocompleteItem("coalesce"))
                colList.Add(New AutocompleteItem("COLLATE"))
                colList.Add(New AutocompleteItem("COLUMN"))
                colList.Add(New AutocompleteItem("COMMIT"))
                colList.Add(New AutocompleteItem("CONFLICT"))
                colList.Add(New AutocompleteItem("CONSTRAINT"))
                colList.Add(New AutocompleteItem("COUNT"))
                colList.Add(New AutocompleteItem("CREATE"))
                ' Each entry is inserted verbatim, so one written with a trailing space, like this
                ' one, also inserts that space after the words.
                colList.Add(New AutocompleteItem("CREATE TABLE "))
                colList.Add(New AutocompleteItem("CREATE TABLE AS"))
                colList.Add(New AutocompleteItem("CREATE VIEW"))
                colList.Add(New AutocompleteItem("CROSS"))
                colList.Add(New AutocompleteItem("CROSS JOIN"))
                colList.Add(New AutocompleteItem("CURRENT_DATE"))
                colList.Add(New AutocompleteItem("CURRENT_TIME"))
                colList.Add(New AutocompleteItem("CURRENT_TIMESTAMP"))
                colList.Add(New AutocompleteItem("DATABASE"))
                colList.Add(New AutocompleteItem("date"))
                colList.Add(New AutocompleteItem("datetime"))
                colList.Add(New AutocompleteItem("DEFAULT"))
                colList.Add(New AutocompleteItem("DEFAULT VALUES"))
                colList.Add(New AutocompleteItem("DEFERRABLE"))
                colList.Add(New AutocompleteItem("DEFERRED"))
                colList.Add(New AutocompleteItem("DELETE"))
                colList.Add(New AutocompleteItem("DELETE FROM"))
                colList.Add(New AutocompleteItem("DESC"))
                colList.Add(New AutocompleteItem("DETACH"))
                colList.Add(New AutocompleteItem("DISTINCT"))
                colList.Add(New AutocompleteItem("DROP"))
                colList.Add(New AutocompleteItem("DROP INDEX"))
                colList.Add(New AutocompleteItem("DROP TABLE"))
                colList.Add(New AutocompleteItem("DROP VIEW"))
                colList.Add(New AutocompleteItem("EACH"))
                colList.Add(New AutocompleteItem("ELSE"))
                colList.Add(New AutocompleteItem("END"))
                colList.Add(New AutocompleteItem("ESCAPE"))
                colList.Add(New AutocompleteItem("EXCEPT"))

                colList.Add(New AutocompleteItem("EXCLUSIVE"))
                colList.Add(New AutocompleteItem("EXISTS"))
                colList.Add(New AutocompleteItem("EXPLAIN"))
                colList.Add(New AutocompleteItem("FAIL"))
                colList.Add(New AutocompleteItem("FOR"))
                colList.Add(New AutocompleteItem("FOREIGN"))
                colList.Add(New AutocompleteItem("FOREIGN KEY"))
                colList.Add(New AutocompleteItem("FROM"))
                colList.Add(New AutocompleteItem("FULL"))
                ' Entries that differ only in case, such as GLOB and glob, are separate items.
                ' Both can appear in the menu, and each one inserts its own spelling.
                colList.Add(New AutocompleteItem("GLOB"))
                colList.Add(New AutocompleteItem("glob"))
                colList.Add(New AutocompleteItem("GROUP"))
                colList.Add(New AutocompleteItem("GROUP BY"))
                colList.Add(New AutocompleteItem("group_concat"))
                colList.Add(New AutocompleteItem("HAVING"))
                colList.Add(New AutocompleteItem("hex"))
                colList.Add(New AutocompleteItem("changes"))
                colList.Add(New AutocompleteItem("char"))
                colList.Add(New AutocompleteItem("CHECK"))
                colList.Add(New AutocompleteItem("IF"))
                colList.Add(New AutocompleteItem("IF EXISTS"))
                colList.Add(New AutocompleteItem("IF NOT EXISTS"))
                colList.Add(New AutocompleteItem("ifnull"))
                colList.Add(New AutocompleteItem("IGNORE"))
                colList.Add(New AutocompleteItem("IMMEDIATE"))
                colList.Add(New AutocompleteItem("IN"))
                colList.Add(New AutocompleteItem("INDEX"))
                colList.Add(New AutocompleteItem("INDEXED"))
                colList.Add(New AutocompleteItem("INDEXED BY"))
                colList.Add(New AutocompleteItem("INITIALLY"))
                colList.Add(New AutocompleteItem("INNER"))
                colList.Add(New AutocompleteItem("INNER JOIN"))
                colList.Add(New AutocompleteItem("INSERT"))
                colList.Add(New AutocompleteItem("INSERT OR"))
                colList.Add(New AutocompleteItem("INSTEAD"))
                colList.Add(New AutocompleteItem("instr "))
                colList.Add(New AutocompleteItem("INT"))
                colList.Add(New AutocompleteItem("INTEGER"))
                colList.Add(New AutocompleteItem("INTERSECT"))
                colList.Add(New AutocompleteItem("INTO"))
                colList.Add(New AutocompleteItem("IS"))
                colList.Add(New AutocompleteItem("IS NOT"))
                colList.Add(New AutocompleteItem("ISNULL"))
                colList.Add(New AutocompleteItem("JOIN"))
                colList.Add(New AutocompleteItem("julianday"))
                colList.Add(New AutocompleteItem("KEY"))
                colList.Add(New AutocompleteItem("last_insert_rowid"))
                colList.Add(New AutocompleteItem("LEFT"))
                colList.Add(New AutocompleteItem("LEFT JOIN"))
                colList.Add(New AutocompleteItem("LEFT OUTER JOIN"))
                colList.Add(New AutocompleteItem("length"))
                colList.Add(New AutocompleteItem("LIKE"))
                colList.Add(New AutocompleteItem("like"))
                colList.Add(New AutocompleteItem("likelihood"))
                colList.Add(New AutocompleteItem("likely"))
                colList.Add(New AutocompleteItem("LIMIT"))
                colList.Add(New AutocompleteItem("load_extension"))
                colList.Add(New AutocompleteItem("lower"))
                colList.Add(New AutocompleteItem("ltrim"))
                colList.Add(New AutocompleteItem("MATCH"))
                colList.Add(New AutocompleteItem("max"))
                colList.Add(New AutocompleteItem("min"))
                colList.Add(New AutocompleteItem("NATURAL"))
                colList.Add(New AutocompleteItem("NO"))
                colList.Add(New AutocompleteItem("NONE"))
                colList.Add(New AutocompleteItem("NOT"))
                colList.Add(New AutocompleteItem("NOT INDEXED"))
                colList.Add(New AutocompleteItem("NOTNULL"))
                colList.Add(New AutocompleteItem("NULL"))
                colList.Add(New AutocompleteItem("nullif"))
                colList.Add(New AutocompleteItem("NUMERIC"))
                colList.Add(New AutocompleteItem("OF"))
                colList.Add(New AutocompleteItem("OFFSET"))
                colList.Add(New AutocompleteItem("ON"))
                colList.Add(New AutocompleteItem("ON CONFLICT"))
                colList.Add(New AutocompleteItem("OR"))

                colList.Add(New AutocompleteItem("ORDER BY"))
                colList.Add(New AutocompleteItem("OUTER"))
                colList.Add(New AutocompleteItem("PLAN"))
                colList.Add(New AutocompleteItem("PRAGMA"))
                colList.Add(New AutocompleteItem("PRIMARY"))
                colList.Add(New AutocompleteItem("PRIMARY KEY"))
                colList.Add(New AutocompleteItem("PRIMARY KEY DESC"))
                colList.Add(New AutocompleteItem("printf"))
                colList.Add(New AutocompleteItem("QUERY"))
                colList.Add(New AutocompleteItem("quote"))
                colList.Add(New AutocompleteItem("RAISE"))
                colList.Add(New AutocompleteItem("random"))
                colList.Add(New AutocompleteItem("randomblob"))
                colList.Add(New AutocompleteItem("REAL"))
                colList.Add(New AutocompleteItem("RECURSIVE"))
                colList.Add(New AutocompleteItem("REFERENCES"))
                colList.Add(New AutocompleteItem("REGEXP"))
                colList.Add(New AutocompleteItem("REINDEX"))
                colList.Add(New AutocompleteItem("RELEASE"))
                colList.Add(New AutocompleteItem("RENAME"))
                colList.Add(New AutocompleteItem("REPLACE"))
                colList.Add(New AutocompleteItem("replace"))
                colList.Add(New AutocompleteItem("RESTRICT"))
                colList.Add(New AutocompleteItem("RIGHT"))
                colList.Add(New AutocompleteItem("ROLLBACK"))
                colList.Add(New AutocompleteItem("round"))
                colList.Add(New AutocompleteItem("ROW"))
                colList.Add(New AutocompleteItem("ROWID"))
                colList.Add(New AutocompleteItem("rtrim"))
                colList.Add(New AutocompleteItem("SAVEPOINT"))
                colList.Add(New AutocompleteItem("SELECT"))
                colList.Add(New AutocompleteItem("SELECT DISTINCT"))
                colList.Add(New AutocompleteItem("SET"))
                colList.Add(New AutocompleteItem("SHORT INTEGER"))
                colList.Add(New AutocompleteItem("soundex"))
                colList.Add(New AutocompleteItem("sqlite_compileoption_get"))
                colList.Add(New AutocompleteItem("sqlite_compileoption_used"))
                colList.Add(New AutocompleteItem("SQLITE_LIMIT_ATTACHED"))
                colList.Add(New AutocompleteItem("sqlite_source_id"))
                colList.Add(New AutocompleteItem("sqlite_version"))
                colList.Add(New AutocompleteItem("strftime"))
                colList.Add(New AutocompleteItem("substr"))
                colList.Add(New AutocompleteItem("sum"))
                colList.Add(New AutocompleteItem("TABLE"))
                colList.Add(New AutocompleteItem("TEMP"))
                colList.Add(New AutocompleteItem("TEMPORARY"))
                colList.Add(New AutocompleteItem("TEXT"))
                colList.Add(New AutocompleteItem("THEN"))
                colList.Add(New AutocompleteItem("time"))
                colList.Add(New AutocompleteItem("TO"))
                colList.Add(New AutocompleteItem("total"))
                colList.Add(New AutocompleteItem("total_changes"))
                colList.Add(New AutocompleteItem("TRANSACTION"))
                colList.Add(New AutocompleteItem("TRIGGER"))
                colList.Add(New AutocompleteItem("trim"))
                colList.Add(New AutocompleteItem("typeof"))
                colList.Add(New AutocompleteItem("unicode"))
                colList.Add(New AutocompleteItem("UNION"))
                colList.Add(New AutocompleteItem("UNIQUE "))
                colList.Add(New AutocompleteItem("unlikely"))
                colList.Add(New AutocompleteItem("UNSIGNED INTEGER"))
                colList.Add(New AutocompleteItem("UPDATE"))
                colList.Add(New AutocompleteItem("upper"))
                colList.Add(New AutocompleteItem("USING"))
                colList.Add(New AutocompleteItem("VACUUM"))
                colList.Add(New AutocompleteItem("VALUES"))
                colList.Add(New AutocompleteItem("VIEW"))
                colList.Add(New AutocompleteItem("VIRTUAL"))
                colList.Add(New AutocompleteItem("VIRTUAL TABLE"))
                colList.Add(New AutocompleteItem("WHEN"))
                colList.Add(New AutocompleteItem("WHERE"))
                colList.Add(New AutocompleteItem("WITH"))
                colList.Add(New AutocompleteItem("WITHOUT"))
                colList.Add(New AutocompleteItem("WITHOUT ROWID"))
                colList.Add(New AutocompleteItem("zeroblob"))


                ' Appends the schema of each dataset the application currently holds. For example,
                ' a dataset named Sales with columns Id and Total adds "Sales", "Id" and "Total"
                ' in that order. Names are not de-duplicated, so a column name shared by two
                ' datasets is listed twice.
                For I As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    ' The Nothing test is kept in its own If, ahead of the Count test. VB's And
                    ' evaluates both sides, so combining the two tests that way would read Count
                    ' on a missing column collection.
                    If Not IsNothing(My.Application.lst_DataSets(I).Columns) Then
                        If My.Application.lst_DataSets(I).Columns.Count > 0 Then
                            ' The dataset name is added only when the dataset has columns. A
                            ' dataset with no columns, or with Nothing for Columns, contributes no
                            ' suggestion at all.
                            colList.Add(New AutocompleteItem(My.Application.lst_DataSets(I).Name))
                            For K As Integer = 0 To My.Application.lst_DataSets(I).Columns.Count - 1
                                ' Each column value is passed to the AutocompleteItem constructor
                                ' unchanged, so the suggestion is exactly the text stored for that
                                ' column.
                                colList.Add(New AutocompleteItem(My.Application.lst_DataSets(I).Columns(K)))
                            Next
                        End If
                    End If
                Next

                ' Hands the complete list to the menu in one call, so the keywords and dataset
                ' names are offered together.
                ServerData.Items.SetAutocompleteItems(colList)
                ' With a minimum fragment length of 1, suggestions can appear after a single
                ' character has been typed.
                ServerData.MinFragmentLength = 1
                ' AppearInterval is the delay in milliseconds before the menu pops up. A value of
                ' 5 makes it appear almost as soon as typing pauses.
                ServerData.AppearInterval = 5
                ServerData.AutoSize = True
                ' Highlights the suggestion under the mouse pointer in yellow. HoveredColor takes
                ' a System.Drawing color, not a WPF brush, because the editor is a Windows Forms
                ' control.
                ServerData.HoveredColor = System.Drawing.Color.Yellow
                ' ToolTipDuration is measured in milliseconds, so 50000 keeps an item's tooltip
                ' visible for 50 seconds.
                ServerData.ToolTipDuration = 50000
                ' Marks setup as done. Because this is reached only after every step above has
                ' succeeded, later Loaded events skip the block.
                FirstLoad = False
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Closes the dialog without applying. It sets isApply to False explicitly, so the result does
    ''' not depend on the field's earlier value.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        isApply = False
        Close()
    End Sub

    ''' <summary>
    ''' Closes the dialog as applied. isApply is set before Close so the value is already in place
    ''' by the time the window has closed.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        isApply = True
        Close()
    End Sub
End Class
