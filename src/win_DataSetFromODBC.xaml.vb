' Lets the user build a database-backed dataset from a name, a connection string and an SQL query,
' add it to My.Application.lst_DataSets and pass it to ExecuteInR. The connection string is edited
' in a FastColoredTextBox. The user can type it with keyword autocompletion, insert a picked file
' path, insert an installed driver name read from the registry, or replace it with one of the
' template menu items. TextChanged restyles each edited range. The three inputs can be saved to
' and restored from a binary .stgc file through the nested ODCBconn class, and ODCBconnBinder
' limits which type deserialization may bind. Menus and driver lists are built once in the Loaded
' handler, guarded by firstLoad, and closing the window always refreshes the dataset display
' through Functions.DisplayDataSets in the Closing handler.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports FastColoredTextBoxNS
Imports Microsoft.Win32

''' <summary>
''' The user's work lives in three controls: txt_DatasetName, txt_ConnectionString and myEditor.
''' Dataset creation (Button_Click_1), saving (btn_Save_Click) and importing (btn_Import_Click) all
''' read or write this same trio, so a new input field must be added to all three paths to be kept.
''' </summary>
Public Class win_DataSetFromODBC

    'private windows variables
    Private firstLoad As Boolean = True

    ''' <summary>
    ''' The five TextStyle fields are used only by txt_ConnectionString_TextChanged to colour the
    ''' connection string. The SQL editor gets no styling from this class.
    ''' </summary>
    Dim StringStyle As TextStyle = New TextStyle(Brushes.Brown, Brushes.Transparent, System.Drawing.FontStyle.Regular)
    ''' <summary>
    ''' The colours are given as opaque ARGB values (alpha 255) and drawn on a transparent
    ''' background, so the editor's own background shows through.
    ''' </summary>
    Dim ArgumentStyle As TextStyle = New TextStyle(New SolidBrush(Color.FromArgb(255, 92, 92, 92)), Brushes.Transparent, System.Drawing.FontStyle.Regular)
    Dim FunctionStyle As TextStyle = New TextStyle(New SolidBrush(Color.FromArgb(255, 80, 156, 167)), Brushes.Transparent, System.Drawing.FontStyle.Bold)
    Dim UnknownFunctionStyle As TextStyle = New TextStyle(New SolidBrush(Color.FromArgb(255, 255, 51, 51)), Brushes.Transparent, System.Drawing.FontStyle.Italic)
    Dim OtherStyle As TextStyle = New TextStyle(New SolidBrush(Color.FromArgb(255, 0, 0, 0)), Brushes.Transparent, System.Drawing.FontStyle.Bold)

    ''' <summary>
    ''' Cancel path: refreshes the dataset display and closes. Close raises Closing, whose handler
    ''' calls DisplayDataSets again, so the refresh runs twice on this path.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Functions.DisplayDataSets()
        Close()
    End Sub

    ''' <summary>
    ''' Lets the user pick one existing file and inserts its full path at the caret. The connection
    ''' string is not replaced, so the user can place the caret after a key such as Dbq= first.
    ''' </summary>
    Private Sub btn_OpenFile_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim fileDialog As Forms.OpenFileDialog = New Forms.OpenFileDialog()
            fileDialog.Filter = ""
            fileDialog.Multiselect = False
            fileDialog.CheckFileExists = True
            If fileDialog.ShowDialog() Then
                Path.GetFileNameWithoutExtension(fileDialog.FileName.ToString()).Replace(" ", "_")
                ' Backslashes become forward slashes, e.g. C:\data\my db.mdb becomes C:/data/my
                ' db.mdb. This matches the forward-slash paths most templates below use. Spaces in
                ' the path are kept unchanged.
                Dim adress As String = fileDialog.FileName.ToString().Replace("\", "/")
                ' InsertText goes through the editor's own editing, so TextChanged fires and the
                ' inserted path is highlighted like typed text.
                Me.txt_ConnectionString.InsertText(adress)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs however the window closes (title-bar close, cancel or successful create), so the
    ''' dataset list in the main view is always refreshed on exit.
    ''' </summary>
    Private Sub win_DataSetFromODBC_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Functions.DisplayDataSets()
    End Sub

    ''' <summary>
    ''' Creates the dataset. It checks the name against existing datasets and plots, builds a
    ''' DataSet2 holding one Database object, sends it to ExecuteInR, then refreshes and closes. Any
    ''' exception falls into the empty Catch and the window stays open with no message.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)

        Try
            ' The name is taken as typed, with no trimming or validation, so "sales" and "sales "
            ' count as different names.
            Dim newDatasetName As String = txt_DatasetName.Text.ToString()

            'check duplicities
            For Each obj As Object In My.Application.lst_DataSets
                ' Name is read late-bound from Object. A list item without a Name member raises an
                ' exception, which ends the method silently through the Catch below.
                If obj.Name = newDatasetName Then
                    Forms.MessageBox.Show("Your new dataset must have unique name.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                    txt_DatasetName.Focus()
                    txt_DatasetName.SelectAll()
                    Exit Sub
                End If
            Next
            ' Plots are checked too, so datasets and plots share one name space. A dataset cannot
            ' take a name already used by a plot.
            For Each obj As Object In My.Application.lst_Plot
                If obj.Name = newDatasetName Then
                    Forms.MessageBox.Show("Your new dataset must have unique name.", "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
                    txt_DatasetName.Focus()
                    txt_DatasetName.SelectAll()
                    Exit Sub
                End If
            Next

            ' The dataset is added to lst_DataSets before the connection and query are attached
            ' and run. ExecuteInR only sends the script to R: an R error (a wrong connection string)
            ' shows in the Log panel and the entry stays listed, so its step can be fixed.
            Dim sourceDataSet As New DataProcClass.DataSet2(newDatasetName)
            My.Application.lst_DataSets.Add(sourceDataSet)

            ' The Database object is built with a reference to its owning dataset and then added
            ' to that dataset's Objects. It is the only step in the new dataset.
            Dim db As DataProcClass.Database = New DataProcClass.Database(sourceDataSet)
            ' Both texts are copied verbatim, including any template placeholders such as
            ' myUsername that were never edited.
            db.connectionString = txt_ConnectionString.Text
            db.SQLcommand = myEditor.Text
            sourceDataSet.Objects.Add(db)

            ' The dataset is already in lst_DataSets at this point. An exception from here on
            ' leaves the entry listed but skips the refresh and the close.
            sourceDataSet.ExecuteInR(True)

            Functions.DisplayDataSets()
            ' Closing triggers the Closing handler, which calls DisplayDataSets a second time
            ' after the call just above.
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Loaded can be raised more than once for a WPF window. The firstLoad flag makes sure the two
    ''' autocomplete menus and the driver menu items are created only once, so repeated loads do not
    ''' add duplicate menu entries.
    ''' </summary>
    Private Sub win_DataSetFromODBC_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            ' A failure anywhere in this block is swallowed. firstLoad is then still True, so a
            ' later Loaded event retries the whole setup.
            If firstLoad Then
                'SQL
                'wire up autocompletion events and data
                Dim menu As AutocompleteMenu = New AutocompleteMenu(Me.myEditor)

                ' SQL keywords and common function names offered while typing in myEditor. Each
                ' item is inserted exactly as written here, so multi-word entries such as GROUP BY
                ' come in whole.
                Dim items As List(Of AutocompleteItem) = New List(Of AutocompleteItem)
                items.Add(New AutocompleteItem("ADD"))
                items.Add(New AutocompleteItem("ALTER TABLE"))
                items.Add(New AutocompleteItem("AND"))
                items.Add(New AutocompleteItem("AS"))
                items.Add(New AutocompleteItem("ASC"))
                items.Add(New AutocompleteItem("AVG"))
                items.Add(New AutocompleteItem("BEGIN"))
                items.Add(New AutocompleteItem("BETWEEN"))
                items.Add(New AutocompleteItem("COUNT"))
                items.Add(New AutocompleteItem("CREATE DATABASE"))
                items.Add(New AutocompleteItem("CREATE INDEX"))
                items.Add(New AutocompleteItem("CREATE TABLE"))
                items.Add(New AutocompleteItem("CREATE UNIQUE INDEX"))
                items.Add(New AutocompleteItem("CREATE VIEW"))
                items.Add(New AutocompleteItem("DELETE"))
                items.Add(New AutocompleteItem("DELETE FROM"))
                items.Add(New AutocompleteItem("DESC"))
                items.Add(New AutocompleteItem("DROP COLUMN"))
                items.Add(New AutocompleteItem("DROP DATABASE"))
                items.Add(New AutocompleteItem("DROP INDEX"))
                items.Add(New AutocompleteItem("DROP TABLE"))
                items.Add(New AutocompleteItem("ELSE"))
                items.Add(New AutocompleteItem("END"))
                items.Add(New AutocompleteItem("FIRST"))
                items.Add(New AutocompleteItem("FORMAT"))
                items.Add(New AutocompleteItem("FROM"))
                items.Add(New AutocompleteItem("FULL JOIN"))
                items.Add(New AutocompleteItem("GROUP BY"))
                items.Add(New AutocompleteItem("HAVING"))
                items.Add(New AutocompleteItem("IF EXISTS"))
                items.Add(New AutocompleteItem("IN"))
                items.Add(New AutocompleteItem("INNER JOIN"))
                items.Add(New AutocompleteItem("INSERT INTO"))
                items.Add(New AutocompleteItem("INSERT INTO "))
                items.Add(New AutocompleteItem("INTO"))
                items.Add(New AutocompleteItem("LAST"))
                items.Add(New AutocompleteItem("LCASE"))
                items.Add(New AutocompleteItem("LEFT JOIN"))
                items.Add(New AutocompleteItem("LEN"))
                items.Add(New AutocompleteItem("LIKE"))
                items.Add(New AutocompleteItem("MAX"))
                items.Add(New AutocompleteItem("MID"))
                items.Add(New AutocompleteItem("MIN"))
                items.Add(New AutocompleteItem("NOW"))
                items.Add(New AutocompleteItem("ON"))
                items.Add(New AutocompleteItem("OR"))
                items.Add(New AutocompleteItem("RIGHT JOIN"))
                items.Add(New AutocompleteItem("ROUND"))
                items.Add(New AutocompleteItem("SELECT"))
                items.Add(New AutocompleteItem("SELECT DISTINCT"))
                items.Add(New AutocompleteItem("SELECT TOP"))
                items.Add(New AutocompleteItem("SET"))
                items.Add(New AutocompleteItem("SUM"))
                items.Add(New AutocompleteItem("TRUNCATE TABLE "))
                items.Add(New AutocompleteItem("UCASE"))
                items.Add(New AutocompleteItem("UNION"))
                items.Add(New AutocompleteItem("UNION ALL"))
                items.Add(New AutocompleteItem("UPDATE"))
                items.Add(New AutocompleteItem("VALUES"))
                items.Add(New AutocompleteItem("WHERE"))

                menu.Items.SetAutocompleteItems(items)
                ' One typed character is enough to open the list. AppearInterval keeps the delay
                ' short, and the long ToolTipDuration keeps item tooltips up while the user reads.
                menu.MinFragmentLength = 1
                menu.AppearInterval = 5
                menu.AutoSize = True
                menu.HoveredColor = Color.Yellow
                menu.ToolTipDuration = 50000

                ' CONN STRING
                'wire up autocompletion events and data
                Dim menu2 As AutocompleteMenu = New AutocompleteMenu(Me.txt_ConnectionString)

                ' Several keys appear in more than one casing (Driver and DRIVER, Pwd and PWD),
                ' matching how the templates below spell them. Whichever spelling the user picks
                ' is inserted as is.
                Dim items2 As List(Of AutocompleteItem) = New List(Of AutocompleteItem)
                items2.Add(New AutocompleteItem("AttachDbFilename"))
                items2.Add(New AutocompleteItem("BACKGROUNDFETCH"))
                items2.Add(New AutocompleteItem("Collate"))
                items2.Add(New AutocompleteItem("CollatingSequence"))
                items2.Add(New AutocompleteItem("CurrentSchema"))
                items2.Add(New AutocompleteItem("data source"))
                items2.Add(New AutocompleteItem("Database"))
                items2.Add(New AutocompleteItem("datasource"))
                items2.Add(New AutocompleteItem("db"))
                items2.Add(New AutocompleteItem("DBALIAS"))
                items2.Add(New AutocompleteItem("DBCName"))
                items2.Add(New AutocompleteItem("DBNAME"))
                items2.Add(New AutocompleteItem("Dbq"))
                items2.Add(New AutocompleteItem("DBQ"))
                items2.Add(New AutocompleteItem("Dbq"))
                items2.Add(New AutocompleteItem("DefaultDir"))
                items2.Add(New AutocompleteItem("DELETED"))
                items2.Add(New AutocompleteItem("Driver"))
                items2.Add(New AutocompleteItem("DRIVER"))
                items2.Add(New AutocompleteItem("Driver"))
                items2.Add(New AutocompleteItem("DriverID"))
                items2.Add(New AutocompleteItem("DriverId"))
                items2.Add(New AutocompleteItem("Dsn"))
                items2.Add(New AutocompleteItem("DSN"))
                items2.Add(New AutocompleteItem("Exclusive"))
                items2.Add(New AutocompleteItem("Extended Properties"))
                items2.Add(New AutocompleteItem("Extensions"))
                items2.Add(New AutocompleteItem("Fil"))
                items2.Add(New AutocompleteItem("FIL"))
                items2.Add(New AutocompleteItem("FILEDSN"))
                items2.Add(New AutocompleteItem("Host"))
                items2.Add(New AutocompleteItem("HOST"))
                items2.Add(New AutocompleteItem("Hostname"))
                items2.Add(New AutocompleteItem("Initial Catalog"))
                items2.Add(New AutocompleteItem("IsoLevel"))
                items2.Add(New AutocompleteItem("location"))
                items2.Add(New AutocompleteItem("LogonID"))
                items2.Add(New AutocompleteItem("LongNames"))
                items2.Add(New AutocompleteItem("MaxBufferSize"))
                items2.Add(New AutocompleteItem("Mode"))
                items2.Add(New AutocompleteItem("NoTXN"))
                items2.Add(New AutocompleteItem("NULL"))
                items2.Add(New AutocompleteItem("OptionOn"))
                items2.Add(New AutocompleteItem("PageTimeout"))
                items2.Add(New AutocompleteItem("Password"))
                items2.Add(New AutocompleteItem("Persist Security Info"))
                items2.Add(New AutocompleteItem("Port"))
                items2.Add(New AutocompleteItem("PORT"))
                items2.Add(New AutocompleteItem("Protocol"))
                items2.Add(New AutocompleteItem("provider"))
                items2.Add(New AutocompleteItem("Provider"))
                items2.Add(New AutocompleteItem("Pwd"))
                items2.Add(New AutocompleteItem("PWD"))
                items2.Add(New AutocompleteItem("SELECTLOOPS"))
                items2.Add(New AutocompleteItem("Server"))
                items2.Add(New AutocompleteItem("Service"))
                items2.Add(New AutocompleteItem("SharePointEdition"))
                items2.Add(New AutocompleteItem("Socket"))
                items2.Add(New AutocompleteItem("SourceDB"))
                items2.Add(New AutocompleteItem("SourceType"))
                items2.Add(New AutocompleteItem("SRVR"))
                items2.Add(New AutocompleteItem("sslca"))
                items2.Add(New AutocompleteItem("sslcert"))
                items2.Add(New AutocompleteItem("sslkey"))
                items2.Add(New AutocompleteItem("sslmode"))
                items2.Add(New AutocompleteItem("sslverify"))
                items2.Add(New AutocompleteItem("StepAPI"))
                items2.Add(New AutocompleteItem("SyncPragma"))
                items2.Add(New AutocompleteItem("Timeout"))
                items2.Add(New AutocompleteItem("Trusted_Connection"))
                items2.Add(New AutocompleteItem("Uid"))
                items2.Add(New AutocompleteItem("Uid"))
                items2.Add(New AutocompleteItem("URL"))
                items2.Add(New AutocompleteItem("User"))
                items2.Add(New AutocompleteItem("user id"))
                menu2.Items.SetAutocompleteItems(items2)
                menu2.MinFragmentLength = 1
                menu2.AppearInterval = 5
                menu2.AutoSize = True
                menu2.HoveredColor = Color.Yellow
                menu2.ToolTipDuration = 50000


                'populate drivers
                Dim list1 = New List(Of String)
                ' The list comes back sorted, or Nothing if reading the registry threw. The
                ' IsNothing check below then leaves the 64-bit submenu empty instead of failing.
                list1 = GetSystemDriverList64()

                If Not IsNothing(list1) Then
                    For count As Integer = 0 To list1.Count - 1

                        ' Header shows the driver name and Tag holds the same string. SetDriver
                        ' reads Tag, so the two must stay in step if the header is ever
                        ' reformatted.
                        Dim mnuItem As MenuItem = New MenuItem
                        mnuItem.Header = list1.Item(count)
                        mnuItem.Tag = list1.Item(count)
                        AddHandler mnuItem.Click, AddressOf SetDriver
                        mnu_drivers_64.Items.Add(mnuItem)

                    Next
                End If

                Dim list2 As New List(Of String)
                ' Same construction for the 32-bit driver registry branch, feeding a separate
                ' submenu. A driver installed in both branches appears in both submenus.
                list2 = GetSystemDriverList32()

                If Not IsNothing(list2) Then
                    For count As Integer = 0 To list2.Count - 1

                        Dim mnuItem As MenuItem = New MenuItem
                        mnuItem.Header = list2.Item(count)
                        mnuItem.Tag = list2.Item(count)
                        AddHandler mnuItem.Click, AddressOf SetDriver
                        mnu_drivers_32.Items.Add(mnuItem)

                    Next
                End If

                ' Set only after every step succeeded, so a partial setup is retried on the next
                ' Loaded.
                firstLoad = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shared click handler for every generated driver item. It wraps the item's Tag in braces and
    ''' inserts it at the caret. For a Tag of "My Driver" it inserts {My Driver}, which the brace
    ''' rule in TextChanged then highlights.
    ''' </summary>
    Public Sub SetDriver(ByVal sender As Object, ByVal e As RoutedEventArgs)
        txt_ConnectionString.InsertText("{" & sender.Tag & "}")
    End Sub

    ''' <summary>
    ''' Collects the value names under HKLM\Software\ODBC\ODBCINST.INI\ODBC Drivers. Each value name
    ''' there is one driver name. If any step throws, the Catch is left without a Return, so the
    ''' function yields Nothing.
    ''' </summary>
    Public Shared Function GetSystemDriverList64() As List(Of String)
        Try
            Dim result As New List(Of String)

            ' Each OpenSubKeyAndClose call closes the key it descends from, so only the latest key
            ' is open. Only that last key needs an explicit Close.
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software")
            If regKey IsNot Nothing Then
                regKey = OpenSubKeyAndClose(regKey, "ODBC")
                If regKey IsNot Nothing Then
                    regKey = OpenSubKeyAndClose(regKey, "ODBCINST.INI")
                    If regKey IsNot Nothing Then
                        regKey = OpenSubKeyAndClose(regKey, "ODBC Drivers")
                        If regKey IsNot Nothing Then
                            ' Only value names are collected. The values themselves are not read,
                            ' so a driver listed there is offered whatever its data says.
                            For Each driver In regKey.GetValueNames()
                                result.Add(driver)
                            Next
                        End If
                        regKey.Close()
                    End If
                End If
            End If

            ' Sorting with the default string comparer gives an alphabetical menu regardless of
            ' registry order.
            result.Sort()
            Return result
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same walk as GetSystemDriverList64, but through the Wow6432Node branch, where the 32-bit
    ''' driver list is kept on 64-bit Windows. It has the same Nothing-on-exception behaviour.
    ''' </summary>
    Public Shared Function GetSystemDriverList32() As List(Of String)

        Try
            Dim result As New List(Of String)

            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software")
            If regKey IsNot Nothing Then
                ' On a system without this branch, OpenSubKey returns Nothing and the result is an
                ' empty sorted list, not Nothing.
                regKey = OpenSubKeyAndClose(regKey, "Wow6432Node")
                If regKey IsNot Nothing Then
                    regKey = OpenSubKeyAndClose(regKey, "ODBC")
                    If regKey IsNot Nothing Then
                        regKey = OpenSubKeyAndClose(regKey, "ODBCINST.INI")
                        If regKey IsNot Nothing Then
                            regKey = OpenSubKeyAndClose(regKey, "ODBC Drivers")
                            If regKey IsNot Nothing Then
                                For Each driver In regKey.GetValueNames()
                                    result.Add(driver)
                                Next
                            End If
                            regKey.Close()
                        End If
                    End If
                End If
            End If

            result.Sort()
            Return result

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Opens the named subkey of parent and closes parent.
    ''' </summary>
    Private Shared Function OpenSubKeyAndClose(parent As RegistryKey, name As String) As RegistryKey
        Try
            ' Returns Nothing when the subkey does not exist. Every caller tests for Nothing
            ' before descending further.
            Return parent.OpenSubKey(name)
        Finally
            ' Finally closes the parent even when OpenSubKey throws. The parent handle is
            ' therefore released on every path, and the caller owns only the key returned.
            parent.Close()
        End Try
    End Function

    ''' <summary>
    ''' Opens a connection-string reference website in the default browser through the shell. No
    ''' result or failure is checked.
    ''' </summary>
    Private Sub Label_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        System.Diagnostics.Process.Start("https://www.connectionstrings.com/")
    End Sub

    ''' <summary>
    ''' Data carrier written by btn_Save_Click and read by btn_Import_Click. BinaryFormatter stores
    ''' its private fields by name, so renaming m_DataSetName, m_ConnString or m_SQL, or moving the
    ''' class, stops older .stgc files from loading.
    ''' </summary>
    <Serializable()> Public Class ODCBconn
        ''' <summary>
        ''' Each field stays Nothing until its property is set. The import code skips Nothing fields
        ''' instead of clearing a control.
        ''' </summary>
        Private m_DataSetName As String
        Private m_ConnString As String
        Private m_SQL As String

        Public Property DataSetName As String
            Get
                Return m_DataSetName
            End Get
            Set(value As String)
                m_DataSetName = value
            End Set
        End Property

        Public Property ConnString As String
            Get
                Return m_ConnString
            End Get
            Set(value As String)
                m_ConnString = value
            End Set
        End Property

        Public Property SQL As String
            Get
                Return m_SQL
            End Get
            Set(value As String)
                m_SQL = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Restricts deserialization to ODCBconn. Any other type name in the stream raises
    ''' SerializationException before an object of that type is created.
    ''' </summary>
    Private Class ODCBconnBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            ' Only the type name is compared. assemblyName is ignored, so a file saved by a build
            ' with a different assembly identity still binds to the current ODCBconn.
            If typeName = GetType(ODCBconn).FullName Then Return GetType(ODCBconn)
            ' This message reaches the user through the MessageBox in btn_Import_Click's Catch.
            Throw New SerializationException("The file does not contain valid connection settings.")
        End Function
    End Class

    ''' <summary>
    ''' Writes the three inputs as one serialized ODCBconn into a file the user chooses. Errors,
    ''' including IO failures, are shown in a message box.
    ''' </summary>
    Private Sub btn_Save_Click(sender As Object, e As RoutedEventArgs) Handles btn_Save.Click
        Try
            Dim filedialog As Forms.SaveFileDialog = New Forms.SaveFileDialog
            filedialog.Filter = ""
            filedialog.DefaultExt = ".stgc"
            filedialog.CheckPathExists = True
            ' The suggested file name is derived from the dataset name. With a dataset called
            ' sales the dialog proposes DB_Conn_sales, and DefaultExt makes it DB_Conn_sales.stgc.
            filedialog.FileName = "DB_Conn_" & Me.txt_DatasetName.Text
            filedialog.Title = "Save your connection settings"
            filedialog.OverwritePrompt = True
            filedialog.Filter = "Norvetix DB Connection Settings (.stgc)|*.stgc"

            If filedialog.ShowDialog() = Forms.DialogResult.OK Then
                ' FileMode.CreateNew throws if the file already exists. The user has already
                ' confirmed overwriting through OverwritePrompt, so the old file is deleted first.
                If File.Exists(filedialog.FileName) Then
                    File.Delete(filedialog.FileName)
                End If
                Dim str As FileStream = New FileStream(filedialog.FileName, FileMode.CreateNew)
                Dim binary As BinaryFormatter = New BinaryFormatter

                Dim ODCBconn As New ODCBconn
                ODCBconn.ConnString = Me.txt_ConnectionString.Text
                ODCBconn.DataSetName = Me.txt_DatasetName.Text
                ODCBconn.SQL = myEditor.Text

                ' The object graph is just one ODCBconn holding three strings. The file contains
                ' nothing else.
                binary.Serialize(str, ODCBconn)
                ' Close flushes and releases the file. On an exception during Serialize this line
                ' is skipped and the stream is left to be finalized.
                str.Close()
            End If

        Catch ex As Exception

            Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads an ODCBconn from a chosen .stgc file and copies its non-empty fields back into the
    ''' three controls. Unreadable or foreign files end in a message box, and the controls stay
    ''' unchanged.
    ''' </summary>
    Private Sub btn_Import_Click(sender As Object, e As RoutedEventArgs) Handles btn_Import.Click
        Try
            Dim fileDialog As Forms.OpenFileDialog = New Forms.OpenFileDialog()
            fileDialog.Filter = ""
            fileDialog.DefaultExt = ".stgc"
            fileDialog.Filter = "Norvetix DB Connection Settings (.stgc)|*.stgc"
            fileDialog.Title = "Open your connection settings"
            fileDialog.Multiselect = False
            fileDialog.CheckFileExists = True
            If fileDialog.ShowDialog() = Forms.DialogResult.OK Then

                Dim binary As BinaryFormatter = New BinaryFormatter
                ' The binder must be set before Deserialize, so that ODCBconnBinder vets the
                ' stored type name.
                binary.Binder = New ODCBconnBinder()
                Dim ODCBconn As ODCBconn
                Using str As FileStream = New FileStream(fileDialog.FileName, FileMode.Open)
                    ' Deserialize returns Object. Assigning it to ODCBconn relies on an implicit
                    ' narrowing conversion, which throws if the result is some other type.
                    ODCBconn = binary.Deserialize(str)
                End Using

                ' Each field is applied independently. A file whose SQL is Nothing leaves the
                ' current query in place but still replaces the other two fields.
                If Not IsNothing(ODCBconn) Then
                    If Not IsNothing(ODCBconn.SQL) Then Me.myEditor.Text = ODCBconn.SQL
                    ' Setting Text raises TextChanged, so the restored string is highlighted at
                    ' once.
                    If Not IsNothing(ODCBconn.ConnString) Then Me.txt_ConnectionString.Text = ODCBconn.ConnString
                    If Not IsNothing(ODCBconn.DataSetName) Then Me.txt_DatasetName.Text = ODCBconn.DataSetName
                End If
            End If
        Catch ex As Exception
            Forms.MessageBox.Show(ex.Message, "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Restyles only the range that changed. Styles are cleared first so highlights from the
    ''' previous text of that range do not linger.
    ''' </summary>
    Private Sub txt_ConnectionString_TextChanged(sender As Object, e As FastColoredTextBoxNS.TextChangedEventArgs) Handles txt_ConnectionString.TextChanged
        Try
            'clear prev
            e.ChangedRange.ClearFoldingMarkers()

            'clear style
            e.ChangedRange.ClearStyle()

            'string highlighting
            e.ChangedRange.SetStyle(UnknownFunctionStyle, "\{.*?}", RegexOptions.Singleline)
            ' Marks the single punctuation characters listed in the pattern, such as =, ;, braces,
            ' brackets and parentheses, each as its own match.
            e.ChangedRange.SetStyle(OtherStyle, "[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[\]|[|]|[*]|[-]|[,]|[;]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]", RegexOptions.Singleline)
            ' Single-quoted spans get StringStyle, e.g. the Extended Properties value in the
            ' template at MenuItem_Click_14, whose inner key=value pairs and semicolons sit inside
            ' quotes.
            e.ChangedRange.SetStyle(StringStyle, "'(.*?)'", RegexOptions.Singleline)
            ' Lazy matching picks the shortest span from a semicolon to the next equals sign. In
            ' Driver={X};Dbq=C:/a.mdb; it matches ;Dbq=. The first key, Driver, has no leading
            ' semicolon and is not styled by this rule.
            e.ChangedRange.SetStyle(FunctionStyle, ";(.*?)=", RegexOptions.Singleline)
            ' From an equals sign to the next semicolon. The same example yields ={X}; and
            ' =C:/a.mdb;. A last value without a trailing semicolon is not matched.
            e.ChangedRange.SetStyle(ArgumentStyle, "=(.*?);", RegexOptions.Singleline)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The template handlers from here on replace the whole connection string by assigning Text,
    ''' unlike SetDriver and the file button, which insert at the caret. Their paths, server names
    ''' and credentials are placeholders that the user must edit before creating the dataset.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        'this is for 32-Bit Application on 64-Bit Windows:
        txt_ConnectionString.Text = "Driver={Microsoft Access Driver (*.mdb, *.accdb)};Dbq=C:/mydatabase.mdb;"

    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        'Database file with password:
        txt_ConnectionString.Text = "Driver={Microsoft Access Driver (*.mdb, *.accdb)};Dbq=C:/mydatabase.accdb;Uid=Admin;Pwd=;"

    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        'This is for 32-Bit Application on 64-Bit Windows
        txt_ConnectionString.Text = "Driver={Microsoft dBASE Driver (*.dbf)};DriverID=277;Dbq=c:/mydbpath;"

    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={Microsoft dBase Driver (*.dbf)};datasource=dBase Files;"

    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        ' DSN-based template. The driver is looked up through a configured data source name
        ' instead of a Driver key.
        txt_ConnectionString.Text = "DSN=myDsn;Uid=myUsername;Pwd=;"

    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        ' A file-based DSN template. This path uses backslashes, unlike the forward slashes
        ' produced by the file button.
        txt_ConnectionString.Text = "FILEDSN=c:\myDsnFile.dsn;Uid=myUsername;Pwd=;"

    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={Microsoft Excel Driver (*.xls, *.xlsx, *.xlsm, *.xlsb)};DBQ=C:/MyExcel.xls;"

    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        'Local Firebird Server
        txt_ConnectionString.Text = "DRIVER=Firebird/InterBase(r) driver;UID=SYSDBA;PWD=masterkey;DBNAME=C:/database/myData.fdb;"

    End Sub

    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        'Remote Firebird Server
        txt_ConnectionString.Text = "DRIVER=Firebird/InterBase(r) driver;UID=SYSDBA;PWD=masterkey;DBNAME=MyServer:C:/database/myData.fdb;"

    End Sub

    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        'Remote Firebird Server with server port specified
        txt_ConnectionString.Text = "DRIVER=Firebird/InterBase(r) driver;UID=SYSDBA;PWD=masterkey;DBNAME=MyServer/3051:C:/database/myData.fdb;"

    End Sub

    Private Sub MenuItem_Click_10(sender As Object, e As RoutedEventArgs)
        'Remote DB2 Server with TCP/IP
        txt_ConnectionString.Text = "Driver={IBM DB2 ODBC DRIVER};Database=myDataBase;Hostname=myServerAddress;Port=1234;Protocol=TCPIP;Uid=myUsername;Pwd=myPassword;"

    End Sub

    Private Sub MenuItem_Click_11(sender As Object, e As RoutedEventArgs)
        'Local DB2 Server
        txt_ConnectionString.Text = "Driver={IBM DB2 ODBC DRIVER};DBALIAS=DatabaseAlias;Uid=myUsername;Pwd=myPassword;"

    End Sub

    Private Sub MenuItem_Click_12(sender As Object, e As RoutedEventArgs)
        'Remote DB2 Server with Schema
        txt_ConnectionString.Text = "Driver={IBM DB2 ODBC DRIVER};Database=myDataBase;Hostname=myServerAddress;Port=1234;Protocol=TCPIP;Uid=myUsername;Pwd=myPassword;CurrentSchema=mySchema;"

    End Sub

    Private Sub MenuItem_Click_13(sender As Object, e As RoutedEventArgs)
        'Remote Informix Server
        txt_ConnectionString.Text = "Dsn='';Driver={INFORMIX 3.30 32 BIT};Host=hostname;Server=myServerAddress;Service=service-name;Protocol=olsoctcp;Database=myDataBase;Uid=myUsername;Pwd=myPassword;"

    End Sub

    Private Sub MenuItem_Click_14(sender As Object, e As RoutedEventArgs)
        ' The underscore continues the statement onto the next line. The two literals join into
        ' one string with no separator added, so the first part must end with its own semicolon.
        txt_ConnectionString.Text = "Provider=MSDASQL;DRIVER=Ingres;SRVR=xxxxx;DB=xxxxx;Persist Security Info=False;" & _
        "Uid=myUsername;Pwd=myPassword;SELECTLOOPS=N;Extended Properties='SERVER=xxxxx;DATABASE=xxxxx;SERVERTYPE=INGRES';"

    End Sub

    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)
        ' Lowercase keys here (provider, location, user id) match the lowercase entries in the
        ' autocomplete list.
        txt_ConnectionString.Text = "provider=sibprovider;location=localhost:;" & _
        "data source=c:\databases\gdbs\mygdb.gdb;user id=SYSDBA;Password=masterkey;"

    End Sub

    Private Sub MenuItem_Click_16(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={Lotus NotesSQL 3.01 (32-bit) ODBC DRIVER (*.nsf)};Server=myServerAddress;" & _
        "Database=dbPath/myDb.nsf;Uid=myUsername;Pwd=myPassword;"

    End Sub


    Private Sub MenuItem_Click_17(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={MySQL ODBC 5.2 UNICODE Driver};Server=localhost;" & _
        "Database=myDataBase;User=myUsername;Password=myPassword;Option=3;"

    End Sub


    Private Sub MenuItem_Click_18(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={MySQL ODBC 5.2 ANSI Driver};Server=localhost;" & _
        "Database=myDataBase;User=myUsername;Password=myPassword;Option=3;"

    End Sub
    Private Sub MenuItem_Click_19(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Provider=MSDASQL;Driver={MySQL ODBC 5.2 ANSI Driver};Server=localhost;" & _
        "Database=myDataBase;User=myUsername;Password=myPassword;Option=3;"

    End Sub


    Private Sub MenuItem_Click_20(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={MySQL ODBC 5.2 ANSI Driver};Server=myServerAddress;Port=3306;" & _
        "Database=myDataBase;User=myUsername;Password=myPassword;Option=3;"

    End Sub


    Private Sub MenuItem_Click_21(sender As Object, e As RoutedEventArgs)
        'named pipe connections on Windows
        txt_ConnectionString.Text = "Driver={MySQL ODBC 5.2 ANSI Driver};Server=myServerAddress;" & _
        "Database=myDataBase;User=myUsername;Password=myPassword;Socket=MySQL;Option=3;"

    End Sub


    Private Sub MenuItem_Click_22(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={MySQL ODBC 5.2 ANSI Driver};Server=myServerAddress;" & _
        "Database=myDataBase;User=myUsername;Password=myPassword;" & _
                                    "sslca=c:/cacert.pem;sslcert=c:/client-cert.pem;" & _
                                    "sslkey=c:/client-key.pem;sslverify=1;Option=3;"

    End Sub


    Private Sub MenuItem_Click_23(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={Microsoft ODBC for Oracle};Server=myServerAddress;Uid=myUsername;Pwd=myPassword;"

    End Sub


    Private Sub MenuItem_Click_24(sender As Object, e As RoutedEventArgs)
        ' The Server value contains nested parentheses and equals signs. The highlighter's
        ' per-character and = to ; rules split it into several styled pieces, though it is a
        ' single value.
        txt_ConnectionString.Text = "Driver={Microsoft ODBC for Oracle};Server=(DESCRIPTION=" & _
        "(ADDRESS=(PROTOCOL=TCP)(HOST=199.199.199.199)(PORT=1523))" & _
        "(CONNECT_DATA=(SID=dbName)));Uid=myUsername;Pwd=myPassword;"

    End Sub


    Private Sub MenuItem_Click_25(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={Microsoft Paradox Driver (*.db )};DriverID=538;Fil=Paradox 5.X;" & _
        "DefaultDir=c:/pathToDb/;Dbq=c:/pathToDb/;" & _
        "CollatingSequence=ASCII;"

    End Sub


    Private Sub MenuItem_Click_26(sender As Object, e As RoutedEventArgs)
        ' Extended Properties again holds a quoted inner list ending in ;' so the outer string
        ' continues with Initial Catalog after the closing quote.
        txt_ConnectionString.Text = "Provider=MSDASQL;Persist Security Info=False;Mode=Read;" & _
        "Extended Properties='DSN=Paradox;DBQ=C:/myDb;" & _
        "DefaultDir=C:/myDb;DriverId=538;FIL=Paradox 7.X;MaxBufferSize=2048;" & _
        "PageTimeout=600;';Initial Catalog=C:\myDb;"

    End Sub


    Private Sub MenuItem_Click_27(sender As Object, e As RoutedEventArgs)
        '3.50 Driver
        txt_ConnectionString.Text = "Driver={PostgreSQL};Server=IP address;" & _
                                     "Port=5432;Database=myDataBase;Uid=myUsername;Pwd=myPassword;"

    End Sub


    Private Sub MenuItem_Click_28(sender As Object, e As RoutedEventArgs)
        '3.50 Driver with SSL:
        txt_ConnectionString.Text = "Driver={PostgreSQL ANSI};Server=IP address;" & _
        "Port=5432;Database=myDataBase;Uid=myUsername;Pwd=myPassword;"

    End Sub


    Private Sub MenuItem_Click_29(sender As Object, e As RoutedEventArgs)
        '3.51.08 Driver:
        txt_ConnectionString.Text = "Driver={PostgreSQL UNICODE};Server=IP address;" & _
                                    "Port=5432;Database=myDataBase;Uid=myUsername;Pwd=myPassword;"

    End Sub


    Private Sub MenuItem_Click_30(sender As Object, e As RoutedEventArgs)
        '3.51.08 Driver with SSL:
        txt_ConnectionString.Text = "Driver={PostgreSQL ANSI};Server=IP address;" & _
                                    "Port=5432;Database=myDataBase;Uid=myUsername;Pwd=myPassword;sslmode=require;"

    End Sub


    Private Sub MenuItem_Click_31(sender As Object, e As RoutedEventArgs)
        'SharePoint via DSN with User Credentials
        txt_ConnectionString.Text = "DSN=myDSN;HOST=myServerAddress;DB=myDataBase;UID=myUsername;PWD=myPassword;PORT=2055;"

    End Sub


    Private Sub MenuItem_Click_32(sender As Object, e As RoutedEventArgs)
        'SharePoint via DSN-Less Connection with User Credentials
        txt_ConnectionString.Text = "Driver={CData ODBC Driver for SharePoint 2015};URL=http://mySharepointServer;" & _
                                     "User=mySharepointUser;Password=mySharepointPassword;"

    End Sub

    Private Sub MenuItem_Click_33(sender As Object, e As RoutedEventArgs)
        'SharePoint Online via DSN-Less Connection with User Credentials
        txt_ConnectionString.Text = "Driver={CData ODBC Driver for SharePoint 2015};SharePointEdition=SharePoint Online;" & _
                                    "URL=http://mySharepointOnlineUrl.com;User=mySharepointUser;" & _
                                    "Password=mySharepointPassword;"

    End Sub
    Private Sub MenuItem_Click_34(sender As Object, e As RoutedEventArgs)
        'Connect to Server with username/password
        txt_ConnectionString.Text = "Driver={SQL Server Native Client 11.0};Server=myServerAddress;" & _
                                    "Database=myDataBase;Uid=myUsername;Pwd=myPassword;"

    End Sub


    Private Sub MenuItem_Click_35(sender As Object, e As RoutedEventArgs)
        'connect to server using Trusted Connection:
        txt_ConnectionString.Text = "Driver={SQL Server Native Client 11.0};Server=myServerAddress;" & _
                                     "Database=myDataBase;Trusted_Connection=yes;"

    End Sub


    ''' <summary>
    ''' The |DataDirectory| token is inserted literally. This class does not expand it.
    ''' </summary>
    Private Sub MenuItem_Click_36(sender As Object, e As RoutedEventArgs)
        'The SQLEXPRESS DB has been detached from the registry:
        txt_ConnectionString.Text = "Driver={SQL Server Native Client 11.0};Server=./SQLExpress;" & _
        "AttachDbFilename=|DataDirectory|mydbfile.mdf;Database=dbname;Trusted_Connection=Yes;"

    End Sub


    Private Sub MenuItem_Click_37(sender As Object, e As RoutedEventArgs)
        'Local
        txt_ConnectionString.Text = "Driver=SQLBaseODBC;ServerName=myServerAddress;Database=myDataBase;LogonID=myUsername;" & _
        "Password=myPassword;"

    End Sub

    Private Sub MenuItem_Click_38(sender As Object, e As RoutedEventArgs)
        'Remote
        txt_ConnectionString.Text = "Driver=SQLBaseODBC;ServerName=myServerAddress;Database=myDataBase;LogonID=myUsername;" & _
        "Password=myPassword;IsoLevel=RO;"

    End Sub

    Private Sub MenuItem_Click_39(sender As Object, e As RoutedEventArgs)
        ' Numeric option values are placed exactly as given. Nothing here checks them.
        txt_ConnectionString.Text = "DRIVER=SQLite3 ODBC Driver;Database=c:\mydb.db;" & _
        "LongNames=0;Timeout=1000;NoTXN=0;SyncPragma=NORMAL;StepAPI=0;"

    End Sub


    Private Sub MenuItem_Click_40(sender As Object, e As RoutedEventArgs)
        ' The separate ";" literal joins Database=myDataBase and Uid into myDataBase;Uid, keeping
        ' the key list well formed.
        txt_ConnectionString.Text = "Provider=Teradata;DBCName=MyDbcName;Database=myDataBase" & _
        ";" & _
        "Uid=myUsername;Pwd=myPassword;"

    End Sub


    Private Sub MenuItem_Click_41(sender As Object, e As RoutedEventArgs)
        txt_ConnectionString.Text = "Driver={Microsoft Text Driver (*.txt; *.csv)};" & _
        "Dbq=c:/txtFilesFolder/;" & _
        "Extensions=asc,csv,tab,txt;"

    End Sub


    Private Sub MenuItem_Click_42(sender As Object, e As RoutedEventArgs)
        ' SourceType=DBC pairs with a database container file path in SourceDB. The next template
        ' uses DBF with a folder instead.
        txt_ConnectionString.Text = "Driver={Microsoft Visual FoxPro Driver};SourceType=DBC;" & _
        "SourceDB=" & _
        "c:/myvfpdb.dbc;Exclusive=No;NULL=NO;" & _
        "Collate=Machine;BACKGROUNDFETCH=NO;DELETED=NO;"

    End Sub


    Private Sub MenuItem_Click_43(sender As Object, e As RoutedEventArgs)
        ' Last template. Like the others, it fully overwrites any text the user had typed.
        txt_ConnectionString.Text = "Driver={Microsoft Visual FoxPro Driver};SourceType=DBF;" & _
        "SourceDB=c:/myvfpdbfolder;Exclusive=No;" & _
        "Collate=Machine;NULL=NO;" & _
        "DELETED=NO;BACKGROUNDFETCH=NO;"

    End Sub
End Class
