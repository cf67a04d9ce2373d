' Edits one stat_bin_2d object through a property panel. On the first Loaded event it copies the
' object's fields into the controls and fills the column pickers from the application's dataset
' list. After that, each control's handler writes the user's changes back into CurrentObject. The
' firstLoad flag separates the two phases: most change handlers ignore events until loading
' finishes, so filling the controls does not write values back. The column combo boxes act as
' one-shot pickers that put a name into a text box and then reset to no selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Class prop_stat_bin_2d
    'Properties
    Public Property CurrentObject As DataClass.stat_bin_2d
    'Privates
    Dim firstLoad As Boolean = True

    'Constructor
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Loaded can fire more than once for the same panel, so the firstLoad check makes the setup
    ''' run only the first time.
    ''' </summary>
    Private Sub prop_stat_bin_2d_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then

            ' The child editors get the same CurrentObject reference, so their edits land on the
            ' same object as this panel's edits.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim combo As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                combo.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = combo
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' Columns come from the parent's dataset first. The layer's own Data, checked next,
            ' replaces them when it names a dataset with columns. For example, a parent "df" and a
            ' layer "" show df's columns, while a layer "df2" shows df2's columns.
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' Finding the named dataset with no Columns ends the search and leaves the
                        ' X and Y pickers with whatever list they already had.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then
                            Exit For
                        End If
                        Dim cmb_cb As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            cmb_cb.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = cmb_cb
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = cmb_cb
                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then
                            Exit For
                        End If
                        Dim cmb As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            cmb.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = cmb
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = cmb
                        Exit For
                    End If
                Next
            End If

            txt_binwidth.Text = CurrentObject.binwidth
            txt_bins.Text = CurrentObject.bins
            ' The cb_drop handlers check firstLoad, so this does not write back. The na_rm and
            ' inherit_aes handlers below have no such check, so setting those boxes here writes
            ' the same value back into the object.
            If CurrentObject.drop = True Then
                cb_drop.IsChecked = True
            Else
                cb_drop.IsChecked = False
            End If

            'NA_RM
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

            ' The index mapping must match cb_ShowLegend_SelectionChanged: 0 is "NA", 1 is "FALSE"
            ' and 2 is "TRUE". Any other string leaves the selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' This is cleared only after every control is filled, so the fill-in above does not
            ' trigger any guarded write-back.
            firstLoad = False
        End If
    End Sub
    ''' <summary>
    ''' Pressing Enter in the data box runs the same handler as the main window's run-plot button,
    ''' passing Nothing for both arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' This handler puts the picked dataset name into the data text box, reloads the X and Y column
    ''' lists, refreshes the geom editor, and resets the combo. The reset raises this event again,
    ''' and the -1 check below stops that second call.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex = -1 Then Exit Sub
            txt_Data.txt_T.Text = cb_Data.SelectedItem
            Dim cb As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then
                        Exit For
                    End If
                    For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        cb.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = cb
                    cb_y.ItemsSource = Nothing
                    cb_y.ItemsSource = cb

                    Me.txt_stat_geom.RefreshGUI()

                    Exit For
                End If
            Next
            ' Clearing the selection lets the same dataset be picked again later and still raise a
            ' change.
            cb_Data.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex = -1 Then Exit Sub
            ' Holding Right Shift appends the column name instead of replacing the text. For
            ' example, text "a" plus a picked "b" gives "ab". The resulting text change then
            ' reaches txt_X_TextChanged, which stores it in x.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text &= cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            ' The combo is reset so it works only as a picker; the chosen value lives in txt_X
            ' alone.
            cb_X.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_y.SelectedIndex = -1 Then Exit Sub
            ' This uses the same Right Shift append rule as the X picker, and the result reaches y
            ' through txt_y_TextChanged.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_y.Text &= cb_y.SelectedItem
            Else
                txt_y.Text = cb_y.SelectedItem
            End If
            cb_y.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_binwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            ' The text is stored as typed, without checking it.
            CurrentObject.binwidth = txt_binwidth.Text
        End If
    End Sub
    Private Sub txt_bins_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.bins = txt_bins.Text
        End If
    End Sub
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub
    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
    ''' <summary>
    ''' This handler has no firstLoad guard, so the index set during loading writes the same string
    ''' back.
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
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub
    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
    Private Sub cb_drop_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = True
        End If
    End Sub
    Private Sub cb_drop_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = False
        End If
    End Sub

    ''' <summary>
    ''' This preset fills the bin width box, and txt_binwidth_TextChanged then copies it into
    ''' binwidth.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_binwidth.Text = "10"
    End Sub

    ''' <summary>
    ''' This writes the two-value form as text and, like the single-value preset, reaches binwidth
    ''' through the text-changed handler.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_binwidth.Text = "c(10,10)"
    End Sub
End Class
