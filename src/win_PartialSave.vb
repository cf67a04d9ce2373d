Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Lets the user pick datasets and plots from two lists, then either exports them to a file or
''' merges them into the running application. ImportedProject chooses the mode: when it is Nothing,
''' the lists show the application's own collections and the OK handler serializes the selection to
''' SaveFile. Otherwise the lists show the imported project's collections, and the handler copies
''' the selection into My.Application. The caller sets ImportedProject and SaveFile before showing
''' the window and can read IsApply afterwards to learn whether an import ran. Name clashes on
''' import are settled by prompting the user for a new name.
''' </summary>
Public Class win_PartialSave
    ''' <summary>
    ''' Nothing selects export mode; any project selects import mode, and its DataSets and Plots
    ''' become the list sources.
    ''' </summary>
    Public ImportedProject As DataClass.App_Project = Nothing
    ''' <summary>
    ''' The Loaded handler binds the lists only while this is True.
    ''' </summary>
    Public FirstLoad As Boolean = True
    ''' <summary>
    ''' Target path for export; FileMode.Create overwrites an existing file there.
    ''' </summary>
    Public SaveFile As String = ""
    Public OpenFile As String = ""
    ''' <summary>
    ''' Set to True only at the end of an import; export and cancel leave it False.
    ''' </summary>
    Public IsApply As Boolean = False

    Private Sub win_PartialSave_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        Try
            If FirstLoad Then
                If IsNothing(ImportedProject) Then
                    Title = "Partial Export"
                    myDataSetList.ItemsSource = My.Application.lst_DataSets
                    myPlotsList.ItemsSource = My.Application.lst_Plot
                Else
                    Title = "Partial Import"
                    myDataSetList.ItemsSource = ImportedProject.DataSets
                    myPlotsList.ItemsSource = ImportedProject.Plots
                End If
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' At least one item from either list is required; otherwise an error box is shown and
            ' the window stays open.
            If myDataSetList.SelectedItems.Count > 0 Or myPlotsList.SelectedItems.Count > 0 Then
                If IsNothing(ImportedProject) Then
                    ' A fresh project holds only the selected items, so the export file contains a
                    ' subset of the current work.
                    Dim myProject As New DataClass.App_Project()
                    myProject.DataSets.AddRange(myDataSetList.SelectedItems)
                    myProject.Plots.AddRange(myPlotsList.SelectedItems)
                    Dim Writer As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    ' Serializing into memory first means the file at SaveFile is created or
                    ' truncated only after serialization has succeeded.
                    Using Ms As New IO.MemoryStream()
                        Writer.Serialize(Ms, myProject)
                        Using Str_Save As New IO.FileStream(SaveFile, IO.FileMode.Create)
                            Ms.WriteTo(Str_Save)
                        End Using
                    End Using

                    'Update the recent file list
                    Dim win As MainWindow = CType(My.Application.MainWindow, MainWindow)
                    Dim ExistingFile As MainWindow.Filesy = Nothing
                    Dim ExistingIndex As Integer
                    ' Scans the whole list; if SaveFile appears more than once, the last match is
                    ' the one moved.
                    For f = 0 To win.RecentFiles.Count - 1
                        If win.RecentFiles(f).Path = SaveFile Then
                            ExistingFile = win.RecentFiles(f)
                            ExistingIndex = f
                        End If
                    Next
                    ' An existing entry is moved to the front instead of being duplicated: with
                    ' paths a, b, c and SaveFile c, c is removed from index 2 and reinserted at 0,
                    ' giving c, a, b.
                    If IsNothing(ExistingFile) Then
                        win.RecentFiles.Insert(0, New MainWindow.Filesy(SaveFile))
                    Else
                        win.RecentFiles.RemoveAt(ExistingIndex)
                        win.RecentFiles.Insert(0, ExistingFile)
                    End If
                    ' Clearing ItemsSource before assigning the same list again makes the control
                    ' rebuild its items from RecentFiles.
                    win.itm_recent_list.ItemsSource = Nothing
                    win.itm_recent_list.ItemsSource = win.RecentFiles
                Else
                    ' Partial Import
                    Dim theName As String
                    If myDataSetList.SelectedItems.Count > 0 Then
                        For Each Ds As DataProcClass.DataSet2 In myDataSetList.SelectedItems
                            ' The imported dataset's column lists, size and row and column counts
                            ' are reset and Updated is set, so it enters the application with none
                            ' of those figures carried over.
                            Ds.Info.Final_Columns.Clear()
                            Ds.Info.Final_ColumnsDef.Clear()
                            Ds.Info.Size = 0
                            Ds.Info.NColumns = 0
                            Ds.Info.NRows = 0
                            Ds.Updated = True

                            ' Stays True unless a name clash is found and not resolved; only then
                            ' is the dataset left out.
                            Dim SaveDS As Boolean = True

                            'Check unique Names for Datasets
                            For ic = 0 To My.Application.lst_DataSets.Count - 1
                                If Ds.Name = My.Application.lst_DataSets(ic).Name Then
                                    SaveDS = False
                                    ' Repeats the prompt until Functions.IsNameUnique accepts the
                                    ' name or the answer is empty; typing the same clashing name
                                    ' again just prompts again.
                                    While Not Functions.IsNameUnique(Ds.Name)
                                        theName = InputBox("Name of your dataset must be unique.", "Unique Name Error", Ds.Name)
                                        ' InputBox also returns an empty string on Cancel, so
                                        ' cancelling drops this dataset from the import.
                                        If theName = "" Then
                                            SaveDS = False
                                            Exit While
                                        ElseIf theName <> My.Application.lst_DataSets(ic).Name Then
                                            Ds.Name = theName
                                            SaveDS = True
                                        End If
                                    End While
                                    ' Only the first matching dataset triggers the prompt; the
                                    ' loop stops after it.
                                    Exit For
                                End If
                            Next

                            'Check unique Names for Plots
                            For ic = 0 To My.Application.lst_Plot.Count - 1
                                ' Datasets and plots share one pool of names, so a dataset is also
                                ' checked against plot names.
                                If Ds.Name = My.Application.lst_Plot(ic).Name Then
                                    SaveDS = False
                                    While Not Functions.IsNameUnique(Ds.Name)
                                        theName = InputBox("Name of your plot must be unique.", "Unique Name Error", Ds.Name)
                                        If theName = "" Then
                                            SaveDS = False
                                            Exit While
                                        ElseIf theName <> My.Application.lst_Plot(ic).Name Then
                                            Ds.Name = theName
                                            SaveDS = True
                                        End If
                                    End While
                                    Exit For
                                End If
                            Next

                            ' Added to the live list, so later items in the same import are
                            ' checked against this name too.
                            If SaveDS Then My.Application.lst_DataSets.Add(Ds)
                        Next

                    End If
                    If myPlotsList.SelectedItems.Count > 0 Then
                        ' Each plot goes through the same two checks as a dataset and is then
                        ' appended to lst_Plot.
                        For Each Vs In myPlotsList.SelectedItems
                            Dim SaveDs As Boolean = True

                            'Check unique Names for Datasets
                            For ic = 0 To My.Application.lst_DataSets.Count - 1
                                If Vs.Name = My.Application.lst_DataSets(ic).Name Then
                                    SaveDs = False
                                    While Not Functions.IsNameUnique(Vs.Name)
                                        theName = InputBox("Name of your dataset must be unique.", "Unique Name Error", Vs.Name)
                                        If theName = "" Then
                                            SaveDs = False
                                            Exit While
                                        ElseIf theName <> My.Application.lst_DataSets(ic).Name Then
                                            Vs.Name = theName
                                            SaveDs = True
                                        End If
                                    End While
                                    Exit For
                                End If
                            Next

                            'Check unique Names for Plots
                            For ic = 0 To My.Application.lst_Plot.Count - 1
                                If Vs.Name = My.Application.lst_Plot(ic).Name Then
                                    SaveDs = False
                                    While Not Functions.IsNameUnique(Vs.Name)
                                        theName = InputBox("Name of your plot must be unique.", "Unique Name Error", Vs.Name)
                                        If theName = "" Then
                                            SaveDs = False
                                            Exit While
                                        ElseIf theName <> My.Application.lst_Plot(ic).Name Then
                                            Vs.Name = theName
                                            SaveDs = True
                                        End If
                                    End While
                                    Exit For
                                End If
                            Next


                            If SaveDs Then My.Application.lst_Plot.Add(Vs)
                        Next

                    End If
                    IsApply = True
                End If
                ' Both modes close the window once their work is done; an exception skips this and
                ' leaves the window open.
                Me.Close()
            Else
                MessageBox.Show("Select at least one dataset or visual", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Catch ex As System.Exception
            ' Any failure, such as a write error on SaveFile, is reported here; items added to the
            ' application lists before the failure stay there.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Cancel closes without touching IsApply or any list.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class
