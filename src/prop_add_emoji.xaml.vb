''' <summary>
''' Edits the properties of a late-bound current object from a property panel. On the first Loaded
''' event it fills cb_Data with every dataset name, copies the object's Data, x, y, _alias, size,
''' vjust and color into the controls, and fills cb_X and cb_y with the columns of the dataset named
''' in Data. Once firstLoad is False, the text-change handlers write edited text back onto the
''' object. The combo handlers copy a picked dataset or column name into the matching text box and
''' then clear their own selection. Pressing Enter in the data box runs the plot through the main
''' window's plot definition.
''' </summary>
Public Class prop_add_emoji
    ''' <summary>
    ''' This field has no type, so it is Object and each member used on it (Data, x, _alias, Text
    ''' and so on) is resolved at run time. It must be assigned before the control loads, or the
    ''' Loaded handler fails on its first member access.
    ''' </summary>
    Private _CurrentObject
    Public Property CurrentObject()
        Get
            Return _CurrentObject
        End Get
        Set(value)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True until the Loaded handler has filled every control, so handlers ignore the change
    ''' events raised by that filling instead of writing values back onto the object. It also stops
    ''' a later Loaded event from initialising the controls again.
    ''' </summary>
    Public firstLoad As Boolean = True


    Private Sub prop_add_emoji_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad = True Then
            Dim lstDts As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lstDts.Add(My.Application.lst_DataSets(i).Name)
            Next

            cb_Data.ItemsSource = lstDts
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject


            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            ' With an empty Data, the column combos keep no items until a dataset is picked in
            ' cb_Data.
            If Not CurrentObject.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        ' A matching dataset with no Columns list ends the search and leaves the
                        ' column combos as they are.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_y As New List(Of String)
                        For x = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_y.Add(My.Application.lst_DataSets(i).Columns(x))

                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_y
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_y

                        ' Only the first dataset with a matching name is used, so later datasets
                        ' with the same name are ignored.
                        Exit For
                    End If
                Next
            End If
            txt_alias.Text = CurrentObject._alias
            txt_size.Text = CurrentObject.size
            txt_vjust.Obj = CurrentObject
            txt_vjust.txt_T.Text = CurrentObject.vjust
            txt_color.Obj = CurrentObject
            txt_color.Mode = "color"
            txt_color.txt_T.Text = CurrentObject.color


            ' This is cleared last, so the text assignments above do not count as user edits.
            firstLoad = False
        End If
    End Sub


    Private Sub txt_emoji_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject._alias = txt_alias.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim w = New win_EmojiSelection
        If CurrentObject.Text = "geom_fontawesome" Then
            w.mode = "fa"
        End If
        w.ShowDialog()
        If w.IsApplied Then
            ' For geom_fontawesome, a code such as star becomes "fa-star" with the double quotes
            ' kept in the text. Any other object gets just the quoted code.
            If CurrentObject.Text = "geom_fontawesome" Then
                txt_alias.Text = """fa-" + w.EmojiCode + """"
            Else
                txt_alias.Text = """" + w.EmojiCode + """"
            End If

        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' The run handler is called directly with Nothing arguments. The cast throws if the
            ' application's main window is not a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then 'ignore events raised before loading is finished
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                ' If no dataset matches, or the match has no Columns, this list is never used and
                ' the column combos keep their old items.
                Dim lst_y As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        For x = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_y.Add(My.Application.lst_DataSets(i).Columns(x))

                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_y
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_y


                        Exit For
                    End If
                Next

                ' Resetting to -1 lets the same dataset be picked again. The SelectionChanged
                ' event this raises is skipped by the index check above.
                cb_Data.SelectedIndex = -1
            End If

        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)

        If firstLoad = False Then 'ignore events raised before loading is finished
            CurrentObject.x = txt_X.Text

        End If
    End Sub
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then 'ignore events raised before loading is finished
            If cb_X.SelectedIndex > -1 Then
                ' Only Right Shift appends. For example, text a followed by picking column b gives
                ' ab, while any other pick replaces the text.
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1

            End If

        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)

        If firstLoad = False Then 'ignore events raised before loading is finished
            CurrentObject.y = txt_y.Text
        End If
    End Sub
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then 'ignore events raised before loading is finished
            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If

        End If
    End Sub
    Private Sub txt_ysize_TextChanged(sender As Object, e As TextChangedEventArgs)

        If firstLoad = False Then 'ignore events raised before loading is finished
            ' Size is taken from txt_size, even though the handler name refers to ysize.
            CurrentObject.size = txt_size.Text
        End If
    End Sub
End Class
