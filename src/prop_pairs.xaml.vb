Imports System.Windows
Imports System.Windows.Input

''' <summary>
''' Property panel for one pairs-plot definition. LoadGUI pushes the fields of CurrentPairs into the
''' controls, the control event handlers push edits back into that same object, and the import and
''' export handlers move the object to and from a .prsd file. CurrentPairs needs to be set before
''' the Loaded event. Otherwise LoadGUI fails inside its Try after filling only the data set list.
''' </summary>
Public Class prop_Pairs

    ''' <summary>
    ''' The definition being edited. It is handed by reference to txt_Data, txt_Alpha, txt_Colour,
    ''' txt_Fill and txt_Size through their Obj property, and to each segment panel through
    ''' ObjParent. Import therefore updates it member by member and does not replace it.
    ''' </summary>
    Public CurrentPairs As DataClass._Pairs
    ''' <summary>
    ''' Stays True until the first Loaded event has run LoadGUI. Handlers that test it ignore the
    ''' Checked, Unchecked, SelectionChanged and columns TextChanged events that LoadGUI raises
    ''' while filling the controls. The other text-changed handlers do not test it, so during that
    ''' first fill they copy the same values straight back into CurrentPairs.
    ''' </summary>
    Private firstLoad As Boolean = True


    ''' <summary>
    ''' Saves CurrentPairs as a binary-serialized .prsd file chosen through a WinForms save dialog.
    ''' Any exception from the dialog, the file system or the serializer is shown in an error
    ''' message box, and the method returns.
    ''' </summary>
    Private Sub definition_export_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            Dim mdiag As New System.Windows.Forms.SaveFileDialog
            mdiag.Filter = ""
            mdiag.DefaultExt = ".prsd"
            mdiag.CheckPathExists = True
            mdiag.FileName = "pairs_plot_definition"
            mdiag.Title = "Save Pairs Plot Definition"
            mdiag.OverwritePrompt = True
            mdiag.Filter = "Norvetix Pairs Plot Definition (.prsd)|*.prsd"

            ' Cancelling or closing the dialog returns before any file is touched.
            If mdiag.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' FileMode.CreateNew throws an IOException when the file already exists, so the old
            ' file is deleted first. The user has already confirmed the overwrite through
            ' OverwritePrompt.
            If System.IO.File.Exists(mdiag.FileName) Then _
                System.IO.File.Delete(mdiag.FileName)

            Dim myStream As New System.IO.FileStream(mdiag.FileName, System.IO.FileMode.CreateNew)
            Dim myBinaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' Serialize writes the whole object graph reachable from CurrentPairs, including the
            ' segment plot objects and Theme. Every type in that graph therefore has to be
            ' serializable, or this line throws and the error box is shown.
            myBinaryFormatter.Serialize(myStream, CurrentPairs)
            myStream.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a .prsd file and copies its settings onto the existing CurrentPairs, then refreshes
    ''' every control through LoadGUI. Copying instead of reassigning CurrentPairs keeps the
    ''' references held by the Obj-bound boxes and by any open segment panel pointing at the live
    ''' definition.
    ''' </summary>
    Private Sub definition_import_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            Dim mdiag As New System.Windows.Forms.OpenFileDialog
            mdiag.Filter = ""
            mdiag.DefaultExt = ".prsd"
            mdiag.Filter = "Norvetix Pairs Plot Definition (.prsd)|*.prsd"
            mdiag.Title = "Open Pairs Plot Definition"
            mdiag.Multiselect = False
            mdiag.CheckFileExists = True

            If mdiag.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim readPiece As DataClass._Pairs
                Dim myBinaryFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' SavedFileBinder is installed as the formatter's SerializationBinder, so it takes
                ' part in resolving the type names stored in the file while Deserialize runs.
                myBinaryFormatter.Binder = New SavedFileBinder()
                ' The Using block closes the file even when Deserialize throws. The exception then
                ' reaches the Catch below.
                Using newPointStream As New System.IO.FileStream(mdiag.FileName, System.IO.FileMode.Open)
                    ' If the file's root object is not a DataClass._Pairs, CType throws an
                    ' InvalidCastException. That is reported in the message box, and CurrentPairs
                    ' is left unchanged.
                    readPiece = CType(myBinaryFormatter.Deserialize(newPointStream), DataClass._Pairs)
                End Using
                ' A file holding a serialized Nothing deserializes to Nothing, and that case ends
                ' silently without touching CurrentPairs or the controls.
                If IsNothing(readPiece) = False Then
                    ' Each assignment overwrites the current value. Any member of CurrentPairs not
                    ' assigned in this list keeps its pre-import value.
                    CurrentPairs.Alpha = readPiece.Alpha
                    CurrentPairs.axisLabels = readPiece.axisLabels
                    CurrentPairs.cardinality_threshold = readPiece.cardinality_threshold
                    CurrentPairs.Colour = readPiece.Colour
                    CurrentPairs.columnLabels = readPiece.columnLabels
                    CurrentPairs.columns = readPiece.columns
                    CurrentPairs.Data = readPiece.Data
                    CurrentPairs.DataFilter = readPiece.DataFilter
                    CurrentPairs.Fill = readPiece.Fill
                    CurrentPairs.Group = readPiece.Group
                    CurrentPairs.IsSized = readPiece.IsSized
                    CurrentPairs.IsThemeApplied = readPiece.IsThemeApplied
                    CurrentPairs.labeller = readPiece.labeller
                    CurrentPairs.legend = readPiece.legend
                    CurrentPairs.showStrips = readPiece.showStrips
                    CurrentPairs.Size = readPiece.Size
                    CurrentPairs.SizeUnit = readPiece.SizeUnit
                    CurrentPairs.Size_Heigth = readPiece.Size_Heigth
                    CurrentPairs.Size_Width = readPiece.Size_Width
                    CurrentPairs.switch = readPiece.switch
                    CurrentPairs.Theme = readPiece.Theme
                    CurrentPairs.title = readPiece.title
                    CurrentPairs.xlab = readPiece.xlab
                    CurrentPairs.ylab = readPiece.ylab

                    ' Per-segment settings for the lower, upper and diagonal regions. For each
                    ' region and kind there is an on/off flag plus _Mode and _Plot members. The
                    ' _Plot object is what the matching segment panel receives as CurrentPlot.
                    CurrentPairs.m_IsDiag_Continuous = readPiece.m_IsDiag_Continuous
                    CurrentPairs.m_IsDiag_Continuous_Mode = readPiece.m_IsDiag_Continuous_Mode
                    CurrentPairs.m_IsDiag_Continuous_Plot = readPiece.m_IsDiag_Continuous_Plot
                    CurrentPairs.m_IsDiag_Discrete = readPiece.m_IsDiag_Discrete
                    CurrentPairs.m_IsDiag_Discrete_Mode = readPiece.m_IsDiag_Discrete_Mode
                    CurrentPairs.m_IsDiag_Discrete_Plot = readPiece.m_IsDiag_Discrete_Plot
                    CurrentPairs.m_IsDiag_NA = readPiece.m_IsDiag_NA
                    CurrentPairs.m_IsDiag_NA_Mode = readPiece.m_IsDiag_NA_Mode
                    CurrentPairs.m_IsDiag_NA_Plot = readPiece.m_IsDiag_NA_Plot
                    CurrentPairs.m_IsLower_Combo = readPiece.m_IsLower_Combo
                    CurrentPairs.m_IsLower_Combo_Mode = readPiece.m_IsLower_Combo_Mode
                    CurrentPairs.m_IsLower_Combo_Plot = readPiece.m_IsLower_Combo_Plot
                    CurrentPairs.m_IsLower_Continuous = readPiece.m_IsLower_Continuous
                    CurrentPairs.m_IsLower_Continuous_Mode = readPiece.m_IsLower_Continuous_Mode
                    CurrentPairs.m_IsLower_Continuous_Plot = readPiece.m_IsLower_Continuous_Plot
                    CurrentPairs.m_IsLower_Discrete = readPiece.m_IsLower_Discrete
                    CurrentPairs.m_IsLower_Discrete_Mode = readPiece.m_IsLower_Discrete_Mode
                    CurrentPairs.m_IsLower_Discrete_Plot = readPiece.m_IsLower_Discrete_Plot
                    CurrentPairs.m_IsLower_NA = readPiece.m_IsLower_NA
                    CurrentPairs.m_IsLower_NA_Mode = readPiece.m_IsLower_NA_Mode
                    CurrentPairs.m_IsLower_NA_Plot = readPiece.m_IsLower_NA_Plot
                    CurrentPairs.m_IsUpper_Combo = readPiece.m_IsUpper_Combo
                    CurrentPairs.m_IsUpper_Combo_Mode = readPiece.m_IsUpper_Combo_Mode
                    CurrentPairs.m_IsUpper_Combo_Plot = readPiece.m_IsUpper_Combo_Plot
                    CurrentPairs.m_IsUpper_Continuous = readPiece.m_IsUpper_Continuous
                    CurrentPairs.m_IsUpper_Continuous_Mode = readPiece.m_IsUpper_Continuous_Mode
                    CurrentPairs.m_IsUpper_Continuous_Plot = readPiece.m_IsUpper_Continuous_Plot
                    CurrentPairs.m_IsUpper_Discrete = readPiece.m_IsUpper_Discrete
                    CurrentPairs.m_IsUpper_Discrete_Mode = readPiece.m_IsUpper_Discrete_Mode
                    CurrentPairs.m_IsUpper_Discrete_Plot = readPiece.m_IsUpper_Discrete_Plot
                    CurrentPairs.m_IsUpper_NA = readPiece.m_IsUpper_NA
                    CurrentPairs.m_IsUpper_NA_Mode = readPiece.m_IsUpper_NA_Mode
                    CurrentPairs.m_IsUpper_NA_Plot = readPiece.m_IsUpper_NA_Plot

                    ' This normally runs after the first Loaded event, when firstLoad is already
                    ' False. The guarded handlers then fire as LoadGUI sets check boxes and
                    ' selections, and they write the just-imported values back unchanged.
                    LoadGUI()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the displayed settings from CurrentPairs into the controls. It fills the data set
    ''' names, the column lists of the chosen data set, the text fields, the three choice combo
    ''' boxes, the eleven segment check boxes with their edit buttons, and the theme editor. Any
    ''' exception is swallowed, so a failure part way leaves the later controls with their previous
    ''' contents.
    ''' </summary>
    Private Sub LoadGUI()
        Try
            Dim strlist As New List(Of String)
            ' The data set picker lists the names in My.Application.lst_DataSets in list order,
            ' including duplicates.
            For i = 0 To My.Application.lst_DataSets.Count - 1
                strlist.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = strlist
            txt_Data.txt_T.Text = CurrentPairs.Data
            txt_Data.Obj = CurrentPairs
            ' Columns are loaded only when Data names an existing data set. An empty Data, or a
            ' name no data set has, leaves the six column pickers with the items they already had.
            If CurrentPairs.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentPairs.Data Then
                        ' A matching data set whose Columns is Nothing still ends the search at
                        ' the Exit For below, so the column pickers keep their old items.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = False Then

                            Dim Strlist2 As New List(Of String)
                            For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                                Strlist2.Add(My.Application.lst_DataSets(i).Columns(j))
                            Next
                            ' The same Strlist2 instance backs all six column pickers. Each picker
                            ' is cleared and then bound to it.
                            cb_columns.ItemsSource = Nothing
                            cb_columns.ItemsSource = Strlist2

                            cb_Alpha.ItemsSource = Nothing
                            cb_Alpha.ItemsSource = Strlist2

                            cb_Colour.ItemsSource = Nothing
                            cb_Colour.ItemsSource = Strlist2

                            cb_Fill.ItemsSource = Nothing
                            cb_Fill.ItemsSource = Strlist2

                            cb_Size.ItemsSource = Nothing
                            cb_Size.ItemsSource = Strlist2

                            cb_Group.ItemsSource = Nothing
                            cb_Group.ItemsSource = Strlist2

                        End If
                        ' The search stops at the first data set with a matching name, so with
                        ' duplicate names the earlier one supplies the columns.
                        Exit For
                    End If
                Next
            End If

            ' During the first load txt_columns_TextChanged ignores this assignment because of
            ' firstLoad. txt_Group_TextChanged, which has no guard, writes the same group value
            ' back.
            txt_columns.Text = CurrentPairs.columns


            txt_Group.Text = CurrentPairs.Group

            txt_Alpha.Obj = CurrentPairs
            txt_Alpha.txt_T.Text = CurrentPairs.Alpha

            txt_Colour.Obj = CurrentPairs
            txt_Colour.txt_T.Text = CurrentPairs.Colour

            txt_Fill.Obj = CurrentPairs
            txt_Fill.txt_T.Text = CurrentPairs.Fill

            txt_Size.Obj = CurrentPairs
            txt_Size.txt_T.Text = CurrentPairs.Size

            txt_columnLabels.Text = CurrentPairs.columnLabels
            txt_labeller.Text = CurrentPairs.labeller

            ' These stored values include their own double quotes. For example, an axisLabels
            ' holding "internal" with the quotes selects index 1. A value matching none of the
            ' three leaves the current selection unchanged. The indexes must agree with the
            ' mapping in cb_axisLabels_SelectionChanged.
            If CurrentPairs.axisLabels = """show""" Then
                cb_axisLabels.SelectedIndex = 0
            ElseIf CurrentPairs.axisLabels = """internal""" Then
                cb_axisLabels.SelectedIndex = 1
            ElseIf CurrentPairs.axisLabels = """none""" Then
                cb_axisLabels.SelectedIndex = 2
            End If

            ' NULL is compared without quotes, while x, y and both are compared with quotes. The
            ' strings must match exactly what cb_switch_SelectionChanged writes, or no index is
            ' selected.
            If CurrentPairs.switch = "NULL" Then
                cb_switch.SelectedIndex = 0
            ElseIf CurrentPairs.switch = """x""" Then
                cb_switch.SelectedIndex = 1
            ElseIf CurrentPairs.switch = """y""" Then
                cb_switch.SelectedIndex = 2
            ElseIf CurrentPairs.switch = """both""" Then
                cb_switch.SelectedIndex = 3
            End If

            ' NULL, FALSE and TRUE are unquoted here, matching cb_showStrips_SelectionChanged. Any
            ' other stored value leaves the selection as it was.
            If CurrentPairs.showStrips = "NULL" Then
                cb_showStrips.SelectedIndex = 0
            ElseIf CurrentPairs.showStrips = "FALSE" Then
                cb_showStrips.SelectedIndex = 1
            ElseIf CurrentPairs.showStrips = "TRUE" Then
                cb_showStrips.SelectedIndex = 2
            End If

            txt_legend.Text = CurrentPairs.legend
            txt_cardinality_threshold.Text = CurrentPairs.cardinality_threshold

            ' Each segment flag both checks its box and shows its edit button, or unchecks and
            ' collapses it. The Checked and Unchecked handlers below keep the same pairing when
            ' the user toggles the box.
            If CurrentPairs.m_IsLower_Continuous = True Then
                cb_Lower_Continuous.IsChecked = True
                btn_Lower_Continuous.Visibility = Windows.Visibility.Visible
            Else
                cb_Lower_Continuous.IsChecked = False
                btn_Lower_Continuous.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsLower_Combo = True Then
                cb_Lower_Combo.IsChecked = True
                btn_Lower_Combo.Visibility = Windows.Visibility.Visible
            Else
                cb_Lower_Combo.IsChecked = False
                btn_Lower_Combo.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsLower_Discrete = True Then
                cb_Lower_Discrete.IsChecked = True
                btn_Lower_Discrete.Visibility = Windows.Visibility.Visible
            Else
                cb_Lower_Discrete.IsChecked = False
                btn_Lower_Discrete.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsLower_NA = True Then
                cb_Lower_NA.IsChecked = True
                btn_Lower_NA.Visibility = Windows.Visibility.Visible
            Else
                cb_Lower_NA.IsChecked = False
                btn_Lower_NA.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsUpper_Continuous = True Then
                cb_Upper_Continuous.IsChecked = True
                btn_Upper_Continuous.Visibility = Windows.Visibility.Visible
            Else
                cb_Upper_Continuous.IsChecked = False
                btn_Upper_Continuous.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsUpper_Combo = True Then
                cb_Upper_Combo.IsChecked = True
                btn_Upper_Combo.Visibility = Windows.Visibility.Visible
            Else
                cb_Upper_Combo.IsChecked = False
                btn_Upper_Combo.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsUpper_Discrete = True Then
                cb_Upper_Discrete.IsChecked = True
                btn_Upper_Discrete.Visibility = Windows.Visibility.Visible
            Else
                cb_Upper_Discrete.IsChecked = False
                btn_Upper_Discrete.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsUpper_NA = True Then
                cb_Upper_NA.IsChecked = True
                btn_Upper_NA.Visibility = Windows.Visibility.Visible
            Else
                cb_Upper_NA.IsChecked = False
                btn_Upper_NA.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsDiag_Continuous = True Then
                cb_Diag_Continuous.IsChecked = True
                btn_Diag_Continuous.Visibility = Windows.Visibility.Visible
            Else
                cb_Diag_Continuous.IsChecked = False
                btn_Diag_Continuous.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsDiag_Discrete = True Then
                cb_Diag_Discrete.IsChecked = True
                btn_Diag_Discrete.Visibility = Windows.Visibility.Visible
            Else
                cb_Diag_Discrete.IsChecked = False
                btn_Diag_Discrete.Visibility = Windows.Visibility.Collapsed
            End If

            If CurrentPairs.m_IsDiag_NA = True Then
                cb_Diag_NA.IsChecked = True
                btn_Diag_NA.Visibility = Windows.Visibility.Visible
            Else
                cb_Diag_NA.IsChecked = False
                btn_Diag_NA.Visibility = Windows.Visibility.Collapsed
            End If

            txt_title.Text = CurrentPairs.title
            txt_xlab.Text = CurrentPairs.xlab
            txt_ylab.Text = CurrentPairs.ylab

            ' Both branches mirror IsThemeApplied into the check box and pass the same Theme
            ' object to cTheme. Only the editor's visibility differs, so the theme settings stay
            ' loaded while the editor is hidden.
            If CurrentPairs.IsThemeApplied = True Then
                cb_IsThemeApplied.IsChecked = CurrentPairs.IsThemeApplied
                cTheme.Visibility = Windows.Visibility.Visible
                cTheme.CurrentObject = CurrentPairs.Theme
            Else
                cb_IsThemeApplied.IsChecked = CurrentPairs.IsThemeApplied
                cTheme.Visibility = Windows.Visibility.Collapsed
                cTheme.CurrentObject = CurrentPairs.Theme
            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Fills the controls on the first Loaded event only. WPF raises Loaded again when the control
    ''' re-enters the visual tree, and later loads keep what the controls already show. firstLoad is
    ''' cleared after LoadGUI returns, and LoadGUI swallows its own errors, so the flag is cleared
    ''' even after a failed fill.
    ''' </summary>
    Private Sub prop_Pairs_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            If firstLoad Then
                LoadGUI()
                firstLoad = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box runs the plot by calling the main window's run-plot click
    ''' handler with Nothing for sender and arguments. If the application's main window is not a
    ''' MainWindow, the cast throws and the exception is swallowed.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        Try
            If e.Key = Key.Enter Then
                CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Picking a data set copies its name into txt_Data and rebinds all six column pickers to that
    ''' set's columns. A name with no matching data set, or one whose Columns is Nothing, changes
    ''' only the text.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            If firstLoad Then Exit Sub
            If cb_Data.SelectedIndex > -1 Then
                ' SelectedItem is an Object, and assigning it to Text or comparing it with Name
                ' compiles through implicit conversion because Option Strict is off.
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim strlist2 As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = False Then
                            For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                                strlist2.Add(My.Application.lst_DataSets(i).Columns(j))
                            Next
                            cb_columns.ItemsSource = Nothing
                            cb_columns.ItemsSource = strlist2

                            cb_Alpha.ItemsSource = Nothing
                            cb_Alpha.ItemsSource = strlist2

                            cb_Colour.ItemsSource = Nothing
                            cb_Colour.ItemsSource = strlist2

                            cb_Fill.ItemsSource = Nothing
                            cb_Fill.ItemsSource = strlist2

                            cb_Size.ItemsSource = Nothing
                            cb_Size.ItemsSource = strlist2

                            cb_Group.ItemsSource = Nothing
                            cb_Group.ItemsSource = strlist2

                        End If
                        Exit For
                    End If
                Next
                ' Clearing the selection raises this handler again with index -1, which the check
                ' above ignores. It also lets the same data set be picked twice in a row.
                cb_Data.SelectedIndex = -1
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a c(...) vector expression in txt_columns from picked column names. Starting from
    ''' empty text, picking A gives c("A"). Picking B next strips the closing bracket and appends ,
    ''' "B"), giving c("A", "B"). Text not ending in ")" is not stripped, so x followed by B gives
    ''' x, "B").
    ''' </summary>
    Private Sub cb_columns_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            If firstLoad Then Exit Sub
            If cb_columns.SelectedIndex > -1 Then
                If txt_columns.Text = "" Then
                    txt_columns.Text = "c(""" & cb_columns.SelectedItem & """)"
                Else
                    Dim Str As String = txt_columns.Text
                    If Str.EndsWith(")") Then
                        Str = Str.Substring(0, Str.Length - 1)
                    End If
                    Str += ", """ & cb_columns.SelectedItem & """)"
                    txt_columns.Text = Str
                End If
                ' Resetting the selection lets the same column be appended again. The nested
                ' SelectionChanged with index -1 is skipped by the check above.
                cb_columns.SelectedIndex = -1
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ignored during the first fill so LoadGUI's assignment is not written back. After that, every
    ''' edit, whether typed or built by cb_columns, goes straight into CurrentPairs.columns.
    ''' </summary>
    Private Sub txt_columns_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad Then Exit Sub
        CurrentPairs.columns = txt_columns.Text
    End Sub


    ''' <summary>
    ''' Inserts an example column vector. The change reaches CurrentPairs through
    ''' txt_columns_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_columns.Text = "c(""Col_A"", ""Col_B"", ""Col_C"")"
    End Sub

   
    ''' <summary>
    ''' Not guarded by firstLoad, so each keystroke and each LoadGUI fill is copied into
    ''' CurrentPairs.Group as typed, without validation.
    ''' </summary>
    Private Sub txt_Group_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentPairs.Group = txt_Group.Text
    End Sub

    ''' <summary>
    ''' Replaces the group text with the picked column, or appends it with no separator while Right
    ''' Shift is held. For example, group a followed by column b gives ab. Left Shift does not
    ''' trigger appending. txt_Group_TextChanged then copies the result into CurrentPairs.
    ''' </summary>
    Private Sub cb_Group_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            If firstLoad Then Exit Sub
            If cb_Group.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_Group.Text &= cb_Group.SelectedItem
                Else
                    txt_Group.Text = cb_Group.SelectedItem
                End If
                cb_Group.SelectedIndex = -1

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same replace-or-append rule as the group picker, applied to the inner txt_T box of
    ''' the Obj-bound alpha control. This handler does not write CurrentPairs itself.
    ''' </summary>
    Private Sub cb_Alpha_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            If firstLoad Then Exit Sub
            If cb_Alpha.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_Alpha.txt_T.Text &= cb_Alpha.SelectedItem
                Else
                    txt_Alpha.txt_T.Text = cb_Alpha.SelectedItem
                End If
                cb_Alpha.SelectedIndex = -1

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same replace-or-append rule for the colour box. With Right Shift held, colour x
    ''' followed by column y gives xy.
    ''' </summary>
    Private Sub cb_Colour_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            If firstLoad Then Exit Sub
            If cb_Colour.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_Colour.txt_T.Text &= cb_Colour.SelectedItem
                Else
                    txt_Colour.txt_T.Text = cb_Colour.SelectedItem
                End If
                cb_Colour.SelectedIndex = -1

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same rule for the fill box, then clears the picker so the same column can be chosen
    ''' again.
    ''' </summary>
    Private Sub cb_Fill_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            If firstLoad Then Exit Sub
            If cb_Fill.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_Fill.txt_T.Text &= cb_Fill.SelectedItem
                Else
                    txt_Fill.txt_T.Text = cb_Fill.SelectedItem
                End If
                cb_Fill.SelectedIndex = -1

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same rule for the size box. Outside the first load, an exception here is swallowed
    ''' and the picker keeps its selection.
    ''' </summary>
    Private Sub cb_Size_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            If firstLoad Then Exit Sub
            If cb_Size.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_Size.txt_T.Text &= cb_Size.SelectedItem
                Else
                    txt_Size.txt_T.Text = cb_Size.SelectedItem
                End If
                cb_Size.SelectedIndex = -1
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Inserts an example label vector. txt_columnLabels_TextChanged stores it.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_columnLabels.Text = "c(""Label_A"", ""Label_B"", ""Label_C"")"
    End Sub

    ''' <summary>
    ''' Unguarded, so the value LoadGUI sets is written back unchanged during the first fill.
    ''' </summary>
    Private Sub txt_columnLabels_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentPairs.columnLabels = txt_columnLabels.Text
    End Sub


    ''' <summary>
    ''' The labeller is stored exactly as typed, including any quotes the user adds.
    ''' </summary>
    Private Sub txt_labeller_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentPairs.labeller = txt_labeller.Text
    End Sub

    ''' <summary>
    ''' The preset includes the double quotes, matching the quoted form used for other string
    ''' options.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_labeller.Text = """label_value"""
    End Sub

    ''' <summary>
    ''' Inserts the second quoted labeller preset, which is stored through txt_labeller_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_labeller.Text = """label_parsed"""
    End Sub

    ''' <summary>
    ''' Maps the picked index to the quoted string that LoadGUI compares against. An index outside 0
    ''' to 2, such as -1 after the selection is cleared, leaves axisLabels unchanged.
    ''' </summary>
    Private Sub cb_axisLabels_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_axisLabels.SelectedIndex = 0 Then
            CurrentPairs.axisLabels = """show"""
        ElseIf cb_axisLabels.SelectedIndex = 1 Then
            CurrentPairs.axisLabels = """internal"""
        ElseIf cb_axisLabels.SelectedIndex = 2 Then
            CurrentPairs.axisLabels = """none"""
        End If
    End Sub

    ''' <summary>
    ''' Index 0 stores an unquoted NULL, and indexes 1 to 3 store quoted strings. This mapping and
    ''' the comparisons in LoadGUI must change together, or a saved value stops reselecting its
    ''' item.
    ''' </summary>
    Private Sub cb_switch_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_switch.SelectedIndex = 0 Then
            CurrentPairs.switch = "NULL"
        ElseIf cb_switch.SelectedIndex = 1 Then
            CurrentPairs.switch = """x"""
        ElseIf cb_switch.SelectedIndex = 2 Then
            CurrentPairs.switch = """y"""
        ElseIf cb_switch.SelectedIndex = 3 Then
            CurrentPairs.switch = """both"""
        End If
    End Sub

    ''' <summary>
    ''' Indexes 0 to 2 store NULL, FALSE and TRUE without quotes. Any other index keeps the previous
    ''' value.
    ''' </summary>
    Private Sub cb_showStrips_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_showStrips.SelectedIndex = 0 Then
            CurrentPairs.showStrips = "NULL"
        ElseIf cb_showStrips.SelectedIndex = 1 Then
            CurrentPairs.showStrips = "FALSE"
        ElseIf cb_showStrips.SelectedIndex = 2 Then
            CurrentPairs.showStrips = "TRUE"
        End If
    End Sub

    ''' <summary>
    ''' The legend is stored as typed, and LoadGUI's fill writes it back because there is no
    ''' firstLoad guard.
    ''' </summary>
    Private Sub txt_legend_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentPairs.legend = txt_legend.Text
    End Sub
    ''' <summary>
    ''' Preset that stores the unquoted NULL through txt_legend_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_legend.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Preset that stores the two-element vector c(1,2).
    ''' </summary>
    Private Sub MenuItem_Click_5(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_legend.Text = "c(1,2)"
    End Sub

    ''' <summary>
    ''' Preset that stores the single-element vector c(2).
    ''' </summary>
    Private Sub MenuItem_Click_6(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_legend.Text = "c(2)"
    End Sub

    ''' <summary>
    ''' The threshold is kept as text. It is not parsed or range-checked here, so any typed string
    ''' is stored.
    ''' </summary>
    Private Sub txt_cardinality_threshold_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentPairs.cardinality_threshold = txt_cardinality_threshold.Text
    End Sub


    ''' <summary>
    ''' Preset that stores the unquoted NULL as the threshold.
    ''' </summary>
    Private Sub MenuItem_Click_7(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_cardinality_threshold.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_8(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' The integer 15 becomes the string "15" through the implicit conversion that Option
        ' Strict Off allows.
        txt_cardinality_threshold.Text = 15
    End Sub

    ''' <summary>
    ''' Each Checked and Unchecked pair keeps the segment flag on CurrentPairs and its edit button's
    ''' visibility in step. The pair is guarded by firstLoad because LoadGUI sets both itself during
    ''' the first fill.
    ''' </summary>
    Private Sub cb_Lower_Continuous_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Lower_Continuous.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsLower_Continuous = True
    End Sub

    ''' <summary>
    ''' Unchecking hides the edit button but leaves the segment's _Mode and _Plot members as they
    ''' were, so re-checking restores the earlier setup.
    ''' </summary>
    Private Sub cb_Lower_Continuous_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Lower_Continuous.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsLower_Continuous = False
    End Sub

    ''' <summary>
    ''' Turns on the lower combo segment and reveals its edit button.
    ''' </summary>
    Private Sub cb_Lower_Combo_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Lower_Combo.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsLower_Combo = True
    End Sub

    Private Sub cb_Lower_Combo_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Lower_Combo.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsLower_Combo = False
    End Sub

    ''' <summary>
    ''' Turns on the lower discrete segment and reveals its edit button.
    ''' </summary>
    Private Sub cb_Lower_Discrete_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Lower_Discrete.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsLower_Discrete = True
    End Sub

    Private Sub cb_Lower_Discrete_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Lower_Discrete.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsLower_Discrete = False
    End Sub

    ''' <summary>
    ''' Turns on the lower NA segment and reveals its edit button.
    ''' </summary>
    Private Sub cb_Lower_NA_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Lower_NA.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsLower_NA = True
    End Sub

    Private Sub cb_Lower_NA_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Lower_NA.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsLower_NA = False
    End Sub

    ''' <summary>
    ''' When run.isRegistered is True, opens a new modeless segment panel bound to CurrentPairs and
    ''' to this segment's _Plot object; otherwise it shows an information message and opens nothing.
    ''' RefreshPanel runs before Mode is assigned, so it works with whatever Mode the panel had
    ''' before. Because Show does not block, each click opens another panel on the same plot object.
    ''' </summary>
    Private Sub btn_Lower_Continuous_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsLower_Continuous_Plot
            diag.RefreshPanel()
            diag.Mode = "Lower_Continuous"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as the lower continuous button, but passes the Lower_Combo plot and
    ''' mode string.
    ''' </summary>
    Private Sub btn_Lower_Combo_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsLower_Combo_Plot
            diag.RefreshPanel()
            diag.Mode = "Lower_Combo"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps, but passes the Lower_Discrete plot and mode string.
    ''' </summary>
    Private Sub btn_Lower_Discrete_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsLower_Discrete_Plot
            diag.RefreshPanel()
            diag.Mode = "Lower_Discrete"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps, but passes the Lower_NA plot and mode string.
    ''' </summary>
    Private Sub btn_Lower_NA_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsLower_NA_Plot
            diag.RefreshPanel()
            diag.Mode = "Lower_NA"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Upper-region toggles, which keep the flag and the button visibility paired in the same way
    ''' as the lower region.
    ''' </summary>
    Private Sub cb_Upper_Continuous_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Upper_Continuous.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsUpper_Continuous = True
    End Sub

    Private Sub cb_Upper_Continuous_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Upper_Continuous.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsUpper_Continuous = False
    End Sub

    Private Sub cb_Upper_Combo_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Upper_Combo.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsUpper_Combo = True
    End Sub

    Private Sub cb_Upper_Combo_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Upper_Combo.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsUpper_Combo = False
    End Sub

    Private Sub cb_Upper_Discrete_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Upper_Discrete.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsUpper_Discrete = True
    End Sub

    Private Sub cb_Upper_Discrete_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Upper_Discrete.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsUpper_Discrete = False
    End Sub

    Private Sub cb_Upper_NA_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Upper_NA.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsUpper_NA = True
    End Sub

    Private Sub cb_Upper_NA_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Upper_NA.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsUpper_NA = False
    End Sub

    ''' <summary>
    ''' Opens a panel for the Upper_Continuous plot. The mode string follows the region_kind form of
    ''' the flag names.
    ''' </summary>
    Private Sub btn_Upper_Continuous_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsUpper_Continuous_Plot
            diag.RefreshPanel()
            diag.Mode = "Upper_Continuous"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens a panel for the Upper_Combo plot when run.isRegistered is True.
    ''' </summary>
    Private Sub btn_Upper_Combo_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsUpper_Combo_Plot
            diag.RefreshPanel()
            diag.Mode = "Upper_Combo"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens a panel for the Upper_Discrete plot when run.isRegistered is True.
    ''' </summary>
    Private Sub btn_Upper_Discrete_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsUpper_Discrete_Plot
            diag.RefreshPanel()
            diag.Mode = "Upper_Discrete"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens a panel for the Upper_NA plot when run.isRegistered is True.
    ''' </summary>
    Private Sub btn_Upper_NA_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsUpper_NA_Plot
            diag.RefreshPanel()
            diag.Mode = "Upper_NA"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Diagonal-region toggles. There is no combo kind here, so the diagonal has three segments
    ''' instead of four.
    ''' </summary>
    Private Sub cb_Diag_Continuous_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Diag_Continuous.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsDiag_Continuous = True
    End Sub

    Private Sub cb_Diag_Continuous_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Diag_Continuous.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsDiag_Continuous = False
    End Sub

    Private Sub cb_Diag_Discrete_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Diag_Discrete.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsDiag_Discrete = True
    End Sub

    Private Sub cb_Diag_Discrete_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Diag_Discrete.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsDiag_Discrete = False
    End Sub

    Private Sub cb_Diag_NA_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Diag_NA.Visibility = Windows.Visibility.Visible
        CurrentPairs.m_IsDiag_NA = True
    End Sub

    Private Sub cb_Diag_NA_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        btn_Diag_NA.Visibility = Windows.Visibility.Collapsed
        CurrentPairs.m_IsDiag_NA = False
    End Sub

    ''' <summary>
    ''' Opens a panel for the Diag_Continuous plot, with the same registration check as the other
    ''' segment buttons.
    ''' </summary>
    Private Sub btn_Diag_Continuous_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsDiag_Continuous_Plot
            diag.RefreshPanel()
            diag.Mode = "Diag_Continuous"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens a panel for the Diag_Discrete plot.
    ''' </summary>
    Private Sub btn_Diag_Discrete_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsDiag_Discrete_Plot
            diag.RefreshPanel()
            diag.Mode = "Diag_Discrete"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Opens a panel for the Diag_NA plot.
    ''' </summary>
    Private Sub btn_Diag_NA_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If run.isRegistered = True Then
            Dim diag As New win_PairsPlot_Panel
            diag.ObjParent = CurrentPairs
            diag.CurrentPlot = CurrentPairs.m_IsDiag_NA_Plot
            diag.RefreshPanel()
            diag.Mode = "Diag_NA"
            diag.Show()
        Else
            MessageBox.Show("In free version you can not setup custom pairs segments", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    ''' <summary>
    ''' Stores the flag and shows the theme editor. The Theme object itself stays whatever LoadGUI
    ''' handed to cTheme.
    ''' </summary>
    Private Sub cb_IsThemeApplied_Checked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentPairs.IsThemeApplied = True
        cTheme.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Hides the theme editor without clearing Theme, so re-checking shows the earlier settings
    ''' again.
    ''' </summary>
    Private Sub cb_IsThemeApplied_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs)
        If firstLoad Then Exit Sub
        CurrentPairs.IsThemeApplied = False
        cTheme.Visibility = Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Title, x label and y label are copied as typed, with no firstLoad guard.
    ''' </summary>
    Private Sub txt_title_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentPairs.title = txt_title.Text
    End Sub

    Private Sub txt_xlab_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentPairs.xlab = txt_xlab.Text
    End Sub

    Private Sub txt_ylab_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        CurrentPairs.ylab = txt_ylab.Text
    End Sub

    ''' <summary>
    ''' The preset includes surrounding double quotes, unlike the unquoted NULL presets.
    ''' </summary>
    Private Sub MenuItem_Click_9(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_title.Text = """Sample Title"""
    End Sub

    ''' <summary>
    ''' Inserts a quoted sample x label, which is stored through txt_xlab_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click_10(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_xlab.Text = """Sample X Lab"""
    End Sub

    ''' <summary>
    ''' Inserts a quoted sample y label, which is stored through txt_ylab_TextChanged.
    ''' </summary>
    Private Sub MenuItem_Click_11(sender As Object, e As System.Windows.RoutedEventArgs)
        txt_ylab.Text = """Sample Y Lab"""
    End Sub
End Class
