' Edits a facet_zoom object through a WPF panel. On the first Loaded event, the object's fields
' are copied into text boxes and check boxes. After that, each control's handler writes edits back
' to CurrentObject. Menu handlers fill the limit boxes with R vector templates, or open a filter
' dialog whose result goes into a chosen text box. CurrentObject must be assigned before the panel
' loads, because every handler dereferences it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class prop_facet_zoom
    Public CurrentObject As DataClass.facet_zoom
    ''' <summary>
    ''' Stays True until the initial copy finishes, so a later Loaded event does not overwrite edits
    ''' and the check box handlers ignore the initial population.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_facet_zoom_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            txt_x.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            txt_xy.Text = CurrentObject.xy
            txt_zoom_data.Text = CurrentObject.zoom_data

            txt_xlim.Text = CurrentObject.xlim
            txt_ylim.Text = CurrentObject.ylim

            ' Setting IsChecked raises Checked or Unchecked, but firstLoad is still True here, so
            ' those handlers leave CurrentObject untouched.
            If CurrentObject.split = True Then
                cb_split.IsChecked = True
            Else
                cb_split.IsChecked = False
            End If
            If CurrentObject.horizontal = True Then
                cb_horizontal.IsChecked = True
            Else
                cb_horizontal.IsChecked = False
            End If
            txt_zoom_size.Text = CurrentObject.zoom_size
            If CurrentObject.show_area = True Then
                cb_show_area.IsChecked = True
            Else
                cb_show_area.IsChecked = False
            End If
            If CurrentObject.shrink = True Then
                cb_shrink.IsChecked = True
            Else
                cb_shrink.IsChecked = False
            End If


            ' Cleared only after every control is filled; from here on, check box toggles are
            ' written back to CurrentObject.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Return Then
            ' Pressing Return reruns the plot through the main window's run button handler with no
            ' sender or arguments. The cast throws if the application's main window is not a
            ' MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' The text handlers have no firstLoad guard, so any Text assignment, including the ones in the
    ''' Loaded handler and the menus, copies the box's text back into CurrentObject.
    ''' </summary>
    Private Sub txt_x_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.x = txt_x.Text
    End Sub

    Private Sub txt_y_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.y = txt_y.Text
    End Sub

    Private Sub txt_xy_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.xy = txt_xy.Text
    End Sub

    Private Sub txt_zoom_data_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.zoom_data = txt_zoom_data.Text
    End Sub

    Private Sub txt_xlim_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.xlim = txt_xlim.Text
    End Sub

    Private Sub txt_ylim_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentObject.ylim = txt_ylim.Text
    End Sub

    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Tag is read late-bound. A tag that matches none of the four cases leaves the x limit box
        ' unchanged.
        Select Case sender.Tag
            Case "Numerical"
                txt_xlim.Text = "c(10,100)"
            Case "Categorical"
                txt_xlim.Text = "c(""A"",""B"",""C"")"
            Case "Date"
                txt_xlim.Text = "c(as.Date(c(""2011-01-31"",""2016-05-31""), format=""%Y-%m-%d""))"
            Case "Date Time"
                txt_xlim.Text = "c(as.Date(c(""2011-01-31 12:20:45"",""2016-05-31 18:20:45""), format=""%Y-%m-%d %H:%M:%S""))"
        End Select
    End Sub

    Private Sub MenuItem_Click_1(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Mirrors the x limit menu but fills the y limit box with the same four templates.
        Select Case sender.Tag
            Case "Numerical"
                txt_ylim.Text = "c(10,100)"
            Case "Categorical"
                txt_ylim.Text = "c(""A"",""B"",""C"")"
            Case "Date"
                txt_ylim.Text = "c(as.Date(c(""2011-01-31"",""2016-05-31""), format=""%Y-%m-%d""))"
            Case "Date Time"
                txt_ylim.Text = "c(as.Date(c(""2011-01-31 12:20:45"",""2016-05-31 18:20:45""), format=""%Y-%m-%d %H:%M:%S""))"
        End Select
    End Sub

    Private Sub txt_zoom_size_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        CurrentObject.zoom_size = txt_zoom_size.Text
    End Sub

    Private Sub cb_split_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Each Checked/Unchecked pair sets the flag to match the box, but only after the initial
        ' load.
        If firstLoad = False Then CurrentObject.split = True
    End Sub

    Private Sub cb_split_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.split = False
    End Sub

    Private Sub cb_show_area_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.show_area = True
    End Sub

    Private Sub cb_show_area_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.show_area = False
    End Sub

    Private Sub cb_shrink_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.shrink = True
    End Sub

    Private Sub cb_shrink_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.shrink = False
    End Sub

    Private Sub cb_horizontal_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.horizontal = True
    End Sub

    Private Sub cb_horizontal_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.horizontal = False
    End Sub

    Private Sub MenuItem_Click_2(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim win As New win_DataFilter
        ' The filter dialog works on the parent plot, and is given a data set only when one can be
        ' found for it.
        win.ObjPlot = CurrentObject.parent
        Try
            ' An empty Data name skips the lookup, so the dialog opens without ObjData.
            If win.ObjPlot.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    ' The first data set whose Name equals the parent's Data is used. If that set
                    ' has no Columns, the loop stops without assigning ObjData.
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                        win.ObjData = My.Application.lst_DataSets(i)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        ' ShowDialog blocks until the dialog closes, so isApply and GetFilter are read only after
        ' the user finishes.
        win.ShowDialog()

        Dim textFilter As String = ""
        If win.isApply Then
            textFilter = win.GetFilter()
        End If
        ' Nothing changes unless the user applied a non-empty filter.
        If textFilter <> "" Then
            ' The menu item's Tag names the text box that receives the filter. An unmatched tag
            ' discards the filter.
            Select Case sender.Tag
                Case "txt_x"
                    txt_x.Text = textFilter
                Case "txt_y"
                    txt_y.Text = textFilter
                Case "txt_xy"
                    txt_xy.Text = textFilter
                Case "txt_zoom_data"
                    txt_zoom_data.Text = textFilter
            End Select
        End If
    End Sub

End Class
