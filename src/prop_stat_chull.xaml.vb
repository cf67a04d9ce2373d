' Edits a stat_chull object in a WPF property panel by copying its fields into controls on the
' first Loaded event and writing user changes back through the event handlers. The data-set combo
' is filled from My.Application.lst_DataSets, and the x and y column pickers are filled from the
' columns of the matching data set. The firstLoad flag sets the order of work: Loaded fills the
' controls while the flag is True, then clears it, so the text and column handlers store values
' only after setup is done.
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_chull

    Public Property CurrentObject As DataClass.stat_chull
    ''' <summary>
    ''' Stays True until the first Loaded run finishes, so a later Loaded event does not fill the
    ''' controls again. The text and column handlers also check it, so values set during setup are
    ''' not copied back into CurrentObject.
    ''' </summary>
    Public firstLoad As Boolean = True

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub


    Private Sub prop_stat_chull_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()
            Me.txt_stat_geom.m_geom = Me.CurrentObject.m_geom
            Me.txt_stat_geom.obj = Me.CurrentObject
            Me.txt_stat_geom.RefreshGUI()

            Dim toCombo As New List(Of String)
            For iDS As Integer = 0 To My.Application.lst_DataSets.Count - 1
                toCombo.Add(My.Application.lst_DataSets(iDS).Name)
            Next
            Me.cb_Data.ItemsSource = toCombo

            Me.txt_Data.txt_T.Text = Me.CurrentObject.Data
            Me.txt_Data.Obj = Me.CurrentObject
            Me.txt_X.Text = CurrentObject.x
            Me.txt_y.Text = CurrentObject.y

            ' The parent's data set fills the column pickers first. If the object names its own
            ' data set, the block below runs next and replaces those columns, so the object's own
            ' data set wins.
            If Not CurrentObject.parent.Data = "" Then
                For iDS As Integer = 0 To My.Application.lst_DataSets.Count - 1

                    If My.Application.lst_DataSets(iDS).Name = CurrentObject.parent.Data Then
                        ' If the data set has no column list, or no data set has the matching
                        ' name, the column pickers keep their previous items.
                        If IsNothing(My.Application.lst_DataSets(iDS).Columns) Then Exit For
                        Dim toCombo2 As New List(Of String)
                        For iCol As Integer = 0 To My.Application.lst_DataSets(iDS).Columns.Count - 1
                            toCombo2.Add(My.Application.lst_DataSets(iDS).Columns(iCol))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = toCombo2
                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = toCombo2
                        Exit For

                    End If
                Next
            End If
            If Not CurrentObject.Data = "" Then
                For iDS As Integer = 0 To My.Application.lst_DataSets.Count - 1

                    If My.Application.lst_DataSets(iDS).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(iDS).Columns) Then Exit For
                        Dim toCombo2 As New List(Of String)
                        For iCol As Integer = 0 To My.Application.lst_DataSets(iDS).Columns.Count - 1
                            toCombo2.Add(My.Application.lst_DataSets(iDS).Columns(iCol))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = toCombo2
                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = toCombo2
                        Exit For
                    End If
                Next
            End If

            ' Setting IsChecked here raises the Checked or Unchecked handler, which has no
            ' firstLoad guard, so the same value is written back to CurrentObject.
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

            ' Index 0, 1 and 2 stand for "NA", "FALSE" and "TRUE", the same order
            ' cb_ShowLegend_SelectionChanged uses. Any other value leaves the combo without a
            ' selection.
            If (CurrentObject.show_legend = "NA") Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf (CurrentObject.show_legend = "FALSE") Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf (CurrentObject.show_legend = "TRUE") Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box runs the plot through the main window's run handler, with
    ''' Nothing as both arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As System.Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

#Region "obligat"
    Private Sub cb_Data_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Me.firstLoad = True Then Exit Sub
        If Me.cb_Data.SelectedIndex > -1 Then
            ' The chosen data-set name goes into the data text box, and the x and y column pickers
            ' are then refilled with that data set's columns.
            Me.txt_Data.txt_T.Text = Me.cb_Data.SelectedItem
            Dim toCombo2 As New List(Of String)
            For iDS As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(iDS).Name = Me.cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(iDS).Columns) Then Exit For
                    For iCol As Integer = 0 To My.Application.lst_DataSets(iDS).Columns.Count - 1
                        toCombo2.Add(My.Application.lst_DataSets(iDS).Columns(iCol))
                    Next
                    Me.cb_X.ItemsSource = Nothing
                    Me.cb_X.ItemsSource = toCombo2
                    Me.cb_y.ItemsSource = Nothing
                    Me.cb_y.ItemsSource = toCombo2
                    Me.txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next
            ' Clearing the selection makes the combo work as a one-shot picker, so the same entry
            ' can be picked again. This clearing raises the event again with index -1, and the
            ' check above skips that call.
            Me.cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Me.firstLoad = True Then Exit Sub
        ' Each edit to the text, whether typed or set by the column picker, is stored directly in
        ' CurrentObject.x.
        CurrentObject.x = Me.txt_X.Text
    End Sub

    Private Sub cb_X_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Me.firstLoad = True Then Exit Sub
        If Me.cb_X.SelectedIndex > -1 Then
            ' Holding Right Shift appends the column name instead of replacing the text. For
            ' example, with "a" in the box, choosing "b" gives "ab". The resulting text change
            ' then reaches CurrentObject.x through txt_X_TextChanged.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                Me.txt_X.Text = Me.txt_X.Text & Me.cb_X.SelectedItem
            Else
                Me.txt_X.Text = Me.cb_X.SelectedItem
            End If
            Me.cb_X.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs)
        If Me.firstLoad = True Then Exit Sub
        CurrentObject.y = Me.txt_y.Text
    End Sub

    Private Sub cb_y_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Me.firstLoad = True Then Exit Sub
        If Me.cb_y.SelectedIndex > -1 Then
            ' Works like the x picker: Right Shift appends, otherwise the text is replaced, and
            ' txt_y_TextChanged stores the result in CurrentObject.y.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                Me.txt_y.Text = Me.txt_y.Text & Me.cb_y.SelectedItem
            Else
                Me.txt_y.Text = Me.cb_y.SelectedItem
            End If
            Me.cb_y.SelectedIndex = -1
        End If
    End Sub
#End Region

    Private Sub chb_na_rm_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' There is no firstLoad guard, so the index set during Loaded writes the same string back. An
    ''' index of -1 leaves show_legend unchanged.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    ''' <summary>
    ''' Like chb_na_rm, this writes the flag without a firstLoad check, so it also runs when Loaded
    ''' sets IsChecked.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
