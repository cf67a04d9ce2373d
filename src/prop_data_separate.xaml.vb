' Property panel for a data_separate step that edits its separator, target names, source column,
' convert and remove flags, and the extra and fill modes. CurrentObject must be assigned before
' the panel loads. On the first Loaded event, the panel copies CurrentObject's values into the
' controls and builds the column list from an earlier step. After that, each control's change
' handler writes straight back to CurrentObject. Text-valued settings such as col, extra and fill
' are stored wrapped in double quotes, so the handlers add or strip those quotes when moving
' values between controls and the object.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_data_separate

    Public CurrentObject As DataProcClass.data_separate
    ''' <summary>
    ''' Stays True until the first load finishes. The change handlers check it, so setting the
    ''' controls during load does not write back to CurrentObject, and a later Loaded event does not
    ''' refill the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Pressing Enter runs the plot through the main window's run button handler, as if the
            ' user had clicked it.
            Dim mparent As MainWindow = CType(My.Application.MainWindow, MainWindow)
            mparent.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub prop_data_separate_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_sep.Text = CurrentObject.sep
            txt_into.Text = CurrentObject.into

            If CurrentObject.convert Then
                chb_convert.IsChecked = True
            Else
                chb_convert.IsChecked = False
            End If

            If CurrentObject.remove Then
                chb_remove.IsChecked = True
            Else
                chb_remove.IsChecked = False
            End If

            Dim List_values As New List(Of String)
            Dim i As Integer = 0
            ' The step's position in its parent's list decides where the column choices come from:
            ' at index 0, or if not found (-1), the key combo gets no items.
            i = CurrentObject.parent.Objects.IndexOf(CurrentObject)
            If i > 0 Then
                Dim index_previous = 0
                For j As Integer = i - 1 To 0 Step -1
                    If CurrentObject.parent.Objects(j).IsEnabled And CurrentObject.parent.Objects(j).Info.Final_Columns.Count > 0 Then
                        index_previous = j
                        Exit For
                    End If
                Next
                ' Uses the closest earlier step that is enabled and has final columns. If none
                ' qualifies, index_previous stays 0 and the first step's columns are used.
                For j As Integer = 0 To CurrentObject.parent.Objects(index_previous).Info.Final_Columns.count - 1
                    List_values.Add(CurrentObject.parent.Objects(index_previous).Info.Final_Columns(j))
                Next
                cb_key.ItemsSource = List_values

                If CurrentObject.col <> "" Then

                    Dim colName As String = CurrentObject.col
                    ' The stored col is quoted, so for example "id" with quotes becomes id to
                    ' match the plain names in the list.
                    If colName.Length > 1 AndAlso colName.StartsWith("""") AndAlso colName.EndsWith("""") Then
                        colName = colName.Substring(1, colName.Length - 2)
                    End If

                    If List_values.Contains(colName) Then
                        cb_key.SelectedItem = colName
                    Else
                        ' A saved column that the previous step no longer produces is cleared
                        ' rather than left pointing at a missing name.
                        CurrentObject.col = ""
                    End If

                End If
            End If

            ' Maps the quoted mode to a combo index: warn=0, drop=1, merge=2. Any other value
            ' leaves the selection as it is.
            If CurrentObject.extra = """warn""" Then
                cb_extra.SelectedIndex = 0
            ElseIf CurrentObject.extra = """drop""" Then
                cb_extra.SelectedIndex = 1
            ElseIf CurrentObject.extra = """merge""" Then
                cb_extra.SelectedIndex = 2
            End If

            ' Same mapping for fill: warn=0, right=1, left=2.
            If CurrentObject.fill = """warn""" Then
                cb_fill.SelectedIndex = 0
            ElseIf CurrentObject.fill = """right""" Then
                cb_fill.SelectedIndex = 1
            ElseIf CurrentObject.fill = """left""" Then
                cb_fill.SelectedIndex = 2
            End If
            firstLoad = False

        End If

    End Sub

    Private Sub txt_into_TextChanged(sender As Object, e As TextChangedEventArgs)

        If Not firstLoad Then CurrentObject.into = txt_into.Text

    End Sub

    Private Sub txt_sep_TextChanged(sender As Object, e As TextChangedEventArgs)

        If Not firstLoad Then CurrentObject.sep = txt_sep.Text

    End Sub

    Private Sub chb_remove_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.remove = True
    End Sub

    Private Sub chb_remove_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.remove = False
    End Sub

    Private Sub chb_convert_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.convert = True
    End Sub

    Private Sub chb_convert_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.convert = False
    End Sub

    ''' <summary>
    ''' These indices must stay in the same order as the items in the combo and the mapping used
    ''' during load.
    ''' </summary>
    Private Sub cb_extra_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_extra.SelectedIndex = 0 Then CurrentObject.extra = """warn"""
            If cb_extra.SelectedIndex = 1 Then CurrentObject.extra = """drop"""
            If cb_extra.SelectedIndex = 2 Then CurrentObject.extra = """merge"""
        End If
    End Sub

    Private Sub cb_fill_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_fill.SelectedIndex = 0 Then CurrentObject.fill = """warn"""
            If cb_fill.SelectedIndex = 1 Then CurrentObject.fill = """right"""
            If cb_fill.SelectedIndex = 2 Then CurrentObject.fill = """left"""
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        ' Fills in a sample vector of three target column names for the user to edit.
        txt_into.Text = "c(""Col_A"", ""Col_B"", ""Col_C"")"

    End Sub

    Private Sub cb_key_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        ' Re-adds the quotes that were stripped during load, so id is stored with quotes around
        ' it.
        If Not firstLoad Then CurrentObject.col = """" & cb_key.SelectedItem & """"

    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)

        ' The menu item's Tag chooses the preset: "comma" gives a quoted comma, and any other tag
        ' gives a quoted space.
        If sender.Tag = "comma" Then
            txt_sep.Text = ""","""
        Else
            txt_sep.Text = """ """
        End If

    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)

        Dim mysubform As New win_Regex
        Dim Temp As String = txt_sep.Text
        ' The regex editor is shown the separator without its surrounding quotes.
        If Temp.Length > 1 And Temp.StartsWith("""") And Temp.EndsWith("""") Then
            Temp = Temp.Substring(1, Temp.Length - 2)
        End If
        mysubform.myEditor.Text = Temp
        mysubform.ShowDialog()
        ' Applied only if the dialog reports isApply. Line breaks become spaces, the text is
        ' passed through Functions.RecodeRegEx, and the result is quoted again before it goes into
        ' txt_sep.
        If mysubform.isApply Then txt_sep.Text = """" & Functions.RecodeRegEx(mysubform.myEditor.Text.ToString().Replace(vbNewLine, " ")) & """"

    End Sub
End Class
