' Edits one stat_ellipse object through a WPF panel. On its first Loaded event it copies the
' object's fields into text boxes, combo boxes and checkboxes, and it fills the data-set and
' column pickers from My.Application.lst_DataSets. After that, each control's handler writes edits
' back to CurrentObject. The firstLoad flag is the shared state: the text handlers and the pickers
' ignore events until the initial fill is done. The column pickers act as one-shot inserters that
' write into a text box and then clear their own selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_ellipse
    ''' <summary>
    ''' Read by Loaded and written by every handler, so it must be assigned before the panel first
    ''' loads.
    ''' </summary>
    Property CurrentObject As DataClass.stat_ellipse
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so Loaded fills the controls only once even if
    ''' the event fires again.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_stat_ellipse_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            ' Each sub-editor receives the object before RefreshGUI, so it has something to
            ' display.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()


            ' cb_Data lists every data set name in lst_DataSets order.
            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next

            cb_Data.ItemsSource = lst

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The parent's data set fills the column pickers first, and the layer's own set
            ' overwrites them below. For example, parent "df1" and layer "df2" leave df2's
            ' columns. If neither name matches, or the match has Nothing for Columns, the pickers
            ' get no list.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst2 As New List(Of String)
                        For ii = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst2.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst2
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst2
                        Exit For
                    End If
                Next
            End If


            ' When the layer names its own data set, its columns replace both pickers' lists.
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        Dim lst2 As New List(Of String)
                        For ii = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst2.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst2
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst2
                        Exit For
                    End If
                Next
            End If

            txt_level.Text = CurrentObject.level
            txt_segments.Text = CurrentObject.segments

            ' An unrecognised type string leaves the selection untouched. Setting SelectedIndex
            ' raises cb_type_SelectionChanged, which has no firstLoad guard and writes the same
            ' string back.
            If CurrentObject.type = "t" Then
                cb_type.SelectedIndex = 0
            ElseIf CurrentObject.type = "norm" Then
                cb_type.SelectedIndex = 1
            ElseIf CurrentObject.type = "euclid" Then
                cb_type.SelectedIndex = 2
            End If

            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If


            ' This uses the same index order as cb_ShowLegend_SelectionChanged. Any other string
            ' leaves the combo as it is.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared last, so the guarded handlers stayed silent while the fields above were
            ' filled.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Indexes 0, 1 and 2 must match the mapping in Loaded. Index -1 leaves type unchanged.
    ''' </summary>
    Private Sub cb_type_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_type.SelectedIndex = 0 Then
            CurrentObject.type = "t"
        ElseIf cb_type.SelectedIndex = 1 Then
            CurrentObject.type = "norm"
        ElseIf cb_type.SelectedIndex = 2 Then
            CurrentObject.type = "euclid"
        End If
    End Sub
    ''' <summary>
    ''' Text is stored as typed, with no checking.
    ''' </summary>
    Private Sub txt_level_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.level = txt_level.Text
        End If
    End Sub

    Private Sub txt_segments_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.segments = txt_segments.Text
        End If
    End Sub


    ''' <summary>
    ''' Enter runs the plot through the main window's run button handler. The CType throws if
    ''' MainWindow is not a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a set copies its name into txt_Data and reloads the column pickers from that set.
    ''' The reset to -1 lets the same set be picked again. That reset raises this handler once more,
    ''' and the &gt; -1 test ignores it.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                Dim lst As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        For ii = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst.Add(My.Application.lst_DataSets(i).Columns(ii))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst
                        ' The geom editor is refreshed only when the chosen set is found and has
                        ' columns.
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next

                cb_Data.SelectedIndex = -1

            End If
        End If
    End Sub
    ''' <summary>
    ''' Typing here and column picks from cb_X both end up in CurrentObject.x through this handler.
    ''' </summary>
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub


    ''' <summary>
    ''' Holding right Shift appends the column name, so text "a+" and a pick of "b" give "a+b".
    ''' Otherwise the pick replaces the text. Resetting to -1 re-enters this handler, and the index
    ''' test ignores that.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If

                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Typing here and column picks from cb_y both reach CurrentObject.y through this handler.
    ''' </summary>
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Works like cb_X_SelectionChanged, with the same right-Shift append, but for y.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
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

    ''' <summary>
    ''' Unguarded, so Loaded's IsChecked assignment fires this and writes back the same value.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Indexes map to "NA", "FALSE" and "TRUE", in the same order Loaded uses.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    ''' <summary>
    ''' Unguarded like the na_rm handlers, so the initial fill writes back the same value.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub


End Class
