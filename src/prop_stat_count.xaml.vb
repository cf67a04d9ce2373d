' Edits the properties of a stat_count object held in CurrentObject through a WPF panel. On the
' first Loaded event it copies the object's values into child controls, fills cb_Data with the
' names in My.Application.lst_DataSets and fills cb_X with the columns of the matching dataset.
' After that, each event handler writes user edits straight back to the object. The firstLoad flag
' stops handlers that test it from writing back while the initial values are being set, and
' CurrentObject must be assigned before the control loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Norvetix.DataClass
Partial Public Class prop_stat_count

    Inherits UserControl

    Private _CurrentObject As stat_count
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so a later Loaded event (the control being
    ''' re-added to the visual tree) does not rerun the setup.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Public Property CurrentObject As stat_count
        Get
            Return _CurrentObject
        End Get
        Set(value As stat_count)
            _CurrentObject = value

        End Set
    End Property
    Private Sub prop_stat_count_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()
            Dim lst As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst
            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_X.Text = CurrentObject.x
            ' Columns come from the parent's dataset first; if the object's own Data also names a
            ' dataset with columns, the next block replaces that list, so the object's own dataset
            ' wins. CurrentObject.parent must not be Nothing here.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching dataset whose Columns is Nothing ends the search and leaves
                        ' cb_X as it was.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst2 As New List(Of String)

                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst2.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        ' Clearing ItemsSource before assigning the new list makes the combo drop
                        ' the old items and bind the new ones.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst2
                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst2 As New List(Of String)

                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst2.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst2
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
            ' A show_legend value other than these three leaves the combo's selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box runs the plot through the main window's plot definition.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            With CType(My.Application.MainWindow, MainWindow)
                .myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Copies the chosen dataset name into txt_Data and reloads its columns into cb_X. The
    ''' selection is then reset to -1 so the combo acts as a picker and the same entry can be chosen
    ''' again; that reset re-enters this handler, but the SelectedIndex &gt; -1 test stops it.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then

            txt_Data.txt_T.Text = cb_Data.SelectedItem
            Dim lst2 As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                        Exit For
                    End If
                    For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        lst2.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = lst2
                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Choosing a column replaces the x text, or appends to it while right Shift is held: "a" then
    ''' "b" with right Shift gives "ab". txt_X_TextChanged then stores the text in CurrentObject.x.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_X.SelectedIndex > -1 Then


            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text &= cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If


            cb_X.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' These checkbox handlers do not test firstLoad, so setting IsChecked during load writes the
    ''' same value back to the object.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Maps index 0, 1 and 2 to "NA", "FALSE" and "TRUE"; an index of -1 leaves show_legend
    ''' unchanged.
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
End Class
