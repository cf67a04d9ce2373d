Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Ribbon
Imports System.Windows.Input
Imports Xceed.Wpf.AvalonDock
Imports Xceed.Wpf.AvalonDock.Layout

''' <summary>
''' MainWindow ties the ribbon, the AvalonDock document area and the project lifecycle together.
''' Ribbon clicks go to shared helpers such as AddGeomToPlot, addPlot and the dataset windows.
''' Projects are read and written with BinaryFormatter into My.Application.lst_DataSets and
''' lst_Plot. The shared ActivePlot, ActiveConsole and ActiveDataTable references are set when
''' documents are created and reset both in DocumentClosing and after every bulk clear of the
''' document area.
''' </summary>
Class MainWindow

#Region "Window Global Properies"

    ''' <summary>
    ''' One-shot request for rb_Open_Click: when it is non-empty the file dialog is skipped and this
    ''' path is used, then it is reset to "" before the file is read. Loaded sets it from
    ''' run.FileToOpen and Drop sets it for a confirmed .stgr file.
    ''' </summary>
    Public ProjectToOpen As String = ""
    ''' <summary>
    ''' Kept most-recent-first and bound to itm_recent_list. It is filled from settings on Loaded,
    ''' gets an entry moved or inserted at index 0 on open, save and applied import, and is written
    ''' back to settings on Closing.
    ''' </summary>
    Public RecentFiles As New List(Of MainWindow.Filesy)
    ''' <summary>
    ''' Set by a successful open or an applied partial import, and used as the starting file name in
    ''' the Save and Partial Save dialogs; while it is "" those dialogs start with no name.
    ''' </summary>
    Public lastFileName As String = ""

    ''' <summary>
    ''' Answering No sets e.Cancel so the window stays open. Answering Yes writes the recent list to
    ''' settings and stops the R process. An exception inside the Try is swallowed, so the close
    ''' then goes ahead without the rest of the steps.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            If MessageBox.Show("Can you really close Norvetix?", "Norvetix End", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                ' The settings list is rebuilt from scratch so its order matches RecentFiles. The
                ' loop exits after index 11, so at most 12 paths are stored: with 15 recent files
                ' only the first 12 (the most recent) survive a restart.
                My.Application.Norvetix_settings.ProjectFiles.Clear()
                For i = 0 To RecentFiles.Count - 1
                    My.Application.Norvetix_settings.ProjectFiles.Add(RecentFiles(i).Path)
                    If i = 11 Then Exit For
                Next
                ' Stops the background R process that Loaded started through R_Process_Restart.
                Functions.R_Process_Kill()
            Else
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' F6, F7 and F8 select the datasets, plot definition and log panes. Ctrl+S is detected through
    ''' Keyboard.IsKeyDown rather than e.Key, so it fires on whichever KeyDown arrives while both
    ''' keys are held, with either Ctrl key.
    ''' </summary>
    Private Sub MainWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try
            If e.Key = Key.F6 Then
                pnl_DataSets.IsSelected = True
            ElseIf e.Key = Key.F7 Then
                pnl_PlotDef.IsSelected = True
            ElseIf e.Key = Key.F8 Then
                pnl_Log.IsSelected = True

            ElseIf Keyboard.IsKeyDown(Key.LeftCtrl) AndAlso Keyboard.IsKeyDown(Key.S) Then
                'Ctrl + S
                rb_Save_Click(Nothing, Nothing)

            ElseIf Keyboard.IsKeyDown(Key.RightCtrl) AndAlso Keyboard.IsKeyDown(Key.S) Then
                ' Passing Nothing for sender and e is harmless because rb_Save_Click reads neither
                ' argument.
                rb_Save_Click(Nothing, Nothing)

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' F11 is handled on key release. It opens a modal larger editor over the focused TextBox and
    ''' copies the edited text back only when the editor reports isApply.
    ''' </summary>
    Private Sub MainWindow_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Try
            If e.Key = Key.F11 Then
                ' TryCast gives Nothing when focus is on anything other than a TextBox (a button,
                ' a grid), and in that case nothing opens.
                Dim activeTB = TryCast(FocusManager.GetFocusedElement(Me), TextBox)

                If Not IsNothing(activeTB) Then
                    If activeTB.ToString.Contains("TextBox") Then
                        Dim winExtend As New win_TextExtender
                        winExtend.myEditor2.Text = activeTB.Text
                        ' Places the editor at the screen position of the text box's top-left
                        ' corner; its maximum size is capped at this window's current size.
                        winExtend.Left = activeTB.PointToScreen(New Point(0, 0)).X
                        winExtend.Top = activeTB.PointToScreen(New Point(0, 0)).Y
                        winExtend.MaxWidth = Me.ActualWidth
                        winExtend.MaxHeight = Me.ActualHeight

                        winExtend.myEditor2.Focus()
                        ' Puts the caret after the last character so typing continues at the end
                        ' of the copied text.
                        winExtend.myEditor2.SelectionStart = winExtend.myEditor2.Text.Length
                        winExtend.myEditor2.GoEnd()
                        ' ShowDialog blocks until the editor closes, so isApply is read only after
                        ' the user has chosen.
                        winExtend.ShowDialog()

                        If winExtend.isApply Then
                            ' Trim strips leading and trailing whitespace and line breaks: "
                            ' total \r\n" becomes "total".
                            activeTB.Text = winExtend.myEditor2.Text.ToString.Trim
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs in this order: rebuild the recent list, show plots and datasets, hand the log to
    ''' Functions, refresh the ribbons, apply the registration limits, restart R, and finally handle
    ''' a file passed in run.FileToOpen. Restarting R comes before file handling, so an opened
    ''' script lands in a console created after the process was started.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            For i = 0 To My.Application.Norvetix_settings.ProjectFiles.Count - 1
                ' Each stored path becomes a Filesy whose File is the bare name for display and
                ' whose Path is the full path used for matching.
                Dim fr As New MainWindow.Filesy(My.Application.Norvetix_settings.ProjectFiles(i))
                RecentFiles.Add(fr)
            Next
            itm_recent_list.ItemsSource = RecentFiles

            Functions.DisplayPlots()
            Functions.DisplayDataSets()

            Functions.ActiveLog = myLog
            Functions.ActiveLogPanel = pnl_Log
            Functions.ActualizeRibbons()

            ' Registration chooses the title and shows exactly one of the attach or detach license
            ' items.
            If isRegistered Then
                Me.Title = "Norvetix 2.1 Professional"
                rb_License_attach.Visibility = System.Windows.Visibility.Collapsed
                rb_License_detach.Visibility = System.Windows.Visibility.Visible
            Else
                Me.Title = "Norvetix 2.1"
                rb_License_attach.Visibility = System.Windows.Visibility.Visible
                rb_License_detach.Visibility = System.Windows.Visibility.Collapsed
                'Demo version - remove closed parts
                For Each grp As RibbonGalleryCategory In galery_geoms_One.Items
                    For Each itm As RibbonGalleryItem In grp.Items
                        ' Tag is an Object compared late-bound against a string, so the items are
                        ' expected to carry string tags.
                        If itm.Tag <> "geom_bar" Then itm.IsEnabled = False
                    Next
                Next

                For Each grp As RibbonGalleryCategory In galery_geoms_two.Items
                    For Each itm As RibbonGalleryItem In grp.Items
                        If itm.Tag <> "geom_col" And itm.Tag <> "geom_point" And itm.Tag <> "geom_text" And itm.Tag <> "geom_line" Then itm.IsEnabled = False
                    Next
                Next

                For Each grp As RibbonGalleryCategory In galery_geoms_three.Items
                    For Each itm As RibbonGalleryItem In grp.Items
                        itm.IsEnabled = False
                    Next
                Next

                For Each grp As RibbonGalleryCategory In galery_geoms_primitives.Items
                    For Each itm As RibbonGalleryItem In grp.Items
                        If itm.Tag <> "geom_path" Then itm.IsEnabled = False
                    Next
                Next

                For Each grp As RibbonGalleryCategory In galery_geoms_special.Items
                    For Each itm As RibbonGalleryItem In grp.Items
                        itm.IsEnabled = False
                    Next
                Next

                For Each itm As RibbonMenuItem In rb_btn_stat_basic.Items
                    itm.IsEnabled = False
                Next

                For Each itm As RibbonMenuItem In rb_btn_stat_Special.Items
                    itm.IsEnabled = False
                Next

                rb_gg_custom.IsEnabled = False

            End If

            ' Restarted here, and also on New Project and from the Restart Console button.
            Functions.R_Process_Restart()

            ' Only the .r and .stgr extensions are handled (case-insensitive through ToLower); any
            ' other extension is ignored. FileToOpen is cleared afterwards so the same file is not
            ' handled again.
            If run.FileToOpen <> "" Then
                If System.IO.Path.GetExtension(run.FileToOpen).ToLower = ".r" Then
                    ' The whole script is read into memory and the reader is closed before the
                    ' console is created.
                    Dim objWriter As New System.IO.StreamReader(run.FileToOpen)
                    Dim cmd = objWriter.ReadToEnd
                    objWriter.Close()
                    rb_ShowConsole_Click(Nothing, Nothing)
                    ' rb_ShowConsole_Click has just set ActiveConsole to the new console, so the
                    ' script text goes into that new tab.
                    ActiveConsole.myEditor2.Text = cmd

                ElseIf System.IO.Path.GetExtension(run.FileToOpen).ToLower = ".stgr" Then
                    ProjectToOpen = run.FileToOpen
                    ' Routing through ProjectToOpen makes rb_Open_Click skip its dialog and load
                    ' this path directly.
                    rb_Open_Click(Nothing, Nothing)
                End If
                run.FileToOpen = ""
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Every dropped path that File.Exists accepts is handled in turn. Directories fail that check
    ''' and are skipped. Each .r file opens its own new console, and each confirmed .stgr file is
    ''' loaded in full, so dropping two projects leaves the second one loaded.
    ''' </summary>
    Private Sub MainWindow_Drop(sender As Object, e As DragEventArgs) Handles Me.Drop
        Try
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                ' GetData with autoconvert True returns the dropped paths as a string array.
                Dim filePaths() As String = DirectCast(e.Data.GetData(System.Windows.DataFormats.FileDrop, True), String())

                For Each filePath As String In filePaths

                    If System.IO.File.Exists(filePath) Then

                        If System.IO.Path.GetExtension(filePath).ToLower = ".r" Then
                            Dim objWriter As New System.IO.StreamReader(filePath)
                            Dim cmd = objWriter.ReadToEnd
                            objWriter.Close()
                            rb_ShowConsole_Click(Nothing, Nothing)
                            ActiveConsole.myEditor2.Text = cmd

                        ElseIf System.IO.Path.GetExtension(filePath).ToLower = ".stgr" Then
                            If System.Windows.MessageBox.Show("Do you really want to open the selected Norvetix project file: " & System.IO.Path.GetFileNameWithoutExtension(filePath) & "?",
                                                              "Question", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                                ProjectToOpen = filePath
                                rb_Open_Click(Nothing, Nothing)
                            End If
                        End If
                        ' Cleared for each handled file, so a command-line file not yet processed
                        ' by Loaded is dropped as well.
                        run.FileToOpen = ""

                    End If

                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' Use only one procedure for each ribbon
    Private Sub RibbonGallery_SelectionChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        ' sender is late-bound, so SelectedItem and Tag are resolved at run time. The item's Tag
        ' names the geometry passed to AddGeomToPlot. Resetting SelectedItem afterwards lets the
        ' same item be picked again and raise the event anew.
        Try
            AddGeomToPlot(sender.SelectedItem.Tag)
            sender.SelectedItem = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens an empty Table in a new "New Dataset" tab. Unlike RibbonButton_Click, it does not set
    ''' ActiveDataTable.
    ''' </summary>
    Private Sub RibbonButton_Click_9(sender As Object, e As RoutedEventArgs)
        Try
            Dim grid1 As New Table
            Dim doc As New LayoutDocument With {.Title = "New Dataset", .Content = grid1}
            documentArea.Children.Add(doc)
            doc.IsSelected = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rb_CSV_File_Click(sender As Object, e As RoutedEventArgs)
        ' Dataset import windows are opened modeless, so the main window stays usable while they
        ' are open.
        Dim win As New win_DataSetFromCSV
        win.Show()
    End Sub

    Private Sub rb_Excel_File_Click(sender As Object, e As RoutedEventArgs)
        Dim win As New win_DataSetFromXL
        win.Show()
    End Sub

    Private Sub rb_DBF_File_Click(sender As Object, e As RoutedEventArgs)
        Dim win As New win_DataSetFromDBF
        win.Show()
    End Sub


    Private Sub rb_Shape_File_Click(sender As Object, e As RoutedEventArgs)
        Dim win As New win_DataSetFromShapefile
        win.Show()
    End Sub

    Private Sub rb_Raster_File_Click(sender As Object, e As RoutedEventArgs)
        Dim win As New win_DataSetFromRasterFile
        win.Show()
    End Sub

    Private Sub rb_Database_Click(sender As Object, e As RoutedEventArgs)
        Dim win As New win_DataSetFromODBC
        win.Show()
    End Sub

    Private Sub rb_CustomDataset_Click(sender As Object, e As RoutedEventArgs)

        Dim win As New win_DatasetFromRCode
        win.Show()
    End Sub

    Private Sub rb_Preprocess_SQL_Click(sender As Object, e As RoutedEventArgs)
        Dim win As New win_Preproces_SQL
        win.Show()
    End Sub

    Private Sub rb_Preprocess_Custom_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Reuses the same window class as rb_CustomDataset_Click; only the title differs.
            Dim win As New win_DatasetFromRCode
            win.Title = "Preprocess DataSet By R Code"
            win.Show()
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Create New Objects"

    Private Sub rb_NewPlotObject_Click(sender As Object, e As RoutedEventArgs)
        ' Same action as rb_AddPlot_Click.
        addPlot()
    End Sub

    ''' <summary>
    ''' Public, because Loaded and Drop call it to host script text. Each call adds a new console
    ''' tab and makes it ActiveConsole; earlier consoles stay open but are no longer the active one.
    ''' </summary>
    Public Sub rb_ShowConsole_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim myCons As New RConsole
            Dim doc As New LayoutDocument With {.Title = "R Console "}

            doc.Content = myCons
            documentArea.Children.Add(doc)
            ActiveConsole = myCons
            doc.IsSelected = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rb_RestartConsole_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Confirms first, because the restart drops everything loaded into R.
            If MessageBox.Show("Can you really restart R backgroud process? Within this process you lost all data loaded into R.", "R Terminal", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                R_Process_Kill()
                R_Process_Restart()

                ' Each dataset's Columns are emptied after the restart because they described data
                ' held in the old R process; DisplayDataSets then redraws the list.
                For Each myDS In My.Application.lst_DataSets
                    myDS.Columns.Clear()
                Next
                DisplayDataSets()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only the active plot's tab title carries a trailing "*". That marker is removed from the
    ''' previous active plot, and the new tab gets "Plot N*". For example, with PlotDocumentCounter
    ''' = 3 the new tab is "Plot 3*" and the next one will be "Plot 4*".
    ''' </summary>
    Private Sub rb_NewPlotDocument_Click(sender As Object, e As RoutedEventArgs)

        Try
            If Not IsNothing(ActivePlot) Then
                If ActivePlot.pnl.Title.ToString.EndsWith("*") Then
                    ActivePlot.pnl.Title = ActivePlot.pnl.Title.ToString.Substring(0, ActivePlot.pnl.Title.ToString.Length - 1)
                End If
            End If

            Dim newPlot As New cPlotDocument
            Dim doc As New LayoutDocument With {.Title = "Plot " & PlotDocumentCounter & "*"}
            PlotDocumentCounter += 1
            doc.Content = newPlot
            documentArea.Children.Add(doc)
            doc.IsSelected = True
            ActivePlot = newPlot
            ' Gives the plot a back-reference to its tab so later code can edit the title, as the
            ' marker removal above does.
            newPlot.pnl = doc
        Catch ex As Exception

        End Try

    End Sub

#End Region


#Region "Add Geometric Objects to the plot"

    Private Sub RibbonMenuItem_Click(sender As Object, e As RoutedEventArgs)

        Try
            ' The menu item's Tag carries the geometry name; the Try swallows an item without a
            ' usable Tag.
            AddGeomToPlot(sender.Tag)
        Catch ex As Exception

        End Try
    End Sub


#Region "Themes standard objects"

    Private Sub RibbonButton_Click_1(sender As Object, e As RoutedEventArgs)
        ' Fixed names rather than a Tag: "theme" here and "labs" in the next handler.
        AddGeomToPlot("theme")
    End Sub

    Private Sub RibbonButton_Click_2(sender As Object, e As RoutedEventArgs)
        AddGeomToPlot("labs")
    End Sub

#End Region


#Region "Scales menu"
    Private Sub AddScaleItem(sender As Object, e As RoutedEventArgs)
        ' No Try here, so an exception from AddGeomToPlot propagates out of the click handler.
        AddGeomToPlot(sender.Tag)
    End Sub
#End Region

#End Region

#Region "Maps"

    Private Sub rb_data_frame_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim win As New win_FromConsole
            win.Show()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub rb_Map_World_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Seven fixed tags open the map window modally, with Mode set to the tag itself. Any
            ' other tag builds a new R-backed dataset instead.
            Dim win_Map As New win_Map_World
            Select Case sender.Tag
                Case "world"
                    win_Map.Mode = sender.Tag
                    win_Map.ShowDialog()
                Case "county"
                    win_Map.Mode = sender.Tag
                    win_Map.ShowDialog()
                Case "state"
                    win_Map.Mode = sender.Tag
                    win_Map.ShowDialog()
                Case "usa"
                    win_Map.Mode = sender.Tag
                    win_Map.ShowDialog()
                Case "france"
                    win_Map.Mode = sender.Tag
                    win_Map.ShowDialog()
                Case "italy"
                    win_Map.Mode = sender.Tag
                    win_Map.ShowDialog()
                Case "nz"
                    win_Map.Mode = sender.Tag
                    win_Map.ShowDialog()

                Case Else
                    ' The default name is the tag. An empty result, which includes Cancel, creates
                    ' nothing.
                    Dim strInp As String = InputBox("Set dataset name", "Map dataset from R", sender.Tag)
                    If strInp <> "" Then
                        Dim newDS As New DataProcClass.DataSet2(strInp)
                        ' The dataset is added to the application list before its content object
                        ' is attached and before it is run in R.
                        My.Application.lst_DataSets.Add(newDS)

                        ' Only us.cities, world.cities and canada.cities get a content object; any
                        ' other tag gives a dataset with no objects before ExecuteInR runs.
                        If sender.Tag = "us.cities" Then
                            Dim newObj As New DataProcClass.us_cities(newDS)
                            newDS.Objects.Add(newObj)
                        ElseIf sender.Tag = "world.cities" Then
                            Dim newObj As New DataProcClass.world_cities(newDS)
                            newDS.Objects.Add(newObj)
                        ElseIf sender.Tag = "canada.cities" Then
                            Dim newObj As New DataProcClass.canada_cities(newDS)
                            newDS.Objects.Add(newObj)
                        End If

                        newDS.ExecuteInR(True)
                    End If
            End Select
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Options Ribbon Home"

    Private Sub rb_about_Click(sender As Object, e As RoutedEventArgs)
        Dim winA As New win_about
        winA.Show()
    End Sub

    Private Sub rb_Home_Click(sender As Object, e As RoutedEventArgs)
        ' Opens the product site in the default browser through the shell.
        System.Diagnostics.Process.Start("http://www.graphapp.example")
    End Sub

    Private Sub rb_properties_Click(sender As Object, e As RoutedEventArgs)
        Dim winProp As New win_Properties
        winProp.Show()
    End Sub


    Private Sub rb_CloseApp_Click(sender As Object, e As RoutedEventArgs)
        ' Close raises Closing, so the confirmation and the recent-list save in MainWindow_Closing
        ' still apply.
        Close()
    End Sub


    'Open an existing document, plot builder or gheneral
    Private Sub rb_Open_Click(sender As Object, e As RoutedEventArgs)

        ' The file is deserialized before anything is cleared. A failing read or a wrong type goes
        ' to the Catch message box and leaves the current project untouched. On success, all
        ' plots, datasets, documents and shared references are replaced by the file's content.
        Try
            Dim objOpenFileDialog As New Forms.OpenFileDialog
            With objOpenFileDialog
                .Filter = ""
                .DefaultExt = ".stgr"
                .Filter = "Norvetix Project (.stgr)|*.stgr"
                .Title = "Open Norvetix Project"
                .Multiselect = False
                .CheckFileExists = True

                If ProjectToOpen = "" Then
                    ' Cancel returns without touching the current project.
                    If (.ShowDialog() <> Forms.DialogResult.OK) Then Return
                Else
                    .FileName = ProjectToOpen
                    ' Cleared before the load, so a failed load is not retried on the next call.
                    ProjectToOpen = ""
                End If

                Dim formatter As New BinaryFormatter()
                ' The binder is set before Deserialize so it takes part in resolving the types
                ' stored in the file.
                formatter.Binder = New SavedFileBinder()
                Dim datDet As DataClass.App_Project
                ' The Using block closes the stream even when Deserialize throws.
                Using stream As New FileStream(.FileName, FileMode.Open)
                    datDet = CType(formatter.Deserialize(stream), DataClass.App_Project)
                End Using

                If isRegistered Then
                    Me.Title = Path.GetFileNameWithoutExtension(.FileName) & " - Norvetix 2.1 Professional"
                Else
                    Me.Title = Path.GetFileNameWithoutExtension(.FileName) & " - Norvetix 2.1"
                End If

                My.Application.lst_Plot.Clear()
                My.Application.lst_DataSets.Clear()
                ' The application's main window, which here is this same instance.
                Dim cWind = CType(System.Windows.Application.Current.MainWindow, MainWindow)
                cWind.documentArea.Children.Clear()
                ' Clear raises no DocumentClosing, so the closed panes are let go here.
                ActivePlot = Nothing : ActiveConsole = Nothing : ActiveDataTable = Nothing

                ' Clears the plot definition panel so it does not keep showing an object from the
                ' previous project.
                cWind.myPlotDefinition.ClearPanel()
                cWind.myLog.txt.Text = ""

                ' When the file deserializes to Nothing, the lists stay empty and lastFileName
                ' keeps its old value, but the path is still moved to the top of the recent list.
                If Not IsNothing(datDet) Then
                    My.Application.lst_DataSets.AddRange(datDet.DataSets)

                    If Not isRegistered Then
                        Dim i As Integer
                        Dim addIx As Boolean
                        Dim calcBy As String

                        ' Without registration, objects the ribbon keeps disabled are removed from
                        ' each "Plot" entry. The loop runs backwards so RemoveAt never shifts an
                        ' index that is still to be visited. For example, [geom_point, stat_bin,
                        ' geom_area] loses index 2 (geom_area is not allowed), then index 1
                        ' (stat_bin), and keeps geom_point. Names without the geom_ or stat_
                        ' prefix, such as theme, are kept.
                        For Each mySys2 In datDet.Plots
                            If mySys2.Text = "Plot" Then
                                For i = mySys2.Objects.count - 1 To 0 Step -1
                                    addIx = True

                                    calcBy = mySys2.Objects(i).Text
                                    If calcBy.StartsWith("geom_") Then
                                        If calcBy <> "geom_point" And calcBy <> "geom_bar" And calcBy <> "geom_col" And calcBy <> "geom_text" And calcBy <> "geom_line" And calcBy <> "geom_path" Then addIx = False
                                    End If
                                    If calcBy.StartsWith("stat_") Then addIx = False
                                    If calcBy = "gg_custom" Then addIx = False

                                    If addIx = False Then
                                        mySys2.Objects.RemoveAt(i)
                                    End If
                                Next

                            End If
                        Next
                    End If


                    ' Plots are added only after filtering, so the removed objects never reach
                    ' lst_Plot.
                    My.Application.lst_Plot.AddRange(datDet.Plots)

                    For Each mySys As DataProcClass.DataSet2 In My.Application.lst_DataSets
                        With mySys
                            ' The column lists and size figures stored in the file are discarded
                            ' and each dataset is flagged Updated, so they start from zero in this
                            ' session.
                            .Info.Final_Columns.Clear()
                            .Info.Final_ColumnsDef.Clear()

                            .Info.Size = 0
                            .Info.NColumns = 0
                            .Info.NRows = 0
                            .Updated = True
                        End With
                    Next

                    DisplayDataSets()
                    DisplayPlots()
                    lastFileName = .FileName
                End If

                Dim pjTemp As MainWindow.Filesy
                Dim ixRec As Integer
                ' Move-to-front of the recent list, matched by exact, case-sensitive path. If the
                ' path appears twice, the last match wins. For example, [A, B, C] opening C gives
                ' [C, A, B], and opening D gives [D, A, B, C].
                For i = 0 To RecentFiles.Count - 1
                    If RecentFiles(i).Path = .FileName Then
                        pjTemp = RecentFiles.Item(i)
                        ixRec = i
                    End If
                Next

                If IsNothing(pjTemp) Then
                    RecentFiles.Insert(0, New MainWindow.Filesy(.FileName))
                Else
                    RecentFiles.RemoveAt(ixRec)
                    RecentFiles.Insert(0, pjTemp)
                End If
                ' List(Of T) raises no change notifications, so the ItemsSource is detached and
                ' reattached to make the menu re-read the list.
                itm_recent_list.ItemsSource = Nothing
                itm_recent_list.ItemsSource = RecentFiles
            End With

        Catch ex As Exception
            ' Reports a read or load failure. Whatever was already cleared at that point stays
            ' cleared.
            MessageBox.Show(ex.Message, "Open Project", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, clears both lists, the log, every document tab and the plot panel, then
    ''' restarts R and redraws. lastFileName is kept, so the next Save still proposes the previous
    ''' file name.
    ''' </summary>
    Private Sub rb_New_Click(sender As Object, e As RoutedEventArgs)
        Try
            If MessageBox.Show("Can you create new project? All datasets and plots will be removed from application.", "New Project", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                My.Application.lst_Plot.Clear()
                My.Application.lst_DataSets.Clear()
                Dim cWind = CType(System.Windows.Application.Current.MainWindow, MainWindow)
                cWind.myLog.txt.Text = ""

                cWind.documentArea.Children.Clear()
                ' Clear raises no DocumentClosing, so the closed panes are let go here.
                ActivePlot = Nothing : ActiveConsole = Nothing : ActiveDataTable = Nothing
                cWind.myPlotDefinition.ClearPanel()

                R_Process_Kill()
                R_Process_Restart()
                DisplayDataSets()
                DisplayPlots()

                If isRegistered Then
                    Me.Title = "Norvetix 2.1 Professional"
                Else
                    Me.Title = "Norvetix 2.1"
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    'Save as project file with binnary or another propietary format
    Private Sub rb_Save_Click(sender As Object, e As RoutedEventArgs)

        Try
            ' Saving is refused without registration.
            If Not isRegistered Then
                MessageBox.Show("Available only in the Professional version.", "Demo version", MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Exit Sub
            End If
            ' Refused only when there are no plots and no datasets; either one alone is enough to
            ' save.
            If My.Application.lst_Plot.Count = 0 And My.Application.lst_DataSets.Count = 0 Then
                MessageBox.Show("You have nothing to save.", "Save Project", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If
            Dim curr As New DataClass.App_Project

            ' The project object references the live application lists rather than copies of them.
            curr.DataSets = My.Application.lst_DataSets
            curr.Plots = My.Application.lst_Plot

            Dim objOpenFileDialog As New Forms.SaveFileDialog
            With objOpenFileDialog
                .Filter = ""

                .DefaultExt = ".stgr"
                .CheckPathExists = True

                .FileName = lastFileName
                .Title = "Save Norvetix Project"
                .OverwritePrompt = True
                .Filter = "Norvetix Project (.stgr)|*.stgr"

                If (.ShowDialog() = Forms.DialogResult.OK) Then
                    Dim bfFormatter As New BinaryFormatter
                    ' Serializing into memory first means a serialization failure happens before
                    ' the existing file is deleted. The old file is deleted because
                    ' FileMode.CreateNew throws if the file already exists.
                    Using ms As New MemoryStream()
                        bfFormatter.Serialize(ms, curr)
                        If File.Exists(.FileName) Then File.Delete(.FileName)

                        Using stream As New FileStream(.FileName, FileMode.CreateNew)
                            ms.WriteTo(stream)
                        End Using
                    End Using

                    ' Same move-to-front update as in rb_Open_Click. Save does not change
                    ' lastFileName.
                    Dim pjTemp As MainWindow.Filesy
                    Dim ixRec As Integer
                    For i = 0 To RecentFiles.Count - 1
                        If RecentFiles(i).Path = .FileName Then
                            pjTemp = RecentFiles.Item(i)
                            ixRec = i
                        End If
                    Next

                    If IsNothing(pjTemp) Then
                        RecentFiles.Insert(0, New MainWindow.Filesy(.FileName))
                    Else
                        RecentFiles.RemoveAt(ixRec)
                        RecentFiles.Insert(0, pjTemp)
                    End If
                    itm_recent_list.ItemsSource = Nothing
                    itm_recent_list.ItemsSource = RecentFiles

                    If isRegistered Then
                        Me.Title = Path.GetFileNameWithoutExtension(.FileName) & " - Norvetix 2.1 Professional"
                    Else
                        Me.Title = Path.GetFileNameWithoutExtension(.FileName) & " - Norvetix 2.1"
                    End If

                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Save Project", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A recent-list entry's Tag holds the full project path. For a missing file, only the first
    ''' matching entry is removed and the menu is rebound. Otherwise, after confirmation, the file
    ''' is loaded in the same sequence as rb_Open_Click, including the stripping of plot objects for
    ''' an unregistered copy.
    ''' </summary>
    Private Sub RibbonApplicationMenuItem_Click(sender As Object, e As RoutedEventArgs)

        Try
            Dim strFn As String = sender.Tag
            If Not File.Exists(strFn) Then
                System.Windows.MessageBox.Show("Selected project does not exist.", "Open Project", MessageBoxButton.OK, MessageBoxImage.Error)

                For i = 0 To RecentFiles.Count - 1
                    If RecentFiles(i).Path = strFn Then
                        RecentFiles.RemoveAt(i)
                        itm_recent_list.ItemsSource = Nothing
                        itm_recent_list.ItemsSource = RecentFiles
                        Exit For
                    End If
                Next

            Else
                If MessageBox.Show("Do you really want to open the selected Norvetix project file: " & System.IO.Path.GetFileNameWithoutExtension(strFn) & "?",
                                   "Question", MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return

                Dim formatter As New BinaryFormatter()
                formatter.Binder = New SavedFileBinder()
                Dim datDet As DataClass.App_Project
                Using stream As New FileStream(strFn, FileMode.Open)
                    ' Deserialized before anything is cleared, so a bad file leaves the current
                    ' project in place and only shows the error.
                    datDet = CType(formatter.Deserialize(stream), DataClass.App_Project)
                End Using

                If isRegistered Then
                    Me.Title = Path.GetFileNameWithoutExtension(strFn) & " - Norvetix 2.1 Professional"
                Else
                    Me.Title = Path.GetFileNameWithoutExtension(strFn) & " - Norvetix 2.1"
                End If

                My.Application.lst_Plot.Clear()
                My.Application.lst_DataSets.Clear()
                Dim cWind = CType(System.Windows.Application.Current.MainWindow, MainWindow)
                cWind.documentArea.Children.Clear()
                ' Clear raises no DocumentClosing, so the closed panes are let go here.
                ActivePlot = Nothing : ActiveConsole = Nothing : ActiveDataTable = Nothing
                cWind.myLog.txt.Text = ""
                cWind.myPlotDefinition.ClearPanel()

                If Not IsNothing(datDet) Then
                    My.Application.lst_DataSets.AddRange(datDet.DataSets)

                    If Not isRegistered Then
                        Dim i As Integer
                        Dim addIx As Boolean
                        Dim calcBy As String

                        For Each mySys2 In datDet.Plots
                            ' Same backward removal and allow-list as in rb_Open_Click: allowed
                            ' geom_ names, no stat_ objects and no gg_custom.
                            If mySys2.Text = "Plot" Then
                                For i = mySys2.Objects.count - 1 To 0 Step -1
                                    addIx = True

                                    calcBy = mySys2.Objects(i).Text
                                    If calcBy.StartsWith("geom_") Then
                                        If calcBy <> "geom_point" And calcBy <> "geom_bar" And calcBy <> "geom_col" And calcBy <> "geom_text" And calcBy <> "geom_line" And calcBy <> "geom_path" Then addIx = False
                                    End If
                                    If calcBy.StartsWith("stat_") Then addIx = False
                                    If calcBy = "gg_custom" Then addIx = False

                                    If addIx = False Then
                                        mySys2.Objects.RemoveAt(i)
                                    End If
                                Next

                            End If
                        Next
                    End If


                    My.Application.lst_Plot.AddRange(datDet.Plots)

                    For Each mySys As DataProcClass.DataSet2 In My.Application.lst_DataSets
                        With mySys
                            .Info.Final_Columns.Clear()
                            .Info.Final_ColumnsDef.Clear()

                            .Info.Size = 0
                            .Info.NColumns = 0
                            .Info.NRows = 0
                            .Updated = True
                        End With
                    Next

                    DisplayDataSets()
                    DisplayPlots()
                    lastFileName = strFn
                End If

                ' Moves the opened path to index 0, inserting a new entry when it was not yet
                ' listed.
                Dim pjTemp As MainWindow.Filesy
                Dim ixRec As Integer
                For i = 0 To RecentFiles.Count - 1
                    If RecentFiles(i).Path = strFn Then
                        pjTemp = RecentFiles.Item(i)
                        ixRec = i
                    End If
                Next

                If IsNothing(pjTemp) Then
                    RecentFiles.Insert(0, New MainWindow.Filesy(strFn))
                Else
                    RecentFiles.RemoveAt(ixRec)
                    RecentFiles.Insert(0, pjTemp)
                End If
                itm_recent_list.ItemsSource = Nothing
                itm_recent_list.ItemsSource = RecentFiles
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Project", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

    Public Sub rb_RequiredPackages_Click(sender As Object, e As RoutedEventArgs)
        ' Public so other code can call it.
        InstallRequiredPackages()
    End Sub

    Private Sub RibbonApplicationMenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            ' Answering No runs End, which stops the application at once and skips
            ' MainWindow_Closing, so neither the confirmation nor the recent-list save happens.
            If MessageBox.Show("License for this software is not activated. Can you activate your license now?", _
                               "Norvetix " & run.Version, MessageBoxButton.YesNo, MessageBoxImage.Asterisk) = MessageBoxResult.Yes Then

                Dim win As New LicenseActivation
                win.ShowDialog()

            Else
                End
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RibbonApplicationMenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Try
            ' Only offered when registered. After confirmation it opens the same LicenseActivation
            ' window as activation does.
            If isRegistered Then

                If MessageBox.Show("Can you really detach your license from this computer? This process automatically terminates application and you can lose all your unsaved work.",
                                   "Detach License", MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.Yes Then

                    Dim win As New LicenseActivation
                    win.ShowDialog()

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Layout Panel Management"

    ''' <summary>
    ''' Clears the shared reference that matches the closing document's content type, compared as an
    ''' exact type, so subclasses do not match. Consoles and tables clear their reference whatever
    ''' tab is closing; a plot clears ActivePlot only when it is the active plot itself.
    ''' </summary>
    Private Sub DManager_DocumentClosing(sender As Object, e As DocumentClosingEventArgs) Handles DManager.DocumentClosing
        Try
            If e.Document.Content.GetType() Is GetType(RConsole) Then
                ActiveConsole = Nothing
            ElseIf e.Document.Content.GetType() Is GetType(cPlotDocument) Then
                If e.Document.Content Is ActivePlot Then ActivePlot = Nothing
            ElseIf e.Document.Content.GetType() Is GetType(cTable_Grid) Then
                ActiveDataTable = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Options Submenu Access to R"

    Private Sub rb_R_download_Click(sender As Object, e As RoutedEventArgs)
        System.Diagnostics.Process.Start("https://cloud.r-project.org/bin/windows/base/")
    End Sub

    Private Sub rb_R_ShowConsole_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim proc As New Process()

            ' Used as the path when the RConnection setting is Nothing; whether R can be started
            ' then rests on the File.Exists check below.
            Dim cnR0 As String = "blbost.icka"
            If Not IsNothing(My.Application.Norvetix_settings.RConnection) Then cnR0 = My.Application.Norvetix_settings.RConnection

            If System.IO.File.Exists(cnR0) Then
                ' The setting is expected to name Rterm.exe, and the GUI executable in the same
                ' folder is started instead: "...\bin\x64\Rterm.exe" becomes
                ' "...\bin\x64\Rgui.exe". The existence check is made on the configured path.
                proc.StartInfo.FileName = cnR0.Replace("Rterm.exe", "Rgui.exe")
                proc.Start()
            Else
                MessageBox.Show("Can not use predefined R Connection. This property you can setup." & vbCrLf & "(Ribbon Main Menu - Settings - Properties)",
                                "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    Private Sub rb_AddTable_Click(sender As Object, e As RoutedEventArgs)
        ' These add handlers pass straight through to the shared add helpers, with no error
        ' handling of their own.
        addTable()
    End Sub

    Private Sub rb_AddPlot_Click(sender As Object, e As RoutedEventArgs)
        addPlot()
    End Sub

    Private Sub rb_AddImage_Click(sender As Object, e As RoutedEventArgs)
        addImage()
    End Sub

    Private Sub rb_AddText_Click(sender As Object, e As RoutedEventArgs)
        addTextObject()
    End Sub

    Private Sub rb_AddPairs_Click(sender As Object, e As RoutedEventArgs)
        addPairs()
    End Sub

    Private Sub rb_AddParagraph_Click(sender As Object, e As RoutedEventArgs)
        addTextParagraph()
    End Sub

    Private Sub rb_AddGridLayout_Click(sender As Object, e As RoutedEventArgs)
        addGridLayout()
    End Sub

    Private Sub rb_AddAnnotation_Click(sender As Object, e As RoutedEventArgs)
        addAnnotation()
    End Sub

    ''' <summary>
    ''' Public. Opens a "Data Preview" grid in a new tab and makes it ActiveDataTable, which
    ''' DManager_DocumentClosing clears again when such a grid is closed.
    ''' </summary>
    Public Sub RibbonButton_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim grid1 As New cTable_Grid
            Dim doc As New LayoutDocument With {.Title = "Data Preview"}
            doc.Content = grid1
            documentArea.Children.Add(doc)
            doc.IsSelected = True

            ActiveDataTable = grid1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rb_Preprocess_SQL_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            ' The Tag names the processing step handed to AddProcToDataset.
            AddProcToDataset(sender.Tag)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rb_PartialSave_Click(sender As Object, e As RoutedEventArgs)

        Try
            If Not isRegistered Then
                MessageBox.Show("Available only in the Professional version.", "Demo version", MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Exit Sub
            End If
            ' Like Save, refused only when both lists are empty.
            If My.Application.lst_Plot.Count = 0 And My.Application.lst_DataSets.Count = 0 Then
                MessageBox.Show("You have nothing to save.", "Partial Save", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If

            Dim objOpenFileDialog As New Forms.SaveFileDialog
            With objOpenFileDialog
                .Filter = ""
                .DefaultExt = ".stgr"
                .CheckPathExists = True
                .FileName = lastFileName
                .Title = "Save Norvetix Project"
                .OverwritePrompt = True
                .Filter = "Norvetix Project (.stgr)|*.stgr"

                ' The target file is chosen first; cancelling here means win_PartialSave is never
                ' shown.
                If (.ShowDialog() <> Forms.DialogResult.OK) Then Return

                Dim win_Partial As New win_PartialSave
                With win_Partial
                    ' ImportedProject set to Nothing together with a SaveFile is what separates
                    ' this use of win_PartialSave from rb_PartialImport_Click, which sets
                    ' ImportedProject and no SaveFile.
                    .ImportedProject = Nothing
                    .SaveFile = objOpenFileDialog.FileName
                    .ShowDialog()
                End With
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rb_PartialImport_Click(sender As Object, e As RoutedEventArgs)
        Try
            If Not isRegistered Then
                MessageBox.Show("Available only in the Professional version.", "Demo version", MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Exit Sub
            End If
            Dim objOpenFileDialog As New Forms.OpenFileDialog
            With objOpenFileDialog
                .Filter = ""
                .DefaultExt = ".stgr"
                .Filter = "Norvetix Project (.stgr)|*.stgr"
                .Title = "Open Norvetix Project"
                .Multiselect = False
                .CheckFileExists = True

                ' The file is deserialized with the same binder as a full open, but nothing is
                ' cleared. Only the selection applied in win_PartialSave changes the current
                ' project.
                If (.ShowDialog() = Forms.DialogResult.OK) Then
                    Dim formatter As New BinaryFormatter()
                    formatter.Binder = New SavedFileBinder()
                    Dim datDet As DataClass.App_Project
                    Using stream As New FileStream(.FileName, FileMode.Open)
                        datDet = CType(formatter.Deserialize(stream), DataClass.App_Project)
                    End Using

                    Dim win_Partial As New win_PartialSave

                    If Not IsNothing(datDet) Then
                        With win_Partial
                            .ImportedProject = datDet
                            .ShowDialog()

                            ' Redraws and lastFileName are updated only when the window reports
                            ' IsApply.
                            If .IsApply Then
                                DisplayDataSets()
                                DisplayPlots()
                                lastFileName = objOpenFileDialog.FileName
                            End If
                        End With
                    End If

                    ' The imported file joins the top of the recent list only after an applied
                    ' import.
                    If win_Partial.IsApply Then
                        Dim pjTemp As MainWindow.Filesy
                        Dim ixRec As Integer
                        For i = 0 To RecentFiles.Count - 1
                            If RecentFiles(i).Path = .FileName Then
                                pjTemp = RecentFiles.Item(i)
                                ixRec = i
                            End If
                        Next

                        If IsNothing(pjTemp) Then
                            RecentFiles.Insert(0, New MainWindow.Filesy(.FileName))
                        Else
                            RecentFiles.RemoveAt(ixRec)
                            RecentFiles.Insert(0, pjTemp)
                        End If
                        itm_recent_list.ItemsSource = Nothing
                        itm_recent_list.ItemsSource = RecentFiles
                    End If
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rb_SaveAsR_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Export to an R script is refused without registration or when there are no plots and
            ' no datasets.
            If Not isRegistered Then
                MessageBox.Show("Available only in the Professional version.", "Demo version", MessageBoxButton.OK, MessageBoxImage.Asterisk)
                Exit Sub
            End If
            If My.Application.lst_Plot.Count = 0 And My.Application.lst_DataSets.Count = 0 Then
                MessageBox.Show("You have nothing to export.", "Export Project to R Script", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If

            Dim winExp As New win_ProjectExport
            winExp.Show()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub rb_Help_Click(sender As Object, e As RoutedEventArgs)
        ' Opens the help page in the default browser.
        System.Diagnostics.Process.Start("http://www.graphapp.example/HowTo/Default#Version2.0")
    End Sub

    Private Sub rb_R_download2_Click(sender As Object, e As RoutedEventArgs)
        System.Diagnostics.Process.Start("http://www.graphapp.example/current")
    End Sub

    ''' <summary>
    ''' Recent-list entry: File is the display name, and Path is the full path that the open, save
    ''' and recent-list code compare against.
    ''' </summary>
    Public Class Filesy
        Private m_File As String
        Private m_Path As String

        Public Property File As String
            Get
                Return m_File
            End Get
            Set(value As String)
                m_File = value
            End Set
        End Property

        Public Property Path As String
            Get
                Return m_Path
            End Get
            Set(value As String)
                m_Path = value
            End Set
        End Property

        Public Sub New(File As String)
            ' Only the last extension is removed, so "C:\p\Sales.v2.stgr" gives File "Sales.v2",
            ' while Path keeps the full string.
            m_File = System.IO.Path.GetFileNameWithoutExtension(File)
            m_Path = File
        End Sub
    End Class

End Class
