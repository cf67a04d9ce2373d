' A WPF property panel that edits a stat_stars layer object held in CurrentObject. On its first
' Loaded event it passes CurrentObject to the child editors and fills the dataset combo from the
' application's dataset list. It also fills the X and Y column combos and copies the object's text
' fields, flags and legend setting into the controls. After that, the event handlers write each
' edit back into CurrentObject. The combos act as pickers: they fill a text box and then reset to
' no selection. The firstLoad flag keeps the text and combo handlers from writing back while the
' controls are being filled.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_stars
    ''' <summary>
    ''' Backing field for CurrentObject. It must be assigned before Loaded fires, because Loaded
    ''' reads it and its parent without a null check.
    ''' </summary>
    Private _CurrentObject As DataClass.stat_stars
    Property CurrentObject As DataClass.stat_stars
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.stat_stars)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True until the first Loaded pass finishes. While it is True, the text and combo
    ''' handlers ignore their events, so filling the controls never overwrites the object.
    ''' </summary>
    Public firstLoad As Boolean = True

    Private Sub prop_stat_stars_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


        ' WPF can raise Loaded again when the panel re-enters the visual tree. This flag stops the
        ' population from running more than once.
        If firstLoad Then

            Me.txt_StatPos.objs = CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.txt_stat_geom.m_geom = CurrentObject.m_geom
            Me.txt_stat_geom.obj = CurrentObject
            Me.txt_stat_geom.RefreshGUI()

            ' Dataset names are added in the same order as the application's list.
            Dim lst As New List(Of String)

            For i = 0 To My.Application.lst_DataSets.Count - 1

                lst.Add(My.Application.lst_DataSets(i).Name)

            Next

            cb_Data.ItemsSource = lst

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            ' These assignments raise TextChanged, but firstLoad is still True, so x and y are not
            ' reassigned.
            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            ' The parent's dataset fills both column lists. The layer's own dataset, handled next,
            ' then replaces both lists with its own columns.
            If Not CurrentObject.parent.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        Dim lst_ As New List(Of String)

                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1

                            lst_.Add(My.Application.lst_DataSets(i).Columns(j))

                        Next


                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_
                        Exit For
                    End If
                Next
            End If
            If Not CurrentObject.Data = "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        ' A matching dataset with no Columns ends the search and leaves the combos
                        ' as they are. For example, if the parent's dataset has columns and this
                        ' layer's dataset has none, the combos keep the parent's columns.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        Dim lst_ As New List(Of String)

                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1

                            lst_.Add(My.Application.lst_DataSets(i).Columns(j))

                        Next

                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst_
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst_

                        Exit For
                    End If
                Next
            End If

            ' The Checked and Unchecked handlers are not gated by firstLoad. Here they only write
            ' back the value that was just read.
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

            ' Any other value leaves the legend combo at its current selection.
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
    ''' Pressing Enter in the data box runs the main window's plot action.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Picking a dataset copies its name into the data box and loads that dataset's columns into
    ''' both column combos.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If Me.cb_Data.SelectedIndex > -1 Then

                txt_Data.txt_T.Text = CType(Me.cb_Data.SelectedItem, String)

                Dim lst As New List(Of String)

                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = Me.cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1

                            lst.Add(My.Application.lst_DataSets(i).Columns(j))

                        Next

                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lst
                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = lst

                        txt_stat_geom.RefreshGUI()

                        Exit For
                    End If
                Next
                ' The reset lets the same dataset be picked again. It raises this event once more,
                ' but an index of -1 is skipped.
                cb_Data.SelectedIndex = -1

            End If
        End If
    End Sub


    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Picking a column writes it into txt_X, and txt_X_TextChanged then stores it in
    ''' CurrentObject.x. If Right Shift is held, the column is appended instead of replacing the
    ''' text. For example, "log(" plus "mpg" gives "log(mpg".
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                ' Clearing the selection lets the same column be picked again. The event this
                ' raises is skipped by the index check.
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Works like cb_X_SelectionChanged, but for txt_y and CurrentObject.y.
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

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Maps index 0, 1 and 2 to "NA", "FALSE" and "TRUE", the reverse of the mapping in Loaded.
    ''' This handler is not gated by firstLoad.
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
