' Shows a stat_xspline object in a property panel and writes the user's edits back to it. On its
' first Loaded event it copies the object's values into the text boxes, check boxes and combo
' boxes. It also fills the dataset list from My.Application.lst_DataSets and fills the x and y
' column pickers from the dataset named by the parent's Data, then by the object's own Data. The
' handlers share the firstLoad flag: while it is True, the guarded handlers skip write-back, so
' filling the controls does not count as an edit. The dataset and column combo boxes act as
' pickers that copy the chosen name into a text box and then clear their own selection.
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for prop_stat_xspline.xaml
''' </summary>
Partial Public Class prop_stat_xspline
    Inherits UserControl

    Public Property CurrentObject As DataClass.stat_xspline
    ''' <summary>
    ''' Stays True until the first Loaded pass finishes, so the handlers that test it ignore the
    ''' events raised while the controls are being filled.
    ''' </summary>
    Public firstLoad As Boolean = True

    Private Sub prop_stat_xspline_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF can raise Loaded again each time the control re-enters the visual tree, so this flag
        ' keeps the population from running more than once per instance.
        If firstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom

            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim lst = New List(Of String)
            ' Every dataset name is offered in list order, whichever one the layer uses.
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next i

            cb_Data.ItemsSource = lst
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            ' Column lists are taken from the parent's dataset first, so a layer with no Data of
            ' its own still offers the parent's columns; for example, parent Data "df" with layer
            ' Data "" puts df's columns in both pickers.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching dataset whose Columns is Nothing ends the search and leaves
                        ' both pickers as they were, just as a name with no match does.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_X = New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_X.Add(My.Application.lst_DataSets(i).Columns(k))
                        Next

                        cb_X.ItemsSource = Nothing
                        ' The x and y pickers share one list instance.
                        cb_X.ItemsSource = lst_X
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_X
                        Exit For
                    End If
                Next
            End If

            ' Runs after the parent block: a layer with its own data replaces both the x and y
            ' lists with its own dataset's columns.
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_X_y As New List(Of String)()
                        For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_X_y.Add(My.Application.lst_DataSets(i).Columns(k))
                        Next

                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_X_y
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_X_y
                        Exit For
                    End If
                Next
            End If

            txt_spline_shape.Text = CurrentObject.spline_shape

            ' Setting IsChecked here raises Checked or Unchecked; the open and rep_ends handlers
            ' ignore it through firstLoad, while the na_rm and inherit_aes handlers write back the
            ' same value just read.
            If CurrentObject.rep_ends = True Then
                chb_rep_ends.IsChecked = True
            Else
                chb_rep_ends.IsChecked = False
            End If

            If CurrentObject.open = True Then
                chb_open.IsChecked = True
            Else
                chb_open.IsChecked = False
            End If

            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            'NA|FALSE|TRUE
            If CurrentObject.show_legend = "NA" Then
                ' This index order must match the one in cb_ShowLegend_SelectionChanged, and any
                ' other string leaves the combo's selection unchanged.
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' The flag is cleared only after every control holds the object's values, so user
            ' edits from here on are written back.
            firstLoad = False
        End If
    End Sub


    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Enter in any of the text boxes redraws the plot. This assumes the application's main
            ' window is Norvetix.MainWindow, otherwise CType throws.
            CType(My.Application.MainWindow, Norvetix.MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                ' The chosen name goes into the data text box; any update of the object from there
                ' is left to that control.
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim lst_X = New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    ' The chosen dataset's columns replace both pickers' lists, and the geom panel
                    ' is refreshed afterwards.
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_X.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_X
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_X
                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next
                ' Clearing the selection lets the same dataset be chosen again, even when no
                ' dataset matched; it re-raises this handler with index -1, which the check above
                ' ignores.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            ' Writes on every keystroke once loading is done, so the object follows the box's
            ' text.
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding Right Shift appends the column name instead of replacing the text, so
                ' "log(" plus column "height" gives "log(height"; Left Shift does not count.
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If

                ' Resetting lets the same column be picked again, and the event this re-raises has
                ' index -1, so it is skipped.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                ' The y picker uses the same append rule as the x picker.
                If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If

                cb_y.SelectedIndex = -1

            End If
        End If
    End Sub

    Private Sub txt_spline_shape_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' This handler is not gated by firstLoad, so during load it writes back the value just
        ' read from the object.
        CurrentObject.spline_shape = txt_spline_shape.Text
    End Sub

    Private Sub chb_open_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.open = True
        End If
    End Sub

    Private Sub chb_open_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.open = False
        End If
    End Sub

    Private Sub chb_rep_ends_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.rep_ends = True
        End If
    End Sub

    Private Sub chb_rep_ends_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.rep_ends = False
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The mapping is the inverse of the one in the Loaded handler, and index -1 writes
        ' nothing.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        ' Like na_rm, this is not gated by firstLoad; during load it only repeats the value read
        ' from the object.
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
