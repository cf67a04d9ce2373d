' Code-behind for a WPF property panel that edits one stat_bkde object, whose kernel, bandwidth,
' gridsize and range_x settings are edited here. On the first Loaded event it copies the object's
' fields into the controls and fills the data-set and column pick lists from
' My.Application.lst_DataSets. After that, the event handlers write each control change straight
' back to CurrentObject. The firstLoad flag is shared by all handlers: the guarded ones ignore
' events raised while Loaded is still filling the controls.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Class prop_stat_bkde
    ''' <summary>
    ''' Must be assigned before the panel is loaded, because the Loaded handler dereferences it and
    ''' its parent without a null check.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_bkde
    ''' <summary>
    ''' Stays True until the Loaded handler has populated every control. This also makes a repeated
    ''' Loaded event do nothing.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_bkde_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' The child editors get the same object, so their edits land on CurrentObject too.
            Me.txt_StatPos.objs = CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.txt_stat_geom.m_geom = CurrentObject.m_geom
            Me.txt_stat_geom.obj = CurrentObject
            Me.txt_stat_geom.RefreshGUI()

            Dim nList As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                nList.Add(My.Application.lst_DataSets(i).Name)
            Next
            Me.cb_Data.ItemsSource = nList

            Me.txt_Data.txt_T.Text = CurrentObject.Data

            Me.txt_Data.Obj = CurrentObject

            Me.txt_X.Text = CurrentObject.x
            ' The column list is filled first from the parent's data set and then, if the object
            ' names its own data set, replaced by that one. For example, with parent "df1" and own
            ' "df2", cb_X lists the columns of df2; with an empty own Data it lists those of df1.
            If CurrentObject.parent.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A data set whose Columns is Nothing leaves cb_X with whatever it already
                        ' shows.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                        Dim nList3 As New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            nList3.Add(My.Application.lst_DataSets(i).Columns(k))
                        Next
                        ' Clearing ItemsSource before assigning the new list makes the combo drop
                        ' its old items.
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = nList3
                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                        Dim nList3 As New List(Of String)
                        For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            nList3.Add(My.Application.lst_DataSets(i).Columns(k))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = nList3
                        Exit For
                    End If
                Next
            End If

            'kernel
            If CurrentObject.kernel = """normal""" Then
                ' The kernel is stored with literal double quotes around the name, ready to be
                ' used as a quoted string. These index positions must match the order used in
                ' cb_kernel_SelectionChanged. An unrecognised value leaves the selection
                ' unchanged.
                Me.cb_kernel.SelectedIndex = 0
            ElseIf CurrentObject.kernel = """box""" Then
                Me.cb_kernel.SelectedIndex = 1
            ElseIf CurrentObject.kernel = """epanech""" Then
                Me.cb_kernel.SelectedIndex = 2
            ElseIf CurrentObject.kernel = """biweight""" Then
                Me.cb_kernel.SelectedIndex = 3
            ElseIf CurrentObject.kernel = """triweight""" Then
                Me.cb_kernel.SelectedIndex = 4
            End If

            'canonical
            If CurrentObject.canonical Then
                Me.chb_canonical.IsChecked = True
            Else
                Me.chb_canonical.IsChecked = False
            End If

            'truncate
            If CurrentObject.truncate Then
                Me.chb_truncate.IsChecked = True
            Else
                Me.chb_truncate.IsChecked = False
            End If

            'bandwidth
            Me.txt_bandwidth.Text = CurrentObject.bandwidth

            'gridsize
            Me.txt_gridsize.Text = CurrentObject.gridsize

            'range_x
            Me.txt_range_x.Text = CurrentObject.range_x

            'na.rm
            If CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            'inheritAes
            If CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If

            'show.legend
            If CurrentObject.show_legend = "NA" Then
                ' Unlike kernel, show_legend holds bare NA, FALSE or TRUE without quotes.
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            ' From here on the guarded handlers start writing control changes back to
            ' CurrentObject.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' This is the inverse of the kernel mapping in Loaded. An index of -1 or above 4 writes
    ''' nothing.
    ''' </summary>
    Private Sub cb_kernel_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If Me.cb_kernel.SelectedIndex = 0 Then
                CurrentObject.kernel = """normal"""
                Exit Sub
            ElseIf Me.cb_kernel.SelectedIndex = 1 Then
                CurrentObject.kernel = """box"""
                Exit Sub
            ElseIf Me.cb_kernel.SelectedIndex = 2 Then
                CurrentObject.kernel = """epanech"""
                Exit Sub
            ElseIf Me.cb_kernel.SelectedIndex = 3 Then
                CurrentObject.kernel = """biweight"""
                Exit Sub
            ElseIf Me.cb_kernel.SelectedIndex = 4 Then
                CurrentObject.kernel = """triweight"""
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Not guarded by firstLoad, so setting the text in Loaded writes the same value back. The text
    ''' is stored as typed, with no numeric check.
    ''' </summary>
    Private Sub txt_bandwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bandwidth = txt_bandwidth.Text
    End Sub

    ''' <summary>
    ''' Context-menu shortcut that fills in a default; the TextChanged handler then stores it on the
    ''' object.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_bandwidth.Text = "0.25"
    End Sub

    Private Sub txt_range_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.range_x = txt_range_x.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The default is an R vector literal, stored verbatim through txt_range_x_TextChanged.
        txt_range_x.Text = "c(2, 6)"
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box runs the plot through the main window's plot definition, the
    ''' same as clicking its run button.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mw As MainWindow = My.Application.MainWindow
            mw.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' cb_Data works as a picker rather than holding a selection. Choosing a name copies it into
    ''' the data textbox and reloads the cb_X column list.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_Data.SelectedIndex > -1 Then
            Me.txt_Data.txt_T.Text = cb_Data.SelectedItem
            Dim nList As New List(Of String)

            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For
                    For k As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        nList.Add(My.Application.lst_DataSets(i).Columns(k))
                    Next
                    Me.cb_X.ItemsSource = Nothing
                    Me.cb_X.ItemsSource = nList
                    ' Lets the geom editor redraw after the data set has changed.
                    Me.txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next
            ' Resetting to -1 allows the same data set to be picked again. The SelectionChanged
            ' event this raises is ignored by the index check above.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.x = txt_X.Text
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad Then Exit Sub
        If cb_X.SelectedIndex > -1 Then
            ' Holding right Shift appends the column instead of replacing the text. For example,
            ' "log(" followed by picking "y" gives "log(y"; txt_X_TextChanged then stores the
            ' result in CurrentObject.x.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text = txt_X.Text & cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            ' Reset so that picking the same column twice still raises SelectionChanged.
            cb_X.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Unguarded, so setting IsChecked in Loaded writes back the value just read.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Unguarded: selecting an index in Loaded writes back the same string. Index -1 leaves
    ''' show_legend unchanged.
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

    Private Sub chb_canonical_Checked(sender As Object, e As RoutedEventArgs)
        ' Guarded, so the IsChecked assignment in Loaded does not write back to the object.
        If firstLoad = False Then CurrentObject.canonical = True
    End Sub

    Private Sub chb_canonical_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.canonical = False
    End Sub

    Private Sub txt_gridsize_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.gridsize = txt_gridsize.Text
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Default grid size, which reaches CurrentObject.gridsize through
        ' txt_gridsize_TextChanged.
        txt_gridsize.Text = "410"
    End Sub

    Private Sub chb_truncate_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentObject.truncate = True
    End Sub

    Private Sub chb_truncate_Unchecked(sender As Object, e As RoutedEventArgs)
        ' The truncate handlers mirror the canonical ones: no write-back while firstLoad is True.
        If firstLoad = False Then CurrentObject.truncate = False
    End Sub
End Class
