' Code-behind for a docked project panel with two lists. One list shows the application-wide
' datasets (My.Application.lst_DataSets) and the other shows plot-like items
' (My.Application.lst_Plot); a grid shows the columns of the dataset that is selected. Menu and
' mouse handlers read the current selection, build R command text and pass it to StreamInput, or
' they add, copy or remove entries in the two shared lists. Each list control is bound to a ToList
' copy, so after any change to the shared lists a reload or Display call must run before the panel
' shows it. FirstLoad keeps the selection and radio-button handlers inert until the first Loaded
' event has run. New and copied names are checked against the names in both shared lists.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports DataClass
Imports Xceed.Wpf.AvalonDock
Imports Xceed.Wpf.AvalonDock.Layout
''' <summary>
''' The project panel. ActiveProject points to the first instance that gets loaded, and the handlers
''' read or set ActivePlot and ActiveConsole.
''' </summary>
Public Class cProject

    ''' <summary>
    ''' Stays True until the first Loaded event. While it is True, the selection-changed and
    ''' radio-button handlers do nothing, so events raised while the XAML is still building cannot
    ''' touch half-initialised lists.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    ''' <summary>
    ''' Created on the first sound notification and then reused, so the wave file is opened only
    ''' once for each panel.
    ''' </summary>
    Private player As MediaPlayer
    ''' <summary>
    ''' A row of the column grid: a column name and its type text. The type text drives an icon path
    ''' and a text brush.
    ''' </summary>
    Public Class Colss
        Private m_Name As String
        Private m_Format As String
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        Public Property Format As String
            Get
                Return m_Format
            End Get
            Set(value As String)
                m_Format = value
            End Set
        End Property
        ''' <summary>
        ''' Matches the trimmed Format text with case-sensitive Select Case, which is why both
        ''' "date" and "Date" are listed. For example, "integer" gives the numeric-style icon path,
        ''' and "list" falls to Case Else and gives an empty path. If Format is Nothing, Trim
        ''' throws.
        ''' </summary>
        ReadOnly Property Img As String
            Get
                Dim nnm As String = ""
                Select Case Format.Trim
                    Case "character" : nnm = "/Norvetix;component/Controls/images/format_string_16.png"
                    Case "factor" : nnm = "/Norvetix;component/Controls/images/format_string_16.png"
                    Case "complex" : nnm = "/Norvetix;component/Controls/images/format_numeric_16.png"
                    Case "double" : nnm = "/Norvetix;component/Controls/images/format_numeric_16.png"
                    Case "integer" : nnm = "/Norvetix;component/Controls/images/format_numeric_16.png"
                    Case "numeric" : nnm = "/Norvetix;component/Controls/images/format_numeric_16.png"
                    Case "single" : nnm = "/Norvetix;component/Controls/images/format_numeric_16.png"
                    Case "raw" : nnm = "/Norvetix;component/Controls/images/format_numeric_16.png"
                    Case "date" : nnm = "/Norvetix;component/Controls/images/format_date_16.png"
                    Case "datetime" : nnm = "/Norvetix;component/Controls/images/format_date_16.png"
                    Case "POSIXct" : nnm = "/Norvetix;component/Controls/images/format_date_16.png"
                    Case "POSIXlt" : nnm = "/Norvetix;component/Controls/images/format_date_16.png"
                    Case "POSIXt" : nnm = "/Norvetix;component/Controls/images/format_date_16.png"
                    Case "Date" : nnm = "/Norvetix;component/Controls/images/format_date_16.png"
                    Case "logical" : nnm = "/Norvetix;component/Controls/images/format_boolean_16.png"
                    Case Else
                        nnm = ""
                End Select
                Return nnm
            End Get

        End Property
        ''' <summary>
        ''' Uses the same grouping as Img: text types get brown or a dark red, numeric types teal,
        ''' date types midnight blue, and logical dark gray. Any other text, such as "list", gets
        ''' black. A new brush is built on each read.
        ''' </summary>
        ReadOnly Property Color As Media.SolidColorBrush
            Get
                Dim nnc As Media.SolidColorBrush
                Select Case Format.Trim
                    Case "character" : nnc = New SolidColorBrush(Colors.Brown)
                    Case "factor" : nnc = New SolidColorBrush(Media.Color.FromArgb(255, 78, 0, 0))
                    Case "complex" : nnc = New SolidColorBrush(Colors.Teal)
                    Case "double" : nnc = New SolidColorBrush(Colors.Teal)
                    Case "integer" : nnc = New SolidColorBrush(Colors.Teal)
                    Case "numeric" : nnc = New SolidColorBrush(Colors.Teal)
                    Case "single" : nnc = New SolidColorBrush(Colors.Teal)
                    Case "raw" : nnc = New SolidColorBrush(Colors.Teal)
                    Case "date" : nnc = New SolidColorBrush(Colors.MidnightBlue)
                    Case "datetime" : nnc = New SolidColorBrush(Colors.MidnightBlue)
                    Case "POSIXct" : nnc = New SolidColorBrush(Colors.MidnightBlue)
                    Case "POSIXlt" : nnc = New SolidColorBrush(Colors.MidnightBlue)
                    Case "POSIXt" : nnc = New SolidColorBrush(Colors.MidnightBlue)
                    Case "Date" : nnc = New SolidColorBrush(Colors.MidnightBlue)
                    Case "logical" : nnc = New SolidColorBrush(Colors.DarkGray)
                    Case Else
                        nnc = New SolidColorBrush(Colors.Black)
                End Select
                Return nnc
            End Get
        End Property
        ''' <summary>
        ''' Stores the two arguments directly, with no trimming. Trimming happens only when Img or
        ''' Color is read.
        ''' </summary>
        Sub New(Name As String, Format As String)
            m_Name = Name
            m_Format = Format
        End Sub
    End Class

    ''' <summary>
    ''' ActiveProject is set on the first load only. WPF can raise Loaded again when the control is
    ''' re-hosted, and on every such load both lists are re-bound from the shared application lists.
    ''' </summary>
    Private Sub cProject_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            If FirstLoad Then
                ActiveProject = Me
                FirstLoad = False
            End If
        Catch ex As Exception

        End Try
        ' Plots are loaded before datasets. Each load also calls ActualizeRibbons.
        LoadPlotsToPanel()
        LoadDataSetsToPanel()

    End Sub

    ''' <summary>
    ''' Re-binds the dataset list on the calling thread. Any exception, such as a call from a non-UI
    ''' thread, is swallowed. LoadDataSetsToPanelOnBackground is the variant for other threads.
    ''' </summary>
    Sub LoadDataSetsToPanel()
        Try
            ' The source is cleared first, so the control drops its old items and selection before
            ' it takes the new copy.
            myDataSetList.ItemsSource = Nothing
            ' ToList makes a copy, so the panel shows lst_DataSets as it was at this moment. Later
            ' calls to Add or Remove on the shared list stay hidden until the panel is reloaded.
            myDataSetList.ItemsSource = My.Application.lst_DataSets.ToList
            ActualizeRibbons()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does the same re-bind through Dispatcher.Invoke, which runs the lambda on the UI thread and
    ''' waits for it. A worker thread can therefore call this after it adds a dataset.
    ''' </summary>
    Sub LoadDataSetsToPanelOnBackground()
        Try
            Me.Dispatcher.Invoke(Sub()
                                     myDataSetList.ItemsSource = Nothing
                                     myDataSetList.ItemsSource = My.Application.lst_DataSets.ToList

                                     ' The sound plays only when the Sound_Dataset setting is on.
                                     ' The wave file is read from the application's install
                                     ' directory.
                                     If My.Application.Norvetix_settings.Sound_Dataset Then
                                         If player Is Nothing Then
                                             player = New MediaPlayer
                                             player.Open(New Uri(IO.Path.Combine(My.Application.Info.DirectoryPath, "beep-Dataset.wav")))
                                         End If
                                         ' The shared player is rewound before Play, so a second
                                         ' notification starts from the beginning and does not
                                         ' resume at the end of the last one.
                                         player.Position = TimeSpan.Zero
                                         player.Play()
                                     End If

                                     ActualizeRibbons()
                                 End Sub)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Re-binds the plot list from a ToList copy of lst_Plot in the same way that
    ''' LoadDataSetsToPanel handles datasets.
    ''' </summary>
    Sub LoadPlotsToPanel()
        Try
            myPlotsList.ItemsSource = Nothing
            myPlotsList.ItemsSource = My.Application.lst_Plot.ToList
            ActualizeRibbons()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes every selected dataset from the R session and from the project after a Yes/No
    ''' confirmation. DisplayDataSets runs whatever the answer was.
    ''' </summary>
    Sub CloseDocument()
        Try
            If MessageBox.Show("Can you really remove selected dataset from project?", "Remove dataset", MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.Yes Then
                ' Iterating SelectedItems while removing from lst_DataSets works because the list
                ' control is bound to a separate copy, so Remove does not change SelectedItems
                ' during the loop.
                For Each ls As DataProcClass.DataSet2 In myDataSetList.SelectedItems
                    'remove all
                    StreamInput("if(exists(as.character(substitute(" & ls.Name & ")))){" & "rm(" & ls.Name & ")}")
                    My.Application.lst_DataSets.Remove(ls)
                Next
            End If
            DisplayDataSets()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the selected dataset with R's fix() editor. When several are selected, a message is
    ''' shown instead. With nothing selected, nld is Nothing, the exception from nld.Name is caught,
    ''' and nothing happens.
    ''' </summary>
    Sub ShowDocument()
        Try
            If myDataSetList.SelectedItems.Count > 1 Then
                MessageBox.Show("Select only one data set.", "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else
                Dim nld As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
                ' For the name df1 this sends fix(df1) followed by a line break.
                StreamInput("fix(" & nld.Name & ")" & vbCrLf)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the selected dataset as an interactive DT datatable. The single-selection check and
    ''' the silent result with no selection work as in ShowDocument.
    ''' </summary>
    Sub DisplayDocument()
        Try
            If myDataSetList.SelectedItems.Count > 1 Then
                MessageBox.Show("Select only one data set.", "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else
                Dim nld As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
                ' Loads the DT package quietly, then calls datatable with the RowReorder, Buttons,
                ' ColReorder and KeyTable extensions, a filter row at the top, 15 rows per page,
                ' column visibility, copy, PDF and print buttons, and 100% width and height. The
                ' column with index 5 gets the dt-center class.
                StreamInput("suppressMessages(require(DT))" & vbCrLf &
                            "datatable(" + nld.Name + ",extensions = c(" + """RowReorder""" + "," + """Buttons""" + "," + """ColReorder""" + "," + """KeyTable""" + ")," +
                                                          "filter = " + """top""" + "," +
                                                          "options = list(columnDefs = list(list(className = " + "'dt-center', targets = 5" + ")),pageLength = 15,dom = " + "'Bfrtip'" + "," +
                                                          "buttons = c(" + "'colvis'" + "," + "'pageLength'" + "," + "'copy', " + "'pdf'" + "," + " 'print'),colReorder = TRUE, rowReorder = TRUE," +
                                                          "keys = TRUE," +
                                                          "searchHighlight = TRUE  )," +
                                                          "width=" + """100%""" + ", " +
                                                          "height=" + """100%""" + ")" _
                            & vbCrLf)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as DisplayDocument, but the table holds psych::describe of the dataset, with one row of
    ''' descriptive statistics for each variable and not the raw rows.
    ''' </summary>
    Sub DisplayStatistics()
        Try
            If myDataSetList.SelectedItems.Count > 1 Then
                MessageBox.Show("Select only one data set.", "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else
                Dim nld As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
                ' Only the first argument of datatable differs from DisplayDocument. Here it is
                ' psych::describe(name), so the psych package must be installed in R.
                StreamInput("suppressMessages(require(DT))" & vbCrLf &
                            "datatable(psych::describe(" + nld.Name + "),extensions = c(" + """RowReorder""" + "," + """Buttons""" + "," + """ColReorder""" + "," + """KeyTable""" + ")," +
                                                          "filter = " + """top""" + "," +
                                                          "options = list(columnDefs = list(list(className = " + "'dt-center', targets = 5" + ")),pageLength = 15,dom = " + "'Bfrtip'" + "," +
                                                          "buttons = c(" + "'colvis'" + "," + "'pageLength'" + "," + "'copy', " + "'pdf'" + "," + " 'print'),colReorder = TRUE, rowReorder = TRUE," +
                                                          "keys = TRUE," +
                                                          "searchHighlight = TRUE  )," +
                                                          "width=" + """100%""" + ", " +
                                                          "height=" + """100%""" + ")" _
                            & vbCrLf)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the column grid for a single selected dataset and passes the selection to
    ''' LoadPlotDefinition.
    ''' </summary>
    Private Sub myDataSetList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If Not FirstLoad Then
                ' The grid is cleared before the checks, so a multi-selection or an empty
                ' selection leaves it empty and never shows the previous dataset's columns.
                myDataSetColumns.ItemsSource = Nothing
                If (myDataSetList.Items.Count > 0) Then
                    ' Returns unless exactly one item is selected. Or evaluates both sides, which
                    ' is harmless here because both are plain counts.
                    If myDataSetList.SelectedItems.Count = 0 Or myDataSetList.SelectedItems.Count > 1 Then Return
                    ' sel is typed Object, so Info and its members are resolved late-bound. Any
                    ' item type that has these members works, and VB's case-insensitive binding
                    ' lets sel.info and sel.Info reach the same member.
                    Dim sel As Object = myDataSetList.SelectedItem
                    LoadPlotDefinition(sel)
                    If Not IsNothing(sel.info) Then
                        If sel.Info.Final_Columns.Count > 0 Then
                            Dim ls As New List(Of Colss)
                            ' Pairs names and type texts by index. If Final_Columns has 3 entries,
                            ' Final_ColumnsDef(0) to Final_ColumnsDef(2) are read, so the type
                            ' list must be at least as long. If it is shorter, the exception is
                            ' caught and the grid stays empty.
                            For i = 0 To sel.Info.Final_Columns.Count - 1
                                ls.Add(New Colss(sel.Info.Final_Columns(i), sel.Info.Final_ColumnsDef(i)))
                            Next
                            myDataSetColumns.ItemsSource = ls
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Switches to the data view.
    ''' </summary>
    Private Sub RadioButton_Checked(sender As Object, e As RoutedEventArgs)
        Try
            If Not FirstLoad Then
                grd_Data.Visibility = Windows.Visibility.Visible
                grd_Plot.Visibility = Windows.Visibility.Collapsed
                ' Clearing both selections raises their SelectionChanged handlers with zero items
                ' selected, so those handlers return early and the dataset column grid is cleared.
                myDataSetList.SelectedIndex = -1
                myPlotsList.SelectedIndex = -1
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Switches to the plot view and clears both selections for the same reason as
    ''' RadioButton_Checked.
    ''' </summary>
    Private Sub RadioButton_Checked_1(sender As Object, e As RoutedEventArgs)
        Try
            If Not FirstLoad Then
                grd_Data.Visibility = Windows.Visibility.Collapsed
                grd_Plot.Visibility = Windows.Visibility.Visible
                myDataSetList.SelectedIndex = -1
                myPlotsList.SelectedIndex = -1
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Removes the selected plot items from R and from lst_Plot after confirmation. The loop can
    ''' remove items safely for the same reason as in CloseDocument.
    ''' </summary>
    Sub ClosePlot()
        Try
            If MessageBox.Show("Can you really remove selected plots from project?", "Remove plot", MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.Yes Then
                ' ls has no declared type, so Name is read late-bound. This lets every kind of
                ' item in the plot list be handled by one loop.
                For Each ls In myPlotsList.SelectedItems
                    'remove all
                    StreamInput("if(exists(as.character(substitute(" & ls.Name & ")))){" & "rm(" & ls.Name & ")}")
                    My.Application.lst_Plot.Remove(ls)
                Next
            End If
            ' The list refresh and the reset of the main window's plot definition run even when
            ' the user answers No.
            DisplayPlots()
            LoadPlotDefinition(Nothing)
            With CType(My.Application.MainWindow, MainWindow)
                .myPlotDefinition.CurrentPlot = Nothing
                .myPlotDefinition.LoadPlot(Nothing)
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passes the plot item to LoadPlotDefinition only when exactly one item is selected. A cleared
    ''' or multiple selection leaves the definition as it is.
    ''' </summary>
    Private Sub myPlotsList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If Not FirstLoad Then
                If (myPlotsList.Items.Count > 0) Then
                    If myPlotsList.SelectedItems.Count = 0 Or myPlotsList.SelectedItems.Count > 1 Then Return
                    LoadPlotDefinition(myPlotsList.SelectedItem)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only re-binds the dataset list. The plot list is left as it is.
    ''' </summary>
    Private Sub btn_ReloadAllData_Click(sender As Object, e As RoutedEventArgs)
        LoadDataSetsToPanel()
    End Sub

    ''' <summary>
    ''' Copies the R code of every object of the selected dataset to the clipboard, in list order,
    ''' as one script.
    ''' </summary>
    Private Sub CopyScript_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' When run.isRegistered is false, only a message is shown and nothing is copied.
            If Not run.isRegistered Then
                MessageBox.Show("Available only in the Professional version.", "Demo version", MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Return
            End If
            If myDataSetList.SelectedItems.Count > 1 Then
                MessageBox.Show("Select only one data set.", "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else
                Dim nld As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
                Dim rds As String = ""
                ' With nothing selected, nld.Objects throws, the exception is caught, and the
                ' clipboard is left unchanged.
                For i = 0 To nld.Objects.Count - 1
                    Dim rcd As String = ""
                    rcd = nld.Objects(i).RCode
                    ' Each run of CR and LF characters becomes a single CRLF, so blank lines are
                    ' dropped. For example, "a\r\n\r\nb" becomes "a\r\nb".
                    rcd = Regex.Replace(rcd, "[\r\n]+", vbCrLf)
                    ' Each piece is made to end with CRLF so that the next object's code starts on
                    ' a new line. The example above becomes "a\r\nb\r\n".
                    If Not rcd.EndsWith(vbCrLf) Then rcd = rcd & vbCrLf
                    rds = rds & rcd
                Next
                Clipboard.SetText(rds)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A double-click on any plot item selects the main window's plot definition pane.
    ''' </summary>
    Private Sub myPlotsList_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try
            If myPlotsList.SelectedIndex >= 0 Then
                With CType(My.Application.MainWindow, MainWindow)
                    .pnl_PlotDef.IsSelected = True
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The Delete key removes the selected dataset after a Yes/No question. Any other key is
    ''' ignored.
    ''' </summary>
    Private Sub myDataSetList_KeyDown(sender As Object, e As KeyEventArgs)
        Try
            If e.Key = Key.Delete Then
                If MessageBox.Show("Can you really remove selected dataset?", "Remove Dataset", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                    ' Delete removes only SelectedItem, the first selected dataset, and its R
                    ' object; CloseDocument handles every selected item.
                    StreamInput("if(exists(as.character(substitute(" & myDataSetList.SelectedItem.Name & ")))){" & "rm(" & myDataSetList.SelectedItem.Name & ")}")
                    ' Remove is passed the bound item object, so the shared list must hold that
                    ' same object for the entry to be found. The panel is then re-bound so that
                    ' the item disappears.
                    My.Application.lst_DataSets.Remove(myDataSetList.SelectedItem)
                    LoadDataSetsToPanel()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The Delete key removes the selected plot item after a Yes/No question. With nothing
    ''' selected, the late-bound SelectedItem.Name throws after the question, and the exception is
    ''' caught.
    ''' </summary>
    Private Sub myPlotsList_KeyDown(sender As Object, e As KeyEventArgs)
        Try
            If e.Key = Key.Delete Then
                If MessageBox.Show("Can you really remove selected plot?", "Remove Plot", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                    ' Only SelectedItem is removed, with its R object. The definition panel
                    ' is then cleared.
                    StreamInput("if(exists(as.character(substitute(" & myPlotsList.SelectedItem.Name & ")))){" & "rm(" & myPlotsList.SelectedItem.Name & ")}")
                    My.Application.lst_Plot.Remove(myPlotsList.SelectedItem)
                    LoadPlotsToPanel()
                    With CType(My.Application.MainWindow, MainWindow)
                        .myPlotDefinition.CurrentPlot = Nothing
                        .myPlotDefinition.LoadPlot(Nothing)
                    End With
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected plot item's R code to the clipboard, with its trailing part trimmed
    ''' first. This works only when run.isRegistered is true.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            If run.isRegistered Then
                ' RCode is read late-bound, so any item type in the plot list that has that member
                ' can be copied.
                If Not IsNothing(myPlotsList.SelectedItem) Then
                    Dim rc As String = myPlotsList.SelectedItem.RCode
                    If rc.EndsWith(vbCrLf) Then rc = rc.Substring(0, rc.Length - 3)
                    If rc.EndsWith("+") Then rc = rc.Substring(0, rc.Length - 2)
                    Clipboard.SetText(rc)
                End If
            Else
                MessageBox.Show("Available only in the Professional version.", "Demo version", MessageBoxButton.OK, MessageBoxImage.Asterisk)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Duplicates the selected plot item under a new name. The branch is chosen by the item's Text
    ''' value, and an item whose Text matches none of the branches is ignored.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            If Not IsNothing(myPlotsList.SelectedItem) Then
                ' Each branch follows the same steps: cast to the concrete type, ask for a name,
                ' reject it if it matches any name in lst_Plot or lst_DataSets, deep-clone,
                ' rename, add and redisplay.
                If myPlotsList.SelectedItem.Text = "Plot" Then
                    Dim nplt As Plot = CType(myPlotsList.SelectedItem, Plot)
                    ' The prompt defaults to "Copy_" plus the current name, so Plot1 suggests
                    ' Copy_Plot1. Cancel returns an empty string, which skips the copy.
                    Dim nnam As String = InputBox("New plot name", "Copy Plot", "Copy_" & nplt.Name)
                    ' The name is used exactly as typed. Unlike new_plot_Click, no spaces or
                    ' punctuation are stripped here.
                    If nnam <> "" Then
                        Dim nplr As Plot
                        ' Plot and dataset names share one namespace because both become R object
                        ' names, so a clash with either list stops the copy.
                        For i = 0 To My.Application.lst_Plot.Count - 1
                            If nnam = My.Application.lst_Plot(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        For i = 0 To My.Application.lst_DataSets.Count - 1
                            If nnam = My.Application.lst_DataSets(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        nplr = New Plot(nnam)
                        nplr = DeepClone(nplt)
                        nplr.Name = nnam
                        My.Application.lst_Plot.Add(nplr)
                        DisplayPlots()
                    End If
                ElseIf myPlotsList.SelectedItem.Text = "Table" Then
                    ' A table copy is checked against both lists just like a plot copy. The prompt
                    ' still says "New plot name".
                    Dim ntbl As DataClass.Table = CType(myPlotsList.SelectedItem, DataClass.Table)
                    Dim nnam As String = InputBox("New plot name", "Copy Plot", "Copy_" & ntbl.Name)
                    If nnam <> "" Then
                        Dim ntbr As DataClass.Table
                        For i = 0 To My.Application.lst_Plot.Count - 1
                            If nnam = My.Application.lst_Plot(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        For i = 0 To My.Application.lst_DataSets.Count - 1
                            If nnam = My.Application.lst_DataSets(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        ntbr = New DataClass.Table(nnam)
                        ntbr = DeepClone(ntbl)
                        ntbr.Name = nnam
                        My.Application.lst_Plot.Add(ntbr)
                        DisplayPlots()
                    End If
                ElseIf myPlotsList.SelectedItem.Text = "Image" Then
                    ' An image copy uses the same steps, with _Image as the cloned type.
                    Dim nimr As _Image = CType(myPlotsList.SelectedItem, _Image)
                    Dim nnam As String = InputBox("New image name", "Copy Image", "Copy_" & nimr.Name)
                    If nnam <> "" Then
                        Dim nimg As _Image
                        For i = 0 To My.Application.lst_Plot.Count - 1
                            If nnam = My.Application.lst_Plot(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        For i = 0 To My.Application.lst_DataSets.Count - 1
                            If nnam = My.Application.lst_DataSets(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        nimg = New _Image(nnam)
                        nimg = DeepClone(nimr)
                        nimg.Name = nnam
                        My.Application.lst_Plot.Add(nimg)
                        DisplayPlots()
                    End If
                ElseIf myPlotsList.SelectedItem.Text = "Text" Then
                    ' A text item copy uses the same steps, with _Text as the cloned type.
                    Dim ntxt As _Text = CType(myPlotsList.SelectedItem, _Text)
                    Dim nnam As String = InputBox("New text name", "Copy Text", "Copy_" & ntxt.Name)
                    If nnam <> "" Then
                        Dim ntxtp As _Text
                        For i = 0 To My.Application.lst_Plot.Count - 1
                            If nnam = My.Application.lst_Plot(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        For i = 0 To My.Application.lst_DataSets.Count - 1
                            If nnam = My.Application.lst_DataSets(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        ntxtp = New _Text(nnam)
                        ntxtp = DeepClone(ntxt)
                        ntxtp.Name = nnam
                        My.Application.lst_Plot.Add(ntxtp)
                        DisplayPlots()
                    End If
                ElseIf myPlotsList.SelectedItem.Text = "TextParagraph" Then
                    ' A text paragraph copy uses the same steps, with _TextParagraph as the cloned
                    ' type.
                    Dim ntxt As _TextParagraph = CType(myPlotsList.SelectedItem, _TextParagraph)
                    Dim nnam As String = InputBox("New text paragraph name", "Copy Text Paragraph", "Copy_" & ntxt.Name)
                    If nnam <> "" Then
                        Dim ntxtp As _TextParagraph
                        For i = 0 To My.Application.lst_Plot.Count - 1
                            If nnam = My.Application.lst_Plot(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        For i = 0 To My.Application.lst_DataSets.Count - 1
                            If nnam = My.Application.lst_DataSets(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        ntxtp = New _TextParagraph(nnam)
                        ntxtp = DeepClone(ntxt)
                        ntxtp.Name = nnam
                        My.Application.lst_Plot.Add(ntxtp)
                        DisplayPlots()
                    End If
                ElseIf myPlotsList.SelectedItem.Text = "GridPanel" Then
                    ' A grid panel copy uses the same steps, with _grid_layout as the cloned type.
                    Dim ngui As _grid_layout = CType(myPlotsList.SelectedItem, _grid_layout)
                    Dim nnam As String = InputBox("New grid panel name", "Copy Grid Panel", "Copy_" & ngui.Name)
                    If nnam <> "" Then
                        Dim ngupn As _grid_layout
                        For i = 0 To My.Application.lst_Plot.Count - 1
                            If nnam = My.Application.lst_Plot(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        For i = 0 To My.Application.lst_DataSets.Count - 1
                            If nnam = My.Application.lst_DataSets(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        ngupn = New _grid_layout(nnam)
                        ngupn = DeepClone(ngui)
                        ngupn.Name = nnam
                        My.Application.lst_Plot.Add(ngupn)
                        DisplayPlots()
                    End If
                ElseIf myPlotsList.SelectedItem.Text = "Annotation" Then
                    ' An annotation copy uses the same steps, with _Annotation as the cloned type.
                    Dim nai As _Annotation = CType(myPlotsList.SelectedItem, _Annotation)
                    Dim nnam As String = InputBox("New annotation name", "Copy Annotation ", "Copy_" & nai.Name)
                    If nnam <> "" Then
                        Dim npai As _Annotation
                        For i = 0 To My.Application.lst_Plot.Count - 1
                            If nnam = My.Application.lst_Plot(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        For i = 0 To My.Application.lst_DataSets.Count - 1
                            If nnam = My.Application.lst_DataSets(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        npai = New _Annotation(nnam)
                        npai = DeepClone(nai)
                        npai.Name = nnam
                        My.Application.lst_Plot.Add(npai)
                        DisplayPlots()
                    End If
                ElseIf myPlotsList.SelectedItem.Text = "Pairs" Then
                    ' A pairs item copy uses the same steps, with _Pairs as the cloned type.
                    Dim nai As _Pairs = CType(myPlotsList.SelectedItem, _Pairs)
                    Dim nnam As String = InputBox("New pairs name", "Copy Pairs ", "Copy_" & nai.Name)
                    If nnam <> "" Then
                        Dim npai As _Pairs
                        For i = 0 To My.Application.lst_Plot.Count - 1
                            If nnam = My.Application.lst_Plot(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        For i = 0 To My.Application.lst_DataSets.Count - 1
                            If nnam = My.Application.lst_DataSets(i).Name Then
                                MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                                Return
                            End If
                        Next
                        npai = New _Pairs(nnam)
                        npai = DeepClone(nai)
                        npai.Name = nnam
                        My.Application.lst_Plot.Add(npai)
                        DisplayPlots()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Opens the selected dataset's R script, built as CopyScript_Click builds it, in a new
    ''' console's editor.
    ''' </summary>
    Private Sub EditScript_Click(sender As Object, e As RoutedEventArgs)
        ' Unlike CopyScript_Click, this handler has no check for multiple selection. It uses
        ' SelectedItem, which is the first of the selected items.
        Try
            If Not run.isRegistered Then
                MessageBox.Show("Available only in the Professional version.", "Demo version", MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Return
            End If
            Dim nld As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
            Dim rds As String = ""
            ' TrimEnd removes all trailing whitespace, including line breaks, before exactly one
            ' CRLF is appended. Each object's code therefore ends with a single line break even if
            ' its text ended in spaces.
            For i = 0 To nld.Objects.Count - 1
                rds = rds & Regex.Replace(nld.Objects(i).RCode, "[\r\n]+", vbCrLf).TrimEnd() & vbCrLf
            Next
            ' ActiveConsole is read after this call, so the text goes into the editor of whatever
            ' console is active once the call returns.
            CType(Application.Current.MainWindow, MainWindow).rb_ShowConsole_Click(Nothing, Nothing)
            ActiveConsole.myEditor2.Text = rds
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds an empty Plot under a name typed by the user and cleaned of whitespace and listed
    ''' punctuation.
    ''' </summary>
    Private Sub new_plot_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The suggested name is based on the current count. With 3 items in lst_Plot it
            ' suggests Plot4, and if Plot4 already exists, the uniqueness check below rejects it.
            Dim cnt As Integer = My.Application.lst_Plot.Count + 1
            Dim nnam As String = InputBox("Set new plot name.", "New Plot", "Plot" & cnt)
            If nnam <> "" Then
                ' Characters matched by this pattern are deleted from the name, so the stored name
                ' can be shorter than what was typed.
                Dim rgx As New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                ' Spaces, CRLF pairs and tabs are removed everywhere in the name, not only at the
                ' ends. "My Plot" becomes "MyPlot".
                nnam = nnam.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim rf2 As String = rgx.Replace(nnam, "")
                ' The cleaned name, not the typed one, is compared with every dataset and plot
                ' name.
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If rf2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your plot must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Return
                    End If
                Next
                For i = 0 To My.Application.lst_Plot.Count - 1
                    If rf2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your plot must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Return
                    End If
                Next
                ' A name that is empty after cleaning, for example one made only of punctuation,
                ' adds nothing and shows no message.
                If rf2.Length > 0 Then
                    My.Application.lst_Plot.Add(New Plot(rf2))
                    DisplayPlots()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For each selected column, sends an R print of a heading and then summary(dataset$column).
    ''' For dataset df and column age, the second command is summary(df$age).
    ''' </summary>
    Private Sub data_column_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' If no console exists, one is shown first; otherwise the existing console is focused.
            ' The commands are sent in either case.
            If myDataSetColumns.SelectedItems.Count > 0 Then
                If IsNothing(ActiveConsole) Then
                    CType(Application.Current.MainWindow, MainWindow).rb_ShowConsole_Click(Nothing, Nothing)
                Else
                    ActiveConsole.Focus()
                End If
                ' With no dataset selected, the With target is Nothing and the first .Name throws.
                ' The exception is caught and nothing is sent.
                With CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
                    For i = 0 To myDataSetColumns.SelectedItems.Count - 1
                        StreamInput("print(" & """Variable Summary : " & myDataSetColumns.SelectedItems(i).Name & """" & ")")
                        StreamInput("summary(" & .Name & "$" & myDataSetColumns.SelectedItems(i).Name & ")")
                    Next
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same as data_column_Click, but sends str() for each selected column, which shows its R
    ''' structure.
    ''' </summary>
    Private Sub data_column_str_Click(sender As Object, e As RoutedEventArgs)
        Try
            If myDataSetColumns.SelectedItems.Count > 0 Then
                If IsNothing(ActiveConsole) Then
                    CType(Application.Current.MainWindow, MainWindow).rb_ShowConsole_Click(Nothing, Nothing)
                Else
                    ActiveConsole.Focus()
                End If
                With CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
                    For i = 0 To myDataSetColumns.SelectedItems.Count - 1
                        StreamInput("print(" & """Variable Structure : " & myDataSetColumns.SelectedItems(i).Name & """" & ")")
                        ' For dataset df and column age this sends str(df$age).
                        StreamInput("str(" & .Name & "$" & myDataSetColumns.SelectedItems(i).Name & ")")
                    Next
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds an empty DataClass.Table with the same name cleaning, the same uniqueness checks and
    ''' the same count-based default, for example Table4 when lst_Plot holds 3 items.
    ''' </summary>
    Private Sub new_table_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The count covers every item in lst_Plot, not only tables.
            Dim cnt As Integer = My.Application.lst_Plot.Count + 1
            Dim nnam As String = InputBox("Set new table name.", "New Table", "Table" & cnt)
            If nnam <> "" Then
                Dim rgx As New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                nnam = nnam.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                Dim rf2 As String = rgx.Replace(nnam, "")
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If rf2 = My.Application.lst_DataSets(i).Name Then
                        MessageBox.Show("Name of your table must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Return
                    End If
                Next
                For i = 0 To My.Application.lst_Plot.Count - 1
                    If rf2 = My.Application.lst_Plot(i).Name Then
                        MessageBox.Show("Name of your table must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Return
                    End If
                Next
                If rf2.Length > 0 Then
                    My.Application.lst_Plot.Add(New DataClass.Table(rf2))
                    DisplayPlots()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sends the selected plot item's R code, plus a line break, to StreamInput. With nothing
    ''' selected, the exception is caught and nothing is sent.
    ''' </summary>
    Private Sub img_execute_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Try
            StreamInput(CType(myPlotsList.SelectedItem, Object).RCode & vbCrLf)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the selected plot item in the active plot document, first creating a document if there
    ''' is none.
    ''' </summary>
    Private Sub img_show_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Try
            ' With no ActivePlot, a new plot document is created, added to documentArea and made
            ' ActivePlot. Once it is laid out the click runs again and renders the selected item
            ' through the Else path.
            If IsNothing(ActivePlot) Then
                Dim nplt As New cPlotDocument
                Dim nlcLayoutDocument As New LayoutDocument
                ' PlotDocumentCounter numbers the new documents. When it is 1, the title is "Plot
                ' 1*" and the counter becomes 2.
                nlcLayoutDocument.Title = "Plot " & PlotDocumentCounter & "*"
                PlotDocumentCounter += 1
                nlcLayoutDocument.Content = nplt
                ActivePlot = nplt
                CType(My.Application.MainWindow, MainWindow).documentArea.Children.Add(nlcLayoutDocument)
                nlcLayoutDocument.IsSelected = True
                ' The document keeps a reference to its own layout pane.
                nplt.pnl = nlcLayoutDocument
                Dispatcher.BeginInvoke(DispatcherPriority.Loaded, New Action(Sub() img_show_MouseDown(sender, e)))
            Else
                ' The plot document takes the selected item late-bound. Its grid is emptied before
                ' RenderPlot, so output from the previous item does not remain.
                ActivePlot.Plot = myPlotsList.SelectedItem
                ActivePlot.myGRD.Children.Clear()
                ActivePlot.RenderPlot()
                ' The wait cursor is set after RenderPlot returns. This handler does not reset it.
                ActivePlot.Cursor = Cursors.Wait

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Calls ExecuteInR with False on the selected dataset. With nothing selected, it does nothing.
    ''' </summary>
    Private Sub img_run_MouseDown(sender As Object, e As MouseButtonEventArgs)
        Try
            Dim nld As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
            If Not IsNothing(nld) Then
                nld.ExecuteInR(False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each of these add handlers delegates to a project-level add routine.
    ''' </summary>
    Private Sub new_pairsplot_Click(sender As Object, e As RoutedEventArgs)
        addPairs()
    End Sub

    Private Sub new_text_Click(sender As Object, e As RoutedEventArgs)
        addTextObject()
    End Sub

    Private Sub new_textPagraph_Click(sender As Object, e As RoutedEventArgs)
        addTextParagraph()
    End Sub

    Private Sub new_Image_Click(sender As Object, e As RoutedEventArgs)
        addImage()
    End Sub

    Private Sub new_GridPanel_Click(sender As Object, e As RoutedEventArgs)
        addGridLayout()
    End Sub

    Private Sub new_Annotation_Click(sender As Object, e As RoutedEventArgs)
        addAnnotation()
    End Sub

    ''' <summary>
    ''' A double-click on a dataset also selects the main window's plot definition pane, just like a
    ''' double-click on a plot item.
    ''' </summary>
    Private Sub myDataSetList_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try
            If myDataSetList.SelectedIndex >= 0 Then
                With CType(My.Application.MainWindow, MainWindow)
                    .pnl_PlotDef.IsSelected = True
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The same as img_run_MouseDown except that ExecuteInR receives True.
    ''' </summary>
    Private Sub img_show_MouseDown_1(sender As Object, e As MouseButtonEventArgs)
        Try
            Dim nld As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
            If Not IsNothing(nld) Then
                nld.ExecuteInR(True)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reloads both panels from the shared lists, datasets first.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        LoadDataSetsToPanel()
        LoadPlotsToPanel()
    End Sub

    ''' <summary>
    ''' Creates a new dataset built from the selected one. It holds a single from_console object
    ''' that refers to the source dataset by name.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        Try
            Dim dset As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
            If Not IsNothing(dset) Then
                ' With 4 datasets the suggested name is Dataset_5. The name is then cleaned and
                ' checked exactly as in new_plot_Click.
                Dim cnt As Integer = My.Application.lst_DataSets.Count + 1
                Dim nnam As String = InputBox("Set new dataset name.", "New Dataset", "Dataset_" & cnt)
                If nnam <> "" Then
                    Dim rgx As New Regex("[[]|[]]|[(]|[)]|[{]|[}]|[=]|[!]|[%]|[/]|[\]|[|]|[*]|[-]|[,]|[+]|[~]|[:]|[<]|[>]|[@]|[$]|[']|[?]")
                    nnam = nnam.Trim.Replace(" ", "").Replace(vbCrLf, "").Replace(vbTab, "")
                    Dim rf2 As String = rgx.Replace(nnam, "")
                    For i = 0 To My.Application.lst_DataSets.Count - 1
                        If rf2 = My.Application.lst_DataSets(i).Name Then
                            MessageBox.Show("Name must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                            Return
                        End If
                    Next
                    For i = 0 To My.Application.lst_Plot.Count - 1
                        If rf2 = My.Application.lst_Plot(i).Name Then
                            MessageBox.Show("Name must be unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                            Return
                        End If
                    Next
                    If rf2.Length > 0 Then

                        Dim nlt As New DataProcClass.DataSet2(rf2)
                        ' The new object records only the source dataset's name, not a copy of its
                        ' data.
                        Dim nfc As New DataProcClass.from_console(nlt)
                        nfc.dataset = dset.Name
                        nlt.Objects.Add(nfc)
                        My.Application.lst_DataSets.Add(nlt)
                        ' The dataset is added to the shared list before it is executed, and the
                        ' panel is reloaded last.
                        nlt.ExecuteInR(True)
                        LoadDataSetsToPanel()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens an rpivotTable pivot view of the selected dataset, filling 100% of the width and
    ''' height.
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        Try
            Dim dset As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
            If Not IsNothing(dset) Then
                StreamInput("rpivotTable::rpivotTable(" & dset.Name & ", width=""100%"", height =""100%"")")
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the selected dataset under a new name. The name is checked against both lists but is
    ''' not cleaned, as in MenuItem_Click_1.
    ''' </summary>
    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        Try
            If Not IsNothing(myDataSetList.SelectedItem) Then
                Dim nplt As DataProcClass.DataSet2 = CType(myDataSetList.SelectedItem, DataProcClass.DataSet2)
                Dim nnam As String = InputBox("New dataset name", "Copy Dataset", "Copy_" & nplt.Name)
                If nnam <> "" Then
                    Dim nplr As DataProcClass.DataSet2
                    For i = 0 To My.Application.lst_Plot.Count - 1
                        If nnam = My.Application.lst_Plot(i).Name Then
                            MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                            Return
                        End If
                    Next
                    For i = 0 To My.Application.lst_DataSets.Count - 1
                        If nnam = My.Application.lst_DataSets(i).Name Then
                            MessageBox.Show("New name must be in project unique.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                            Return
                        End If
                    Next
                    nplr = New DataProcClass.DataSet2(nnam)
                    nplr = DeepClone(nplt)
                    nplr.Name = nnam
                    ' Only the clone is marked Updated. The source dataset is left as it is.
                    nplr.Updated = True
                    My.Application.lst_DataSets.Add(nplr)
                    ' DisplayDataSets is called to show the clone. This handler does not call
                    ' LoadDataSetsToPanel.
                    DisplayDataSets()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
