' Code-behind for a WPF property panel that edits a stat_bspline_closed object. On the first
' Loaded event it copies the object's fields into the controls and fills the data-set and column
' pickers from My.Application.lst_DataSets. After that, the change handlers write edits back to
' the object. The firstLoad flag separates these two phases, so the text and selection events
' raised while the controls are being filled do not write back. The combo boxes act as one-shot
' pickers: a selection is copied into a text box, and the box is then reset to no selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_bspline_closed
    Property CurrentObject As DataClass.stat_bspline_closed

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. The TextChanged and SelectionChanged
    ''' handlers check it, and it also stops a later Loaded event from filling the controls again.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' Loaded can fire each time the panel re-enters the visual tree, but only the first pass does
    ''' any work.
    ''' </summary>
    Private Sub prop_stat_bspline_closed_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            'Laden von Stat_Position und Stat_Geometry
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()

            ' The geometry control gets both the object's m_geom and the object itself before it
            ' refreshes.
            Me.txt_stat_geom.m_geom = CurrentObject.m_geom
            Me.txt_stat_geom.obj = Me.CurrentObject
            Me.txt_stat_geom.RefreshGUI()

            'Laden der Data.frames
            Dim Str_List_DF As New List(Of String)
            ' The data-set picker lists every data set name, matched later by name only.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                Str_List_DF.Add(My.Application.lst_DataSets(i).Name)
            Next
            Me.cb_Data.ItemsSource = Str_List_DF

            Me.txt_Data.txt_T.Text = CurrentObject.Data
            Me.txt_Data.Obj = CurrentObject

            'Laden von ggplot Namen
            Me.txt_X.Text = CurrentObject.x
            Me.txt_y.Text = CurrentObject.y

            'Laden vom Data.frame und den Columns Namen
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A data set whose Columns is Nothing leaves the column pickers as they
                        ' were.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then Exit For
                        Dim x As New List(Of String)
                        For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1 Step 1
                            x.Add(My.Application.lst_DataSets(i).Columns(c))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        ' cb_X and cb_y are bound to the same list instance.
                        Me.cb_X.ItemsSource = x

                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = x

                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then Exit For
                        Dim x As New List(Of String)
                        For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1 Step 1
                            x.Add(My.Application.lst_DataSets(i).Columns(c))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = x

                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = x

                        Exit For
                    End If
                Next
            End If

            'Laden von nativen Variablen, Checkboxen, Zuweisungen bei denen kein Wert inf Frage kommt
            Me.txt_n.Text = Me.CurrentObject.n

            If Me.CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If


            If Me.CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If

            'Laden Legenden Anzeigen
            If Me.CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf Me.CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf Me.CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            ' Clearing the flag only here means that every control change made above is ignored by
            ' the gated handlers.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then Me.CurrentObject.y = txt_y.Text
    End Sub

    ''' <summary>
    ''' Holding Right Shift appends the chosen column to the text instead of replacing it. For
    ''' example, with text "a", picking "b" gives "ab". Resetting to -1 lets the same item be picked
    ''' again, and the SelectionChanged event raised by that reset is skipped by the index check.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_y.Text = txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then Me.CurrentObject.n = txt_n.Text
    End Sub

    ''' <summary>
    ''' Enter in the data field runs the plot through the main window's plot definition, as if its
    ''' run button had been clicked.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a data set puts its name into the data text box, rebinds both column pickers to that
    ''' set's columns and refreshes the geometry control. The picker is then reset to -1, as with
    ''' the column pickers.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                Dim Str_List_DF As New List(Of String)
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) = True Then Exit For
                        For c As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1 Step 1
                            Str_List_DF.Add(My.Application.lst_DataSets(i).Columns(c))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = Str_List_DF
                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = Str_List_DF
                        Me.txt_stat_geom.RefreshGUI()

                        Exit For
                    End If
                Next
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then Me.CurrentObject.x = txt_X.Text
    End Sub

    ''' <summary>
    ''' Same picker behaviour as cb_y_SelectionChanged, applied to the x text box.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' The checkbox handlers are not gated by firstLoad. They also run when Loaded sets IsChecked,
    ''' which writes back the value that was just read.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
    ''' <summary>
    ''' Not gated by firstLoad. Setting the index during Loaded writes the same string back to the
    ''' object.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub


End Class
