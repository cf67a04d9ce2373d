' Binds a text box to the Data member of the late-bound object in Obj and manages an optional
' filter on that object. Typing writes the text straight into Obj.Data, and pressing Enter asks
' the main window's plot definition to run the plot. The filter dialog gets the matching entry
' from the application's data set list. That entry is looked up by the parent's Data and then by
' Obj's own Data, and the dialog's result is stored in Obj.DataFilter. The filter icon, the
' clear-filter menu item and the tinted background are shown together when a filter exists and
' reset together when it is empty.
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media

Public Class c_txt_Data
    ''' <summary>
    ''' Late-bound target, so Data and DataFilter are resolved at run time. It is Nothing until
    ''' assigned, and only the text handler and Loaded check for that.
    ''' </summary>
    Public Obj
    ''' <summary>
    ''' Limits the indicator setup in Loaded to one run, since WPF can raise Loaded again for the
    ''' same control.
    ''' </summary>
    Private m_FirstLoad As Boolean = True

    Private Sub txt_T_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(Obj) Then
            Obj.Data = txt_T.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Writes the literal NULL, which reaches Obj.Data through the TextChanged handler.
        txt_T.Text = "NULL"
    End Sub

    Private Sub txt_T_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Obj is untyped, so reflection decides whether it supports filtering at all; without a
        ' DataFilter property no dialog opens.
        If IsNothing(Obj.GetType().GetProperty("DataFilter")) Then
            'Sorry this property has not been set
            Return
        End If

        Dim win As New win_DataFilter
        win.ObjPlot = Obj
        Try
            ' When Obj's text form lacks "plot", the parent's Data names the data set. Any
            ' exception while reaching parent is ignored, so the lookup on Obj.Data still runs.
            If Not (Obj.ToString.ToLower.Contains("plot")) Then
                If Not (Obj.parent.Data = "") Then

                    For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                        If My.Application.lst_DataSets(i).Name = Obj.parent.Data Then
                            ' A matching set with no Columns stops the search and leaves
                            ' win.ObjData unset.
                            If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                            win.ObjData = My.Application.lst_DataSets(i)
                            Exit For
                        End If
                    Next

                End If
            End If
        Catch ex As Exception
        End Try

        ' Runs after the parent lookup, so a match on Obj's own Data replaces the one found
        ' through the parent.
        If Not (Obj.Data = "") Then
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = Obj.Data Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                    win.ObjData = My.Application.lst_DataSets(i)
                    Exit For
                End If
            Next

        End If

        win.ShowDialog()

        If win.isApply Then
            Obj.DataFilter = win.GetFilter
            img_Filter.Visibility = Windows.Visibility.Visible
            mnu_ClearFilter.Visibility = Windows.Visibility.Visible
            txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFD6D6"))
        End If

        ' Checked after the apply step, so an empty filter resets the indicators whether it was
        ' just applied or was already empty when the dialog was cancelled.
        If Obj.DataFilter = "" Then
            img_Filter.Visibility = Windows.Visibility.Hidden
            mnu_ClearFilter.Visibility = Windows.Visibility.Hidden
            txt_T.Background = New SolidColorBrush(Colors.White)
        End If

    End Sub

    Private Sub c_txt_Data_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Objects with no DataFilter property get the filter menu disabled instead of indicators.
        If m_FirstLoad And Not IsNothing(Obj) Then

            If Not IsNothing(Obj.GetType().GetProperty("DataFilter")) Then
                If Not Obj.DataFilter = "" Then
                    mnu_Filter.IsEnabled = True
                    txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFD6D6"))
                    img_Filter.Visibility = Windows.Visibility.Visible
                    mnu_ClearFilter.Visibility = Windows.Visibility.Visible
                Else
                    img_Filter.Visibility = Windows.Visibility.Hidden
                    mnu_ClearFilter.Visibility = Windows.Visibility.Hidden
                End If
            Else
                mnu_Filter.IsEnabled = False
                mnu_ClearFilter.Visibility = Windows.Visibility.Hidden
            End If

            m_FirstLoad = False
        End If
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        ' On Yes, the filter is emptied and the same indicators as in the empty case of the filter
        ' dialog are reset.
        If MessageBox.Show("Can you really remove your filter?", "Remove filter", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            Obj.DataFilter = ""
            txt_T.Background = New SolidColorBrush(Colors.White)
            img_Filter.Visibility = Windows.Visibility.Hidden
            mnu_ClearFilter.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub img_Filter_MouseUp(sender As Object, e As MouseButtonEventArgs)
        ' Clicking the filter icon opens the same dialog as the menu item.
        MenuItem_Click_2(Nothing, Nothing)
    End Sub
End Class
