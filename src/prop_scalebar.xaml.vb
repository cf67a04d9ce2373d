' Property panel for a scalebar object. On its first Loaded event it copies CurrentObject's fields
' into the controls, and afterwards each control's change handler writes its value back into the
' same object. The firstLoad flag separates that initial fill from user edits: the checkbox and
' dataset-combo handlers ignore events while it is True, but the text handlers do not check it.
' Pressing Return in the data box runs the main window's plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation

Class prop_scalebar

    ''' <summary>
    ''' Must be set before the panel first loads, because the Loaded handler and every change
    ''' handler dereference it.
    ''' </summary>
    Public Property CurrentObject As DataClass.scalebar
    Dim firstLoad As Boolean = True

    Private Sub prop_scalebar_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' WPF can raise Loaded more than once for an element, and this flag keeps the fill to the
        ' first time.
        If firstLoad Then
            'Data Field----------------------------
            Dim lst As New List(Of String)
            ' The combo offers only dataset names, in the order of My.Application.lst_DataSets.
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst

            ' cb_Data_SelectionChanged ignores this preselection because firstLoad is still True.
            cb_Data.SelectedItem = CurrentObject.Data
            txt_Data.Obj = CurrentObject
            txt_Data.txt_T.Text = CurrentObject.Data


            ' Location values carry literal double quotes, so """topright""" is the string
            ' "topright" with its quotes. Any other value leaves the combo unselected, and these
            ' strings must match those written in cb_location_SelectionChanged_1.
            If CurrentObject.location = """topright""" Then
                cb_location.SelectedIndex = 0
            ElseIf CurrentObject.location = """topleft""" Then
                cb_location.SelectedIndex = 1
            ElseIf CurrentObject.location = """bottomright""" Then
                cb_location.SelectedIndex = 2
            ElseIf CurrentObject.location = """bottomleft""" Then
                cb_location.SelectedIndex = 3
            End If

            ' Their TextChanged handlers do not check firstLoad, so filling the boxes writes the
            ' displayed text straight back into CurrentObject.
            txt_dist.Text = CurrentObject.dist
            txt_height.Text = CurrentObject.height
            txt_st_dist.Text = CurrentObject.st_dist
            ' The Checked and Unchecked handlers fire here but skip writing while firstLoad is
            ' still True.
            If CurrentObject.st_bottom Then
                chb_st_bottom.IsChecked = True
            Else
                chb_st_bottom.IsChecked = False
            End If
            txt_st_size.Text = CurrentObject.st_size
            If CurrentObject.dd2km Then
                chb_dd2km.IsChecked = True
            Else
                chb_dd2km.IsChecked = False
            End If
            txt_model.Text = CurrentObject.model
            txt_x_min.Text = CurrentObject.x_min
            txt_x_max.Text = CurrentObject.x_max
            txt_y_min.Text = CurrentObject.y_min
            txt_y_max.Text = CurrentObject.y_max
            txt_anchor.Text = CurrentObject.anchor
            txt_facet_var.Text = CurrentObject.facet_var
            txt_facet_lev.Text = CurrentObject.facet_lev

            ' Cleared only after every control is filled, so all later events count as user edits.
            firstLoad = False
        End If

    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The chosen name is copied into the data text box and the combo is reset to -1. The reset
        ' raises this event again with index -1, which the test ignores, and it lets the same name
        ' be picked twice in a row.
        If Not firstLoad AndAlso cb_Data.SelectedIndex >= 0 Then
            txt_Data.txt_T.Text = CType(cb_Data.SelectedItem, String)
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            ' This cast throws if the application's main window is not a MainWindow.
            Dim mw As MainWindow = CType(My.Application.MainWindow, MainWindow)
            mw.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
#Region "Sundry Properties"
    Private Sub txt_x_min_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.x_min = txt_x_min.Text
    End Sub

    Private Sub txt_x_max_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.x_max = txt_x_max.Text
    End Sub

    Private Sub txt_y_min_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.y_min = txt_y_min.Text
    End Sub

    Private Sub txt_y_max_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.y_max = txt_y_max.Text
    End Sub

    Private Sub txt_dist_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.dist = txt_dist.Text
    End Sub

    Private Sub txt_height_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.height = txt_height.Text
    End Sub

    Private Sub txt_st_dist_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.st_dist = txt_st_dist.Text
    End Sub

    Private Sub chb_st_bottom_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.st_bottom = True
    End Sub

    Private Sub chb_st_bottom_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.st_bottom = False
    End Sub

    Private Sub txt_st_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.st_size = txt_st_size.Text
    End Sub

    Private Sub chb_dd2km_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.dd2km = True
    End Sub

    Private Sub chb_dd2km_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.dd2km = False
    End Sub

    Private Sub txt_model_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.model = txt_model.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Wraps the menu item's Tag in double quotes, so a Tag of abc gives "abc". Setting Text
        ' then fires txt_model_TextChanged, which stores it in CurrentObject.model.
        txt_model.Text = """" & sender.Tag & """"
    End Sub

    Private Sub txt_facet_var_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.facet_var = txt_facet_var.Text
    End Sub

    Private Sub txt_facet_lev_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.facet_lev = txt_facet_lev.Text
    End Sub

    Private Sub cb_location_SelectionChanged_1(sender As Object, e As SelectionChangedEventArgs)
        ' The index order mirrors the Loaded handler's mapping, and index -1 leaves location
        ' unchanged.
        If cb_location.SelectedIndex = 0 Then
            CurrentObject.location = """topright"""
        ElseIf cb_location.SelectedIndex = 1 Then
            CurrentObject.location = """topleft"""
        ElseIf cb_location.SelectedIndex = 2 Then
            CurrentObject.location = """bottomright"""
        ElseIf cb_location.SelectedIndex = 3 Then
            CurrentObject.location = """bottomleft"""
        End If
    End Sub

    Private Sub txt_anchor_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.anchor = txt_anchor.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' txt_anchor_TextChanged then stores this fixed expression in CurrentObject.anchor.
        txt_anchor.Text = "c(x = -46.4, y = -23.9)"
    End Sub
#End Region
End Class
