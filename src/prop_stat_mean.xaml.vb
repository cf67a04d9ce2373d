' Edits a stat_mean layer object in a WPF property panel. On first load it copies the object's
' values into the controls and fills the dataset and column pick lists from
' My.Application.lst_DataSets, and afterwards each control handler writes edits back to the
' object. The firstLoad flag gates the text and combo handlers, so filling the controls during
' load neither writes back nor reloads columns. The column combos act as one-shot pickers that
' copy the chosen name into a text box and then reset their selection. Pressing Enter in the data
' box reruns the plot through the main window.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports DataClass
Public Class prop_stat_mean
    Private _CurrentObject As stat_mean
    Property CurrentObject As stat_mean
        Get
            Return _CurrentObject
        End Get
        Set(value As stat_mean)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded can fire again whenever the panel re-enters the visual tree, so this flag limits
    ''' setup to the first time and keeps the gated handlers idle until setup ends.
    ''' </summary>
    Public firstLoad As Boolean = True

    Private Sub prop_stat_mean_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            ' The sub-editors get the object before RefreshGUI so that they draw its current
            ' values.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim lst_Items As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst_Items.Add(My.Application.lst_DataSets.Item(i).Name)
            Next
            cb_Data.ItemsSource = lst_Items
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The parent plot's dataset supplies the default column lists, and the first dataset
            ' with a matching name wins. A match whose Columns is Nothing leaves the lists unset.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_colname As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            lst_colname.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_colname

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_colname
                        Exit For
                    End If
                Next
            End If

            ' When the layer has its own data, both the x and y lists are replaced with that
            ' set's columns.
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_colname As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            lst_colname.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_colname

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_colname
                        Exit For
                    End If
                Next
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
            ' Maps the stored string to an index: "NA" to 0, "FALSE" to 1 and "TRUE" to 2. Any
            ' other value leaves the selection as it was, and cb_ShowLegend_SelectionChanged must
            ' keep the same mapping in reverse.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            ' Cleared last, so the handlers fired by the assignments above see True and do
            ' nothing.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Enter reruns the whole plot by calling the main window's run button handler with Nothing for
    ''' both arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim myMainWindow As MainWindow = CType(My.Application.MainWindow, MainWindow)
            myMainWindow.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Choosing a dataset puts its name into txt_Data's text box, replaces both column lists with
    ''' that set's columns and refreshes the geom editor.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Data.SelectedIndex > -1 Then
                txt_Data.txt_T.Text = cb_Data.SelectedItem
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets.Item(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_colname As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                            lst_colname.Add(My.Application.lst_DataSets.Item(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_colname

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_colname

                        txt_stat_geom.RefreshGUI()
                        Exit For
                    End If
                Next

                ' Resetting the selection fires this handler again with index -1, which the check
                ' above skips. Because of the reset, the same dataset can be chosen twice in a
                ' row.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The object is written only after load, so the initial Text assignment during load stores
    ''' nothing back.
    ''' </summary>
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' For example, if txt_X holds "log(" and Right Shift is held while picking "price", the text
    ''' becomes "log(price". Without Right Shift it becomes "price". txt_X_TextChanged then stores
    ''' the new text in CurrentObject.x.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_X.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Clearing the selection lets the same column be picked again, and the -1 check
                ' above skips the re-entry this causes.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors txt_X_TextChanged for the y aesthetic.
    ''' </summary>
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Same picker behaviour as cb_X_SelectionChanged, applied to txt_y.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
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
    ''' These checkbox handlers are not gated by firstLoad, so during load they store the value that
    ''' was just read from the object, which leaves it unchanged.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Reverse of the mapping in the Loaded handler. An index of -1 leaves show_legend untouched.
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
    ''' Like the na_rm handlers, this runs during load as well and writes back the value already
    ''' held.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

End Class
