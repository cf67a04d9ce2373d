' Holds the data-set model shown in the user interface: a check for which object names are not
' editable, a summary record of columns, rows and size with a formatted tooltip, a checkable
' column entry with a type colour, and a data set that owns a list of late-bound objects.
' DataSet2.LoadProperties reads a colon-separated text file from a folder under the temp path and
' fills the Info of each enabled object in list order. It then deletes the file and copies the
' last enabled object's Info into the data set's own Info before triggering the project refreshes.
' DataSetInfo stores size raw but reports it divided by 1024, so code that copies sizes between
' records reads the raw field.
Imports System.IO

Partial Public Class DataProcClass

    ''' <summary>
    ''' Returns False for each listed name, compared after lowering so "Data_CSV" matches
    ''' "data_csv", and True for any other name; Obj must not be Nothing because ToLower is called
    ''' on it.
    ''' </summary>
    Public Function CanBeEdited(ByVal Obj As String) As Boolean
        Dim isValid As Boolean = True
        Dim ObjLoCase As String = Obj.ToLower
        Select Case ObjLoCase
            Case "data_terminal"
                isValid = False
            Case "data_csv"
                isValid = False
            Case "data_create"
                isValid = False
            Case "data_database"
                isValid = False
            Case "data_excel"
                isValid = False
            Case "data_dbf", "data_shapefile", "data_raster", "data_custom"
                isValid = False
            Case "data_us_cities"
                isValid = False
            Case "data_world_cities"
                isValid = False
            Case "data_canada_cities"
                isValid = False
            Case "data_maps_world"
                isValid = False
            Case "data_maps_county"
                isValid = False
            Case "data_maps_state"
                isValid = False
            Case "data_maps_usa"
                isValid = False
            Case "data_maps_france"
                isValid = False
            Case "data_maps_italy"
                isValid = False
            Case "data_maps_nz"
                isValid = False
        End Select

        Return isValid
    End Function

    ''' <summary>
    ''' Summary of a data set's shape; the two column lists pair each column name with its
    ''' definition by index, as LoadProperties fills them.
    ''' </summary>
    <Serializable()> Public Class DataSetInfo

        Private m_Final_Columns As New List(Of String)
        Private m_Final_ColumnsDef As New List(Of String)
        Private m_NColumns As Integer
        Private m_NRows As Integer
        ''' <summary>
        ''' Public so callers can copy the raw stored size directly, because the Size property
        ''' divides it by 1024 on read.
        ''' </summary>
        Public m_Size As Double

        Public Property Final_Columns() As List(Of String)
            Get
                Return Me.m_Final_Columns
            End Get
            Set(ByVal Value As List(Of String))
                Me.m_Final_Columns = Value
            End Set
        End Property

        Public Property Final_ColumnsDef() As List(Of String)
            Get
                Return Me.m_Final_ColumnsDef
            End Get
            Set(ByVal Value As List(Of String))
                Me.m_Final_ColumnsDef = Value
            End Set
        End Property

        Public Property NColumns() As Integer
            Get
                Return Me.m_NColumns
            End Get
            Set(ByVal Value As Integer)
                Me.m_NColumns = Value
            End Set
        End Property

        Public Property NRows() As Integer
            Get
                Return Me.m_NRows
            End Get
            Set(ByVal Value As Integer)
                Me.m_NRows = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the stored value divided by 1024 and rounded to two decimals, while the setter
        ''' stores the value unchanged, so writing 2048 and then reading gives 2.
        ''' </summary>
        Public Property Size() As Double
            Get
                Return Math.Round(Me.m_Size / 1024, 2)
            End Get
            Set(ByVal Value As Double)
                Me.m_Size = Value
            End Set
        End Property

        ''' <summary>
        ''' Builds text such as "5 MB, 12 cols, 1.23K rows": with m_Size 5,242,880 the Size property
        ''' gives 5120, which the loop below divides once to 5 with order 1.
        ''' </summary>
        Public ReadOnly Property ToolTip() As String
            Get
                Dim Str As String = ""

                ' Index 0 is KB because Size already holds the stored value divided by 1024.
                Dim sizes() As String = {"KB", "MB", "GB", "TB", "PB", "EB", "ZB", "YB"}
                Dim order As Integer = 0
                ' Converting the Double to Long makes the shown size a whole number.
                Dim tSize As Long = Me.Size

                While tSize >= 1024
                    order += 1
                    ' Each division moves one step up the sizes array, and the Long assignment
                    ' rounds the quotient to a whole number.
                    tSize = tSize / 1024
                End While

                Dim adaptiveSize As String = String.Format("{0} {1}", tSize, sizes(order))
                Str &= adaptiveSize & ", " & FormatNumber(Me.NColumns) & " cols, " & FormatNumber(Me.NRows) & " rows"

                Return Str
            End Get
        End Property

        ''' <summary>
        ''' Shortens counts with K, M or B suffixes using custom-format scaling, where each comma
        ''' just before the decimal point divides by 1000. Subtracting half of the last shown digit
        ''' pulls rounding downward, so 45,678 becomes 45,628, which "#,.#" shows as "45.6K" rather
        ''' than "45.7K".
        ''' </summary>
        Private Shared Function FormatNumber(ByVal n As UInteger) As String
            Dim str As String
            ' Below 1000 the number is shown in full, such as 987.
            If (n < 1000) Then
                str = n.ToString()
            ElseIf (n < 10000) Then
                str = String.Format("{0:#,.##}K", n - 5)
            ElseIf (n < 100000) Then
                str = String.Format("{0:#,.#}K", n - 50)
            ElseIf (n < 1000000) Then
                str = String.Format("{0:#,.}K", n - 500)
            ElseIf (n < 10000000) Then
                str = String.Format("{0:#,,.##}M", n - 5000)
            ElseIf (n < 100000000) Then
                str = String.Format("{0:#,,.#}M", n - 50000)
            ElseIf (n < 1000000000) Then
                str = String.Format("{0:#,,.}M", n - 500000)
            Else
                ' A billion or more uses three scaling commas, so 2,345,678,901 minus 5,000,000 is
                ' shown as "2.34B".
                str = String.Format("{0:#,,,.##}B", n - 5000000)
            End If
            Return str
        End Function

    End Class

    ''' <summary>
    ''' A named column with its type name and selection state; Checked drives FunVisible, while Fun,
    ''' Desc and ArrangeID hold per-column settings that callers read and set.
    ''' </summary>
    <Serializable()> Public Class CheckedColumn

        Private m_Name As String
        Private m_Format As String
        Private m_Checked As Boolean = False
        Private m_Function As String = ""
        Private m_Desc As Boolean = False
        Private m_ArrangeID As Integer = 0

        Public Property Name As String
            Get
                Return Me.m_Name
            End Get
            Set(ByVal value As String)
                Me.m_Name = value
            End Set
        End Property

        Public Property Format As String
            Get
                Return Me.m_Format
            End Get
            Set(ByVal value As String)
                Me.m_Format = value
            End Set
        End Property

        ''' <summary>
        ''' Picks a brush by the trimmed type name, so " POSIXct " gives MidnightBlue and any
        ''' unlisted name gives Black; Format must be set, since Trim is called on it.
        ''' </summary>
        Public ReadOnly Property Color() As System.Windows.Media.SolidColorBrush
            Get

                Select Case Me.Format.Trim
                    Case "character"
                        Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Brown)
                    Case "factor"
                        Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 78, 0, 0))
                    Case "numeric", "complex", "double", "integer", "single", "raw"
                        Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Teal)
                    Case "date", "datetime", "POSIXct", "POSIXlt", "POSIXt", "Date"
                        Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.MidnightBlue)
                    Case "logical"
                        Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.DarkGray)
                    Case Else
                        Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)
                End Select

            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return Me.m_Checked
            End Get
            Set(ByVal value As Boolean)
                Me.m_Checked = value
            End Set
        End Property

        Public Property Fun As String
            Get
                Return Me.m_Function
            End Get
            Set(ByVal value As String)
                Me.m_Function = value
            End Set
        End Property

        Public Property Desc As Boolean
            Get
                Return Me.m_Desc
            End Get
            Set(ByVal value As Boolean)
                Me.m_Desc = value
            End Set
        End Property

        Public Property ArrangeID As Integer
            Get
                Return Me.m_ArrangeID
            End Get
            Set(ByVal value As Integer)
                Me.m_ArrangeID = value
            End Set
        End Property

        ''' <summary>
        ''' Shows the function setting only while the column is checked; Collapsed rather than
        ''' Hidden means the element takes no layout space.
        ''' </summary>
        Public ReadOnly Property FunVisible As System.Windows.Visibility
            Get
                If Me.Checked Then
                    Return Windows.Visibility.Visible
                Else
                    Return Windows.Visibility.Collapsed
                End If
            End Get
        End Property

        ''' <summary>
        ''' Checked, Fun, Desc and ArrangeID start from their field defaults of False, empty, False
        ''' and 0.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal Format As String)
            Me.m_Name = Name
            Me.m_Format = Format
        End Sub

    End Class

    <Serializable()> Partial Public Class DataSet2

        Private m_Name As String
        ''' <summary>
        ''' Starts True, and the Objects setter also sets it True; the icon and execute-image
        ''' properties below switch on it.
        ''' </summary>
        Private m_Updated As Boolean = True
        Private m_RunID As Integer = 0
        Private m_Info As New DataProcClass.DataSetInfo
        ''' <summary>
        ''' Entries are late bound: LoadProperties expects each one to expose isEnabled and an Info
        ''' with the same members as DataSetInfo.
        ''' </summary>
        Private m_Objects As List(Of Object) = New List(Of Object)

        Public ReadOnly Property Text As String
            Get
                Return "DataSet"
            End Get
        End Property
        Public Property Name As String
            Get
                Return Me.m_Name
            End Get
            Set(ByVal value As String)
                Me.m_Name = value
            End Set
        End Property
        ''' <summary>
        ''' Returns a resource path to one of two icons, chosen by Updated.
        ''' </summary>
        Public ReadOnly Property DocumentType As String
            Get
                If Me.Updated = False Then
                    Return "/Norvetix;component/Images/function/Database_16_2.png"
                Else
                    Return "/Norvetix;component/Images/function/Database_16_3.png"
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns an empty string when updated, and otherwise the path of the execute image.
        ''' </summary>
        Public ReadOnly Property ImgExecute As String
            Get
                If Me.Updated = True Then
                    Return ""
                Else
                    Return "images/Execute_16_2.png"
                End If
            End Get
        End Property
        Public Property Updated As Boolean
            Get
                Return Me.m_Updated
            End Get
            Set(ByVal value As Boolean)
                Me.m_Updated = value
            End Set
        End Property
        Public Property RunID As Integer
            Get
                Return Me.m_RunID
            End Get
            Set(ByVal value As Integer)
                Me.m_RunID = value
            End Set
        End Property
        Public Property Info() As DataProcClass.DataSetInfo
            Get
                Return Me.m_Info
            End Get
            Set(ByVal Value As DataProcClass.DataSetInfo)
                Me.m_Info = Value
            End Set
        End Property
        ''' <summary>
        ''' Untyped, so it returns Object; it hands back the live Final_Columns list of Info, not a
        ''' copy.
        ''' </summary>
        Public ReadOnly Property Columns()
            Get
                Return Info.Final_Columns
            End Get
        End Property
        ''' <summary>
        ''' Replacing the list marks the data set as updated, but changing items inside the returned
        ''' list does not.
        ''' </summary>
        Public Property Objects() As List(Of Object)
            Get
                Return Me.m_Objects
            End Get
            Set(ByVal value As List(Of Object))
                Me.Updated = True
                Me.m_Objects = value
            End Set
        End Property

        Public Sub New(ByVal Name As String)
            Me.m_Name = Name
        End Sub

        ''' <summary>
        ''' Fills Info on the enabled objects in order from a text file, deletes the file, then
        ''' copies the last enabled object's Info into this data set. Nothing happens when the file
        ''' is absent, so a second call after the delete does nothing until the file is written
        ''' again.
        ''' </summary>
        Public Sub LoadProperties()
            ' Any exception ends the method silently; if it is thrown while reading, the file is
            ' not deleted and the objects keep whatever was set before it.
            Try
                ' Name "sales" with RunID 3 gives "sales3.txt" in the Norvetix folder under the
                ' temp path.
                Dim FilePath As String = Path.Combine(Path.Combine(Path.GetTempPath, "Norvetix"), Me.m_Name & Me.RunID & ".txt")
                Dim SCount As Integer = 0

                If File.Exists(FilePath) Then
                    Using sr = New StreamReader(FilePath)

                    ' Resets every object first, so objects that no line reaches end with empty
                    ' lists and zero counts rather than values from an earlier load.
                    For Iterator As Integer = 0 To Me.Objects.Count - 1
                        Me.Objects(Iterator).Info.Final_Columns.Clear()
                        Me.Objects(Iterator).Info.Final_ColumnsDef.Clear()
                        Me.Objects(Iterator).Info.NColumns = 0
                        Me.Objects(Iterator).Info.NRows = 0
                        Me.Objects(Iterator).Info.m_Size = 0
                    Next

                    Do Until sr.EndOfStream
                        Dim line As String = sr.ReadLine()

                        If line.Length > 0 Then
                            ' Removes spaces, plus signs, greater-than signs and double quotes, so
                            ' column names also lose any inner spaces.
                            line = line.ToString.Replace(" ", "").Replace("+", "").Replace(">", "").Replace("""", "").Replace(vbCrLf, "")

                            ' Fields are positional: 4 is size, 5 column count, 6 row count, 7
                            ' column names split by "|", and 8 definitions split by ","; for
                            ' example "a:b:c:d:2048:3:10:x|y|z:n,c,n" gives 3 columns, 10 rows, a
                            ' Size reading of 2, and names x, y, z paired with n, c, n.
                            Dim arrLine As String() = line.Split(":")

                            ' A line without a colon gives one field and is skipped without using
                            ' up an object.
                            If arrLine.Length > 1 Then
                                Dim TCount As Integer = 0
                                ' Counts the disabled objects from SCount on, so the line goes to
                                ' the next enabled one. With objects enabled, disabled, disabled,
                                ' enabled, the first line fills object 0 and the second skips 1
                                ' and 2 to fill object 3.
                                For Iterator As Integer = SCount To Me.Objects.Count - 1
                                    If Not Me.Objects(Iterator).isEnabled = False Then Exit For
                                    TCount = TCount + 1
                                Next

                                SCount = SCount + TCount

                                ' Reached when only disabled objects remain, so any further lines
                                ' are ignored; in the example above, a third line ends the read
                                ' here with SCount 4.
                                If SCount = Me.Objects.Count Then Exit Do

                                Me.Objects(SCount).Info.NColumns = arrLine(5)
                                Me.Objects(SCount).Info.NRows = arrLine(6)
                                ' Goes through the setter, which stores the raw value in m_Size.
                                Me.Objects(SCount).Info.Size = arrLine(4)

                                Dim arrColumns As String() = arrLine(7).Split("|")
                                Dim arrNames As String() = arrLine(8).Split(",")

                                ' Clears the old lists before they are replaced, so any other
                                ' holder of those list references sees them emptied too.
                                If Not IsNothing(Me.Objects(SCount).Info.Final_Columns) Then
                                    Me.Objects(SCount).Info.Final_Columns.Clear()
                                    Me.Objects(SCount).Info.Final_ColumnsDef.Clear()
                                End If

                                Dim Final_Columns As New List(Of String)
                                Dim Final_ColumnsDef As New List(Of String)

                                If arrColumns.Length > 0 Then
                                    For Iterator As Integer = 0 To arrColumns.Length - 1
                                        Final_Columns.Add(arrColumns(Iterator))
                                        ' Pairs by index, so field 8 needs at least as many
                                        ' entries as field 7; fewer raises an exception that the
                                        ' Catch swallows.
                                        Final_ColumnsDef.Add(arrNames(Iterator))
                                    Next
                                End If

                                Me.Objects(SCount).Info.Final_Columns = Final_Columns
                                Me.Objects(SCount).Info.Final_ColumnsDef = Final_ColumnsDef

                                ' Moves past the object just filled, so the next line targets the
                                ' following one.
                                SCount = SCount + 1

                            End If
                        End If
                    Loop
                    End Using

                    ' Runs after the Using block has closed the reader, so the file is no longer
                    ' held open when it is deleted.
                    System.IO.File.Delete(FilePath)

                    ' Scans from the end, so the data set takes the Info of the last enabled
                    ' object; if none is enabled, its own Info is left as it was.
                    For Iterator As Integer = Me.Objects.Count - 1 To 0 Step -1
                        If Me.Objects(Iterator).isEnabled Then

                            Me.Info.Final_Columns.Clear()
                            Me.Info.Final_ColumnsDef.Clear()

                            Me.Info.Final_Columns.AddRange(Me.Objects(Iterator).Info.Final_Columns)
                            Me.Info.Final_ColumnsDef.AddRange(Me.Objects(Iterator).Info.Final_ColumnsDef)
                            Me.Info.NColumns = Me.Objects(Iterator).Info.NColumns
                            Me.Info.NRows = Me.Objects(Iterator).Info.NRows
                            ' Copies m_Size rather than Size, since Size would return the value
                            ' already divided by 1024 and the setter would store it that way.
                            Me.Info.Size = Me.Objects(Iterator).Info.m_Size
                            Exit For
                        End If
                    Next
                    ' These refreshes run only after a file has been read.
                    Functions.ActiveProject.LoadDataSetsToPanelOnBackground()
                    Functions.RefreshPlotDefinition()

                End If
            Catch ex As Exception

            End Try
        End Sub

    End Class

End Class
