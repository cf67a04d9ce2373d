' A WPF property panel that edits a DataClass.stat_bkde2d object. On its first Loaded event it
' copies the object's fields into the controls and fills the dataset and column pickers from
' My.Application.lst_DataSets. After that, the change handlers write control values back into
' CurrentObject. CurrentObject must be assigned before the panel loads, because Loaded
' dereferences it without a check. The firstLoad flag gates only some handlers; the ungated ones
' also run while Loaded sets their controls and store the value just read.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Interaction logic for prop_stat_bkde2d.xaml
''' </summary>
Partial Public Class prop_stat_bkde2d
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Backing field with no change notification, so replacing the object after the first load does
    ''' not refresh the controls.
    ''' </summary>
    Private _CurrentObject As DataClass.stat_bkde2d
    Public Property CurrentObject As DataClass.stat_bkde2d
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.stat_bkde2d)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so the X, Y, truncate, contour and dataset
    ''' handlers ignore the events raised while controls are being filled.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_stat_bkde2d_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Loaded can fire again whenever the panel re-enters the visual tree; the flag keeps the
        ' fill from happening more than once.
        If firstLoad Then
            '***********load thông tin hiện tại**************************************
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' cb_Data only offers dataset names; its selection is reset after each pick, so it
            ' acts as a one-shot picker.
            Dim x As New List(Of String)

            For index = 0 To My.Application.lst_DataSets.Count - 1
                x.Add(My.Application.lst_DataSets(index).Name)
            Next
            cb_Data.ItemsSource = x

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            'lấy column của data layer gốc
            If CurrentObject.parent.Data <> "" Then
                For index = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(index).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(index).Columns) Then Exit For
                        Dim s1 As New List(Of String)
                        For i = 0 To My.Application.lst_DataSets(index).Columns.Count - 1
                            s1.Add(My.Application.lst_DataSets(index).Columns(i))
                        Next
                        ' X and Y share one list instance, so both pickers always show the same
                        ' columns.
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = s1

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = s1
                        Exit For
                    End If
                Next
            End If
            If CurrentObject.Data <> "" Then
                For index = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(index).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(index).Columns) Then Exit For
                        Dim s1 As New List(Of String)
                        For i = 0 To My.Application.lst_DataSets(index).Columns.Count - 1
                            s1.Add(My.Application.lst_DataSets(index).Columns(i))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = s1

                        cb_y.ItemsSource = Nothing
                        cb_y.ItemsSource = s1
                        Exit For
                    End If
                Next
            End If

            ' Each boolean field maps directly onto a checkbox state.
            If CurrentObject.contour Then
                cb_contour.IsChecked = True
            Else : cb_contour.IsChecked = False
            End If

            If CurrentObject.truncate Then
                chb_truncate.IsChecked = True
            Else : chb_truncate.IsChecked = False
            End If


            txt_bandwidth.Text = CurrentObject.bandwidth
            txt_gridsize.Text = CurrentObject.gridsize
            txt_range_x.Text = CurrentObject.range_x

            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else : chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else : chb_inheritAes.IsChecked = False
            End If

            ' show_legend is kept as one of the strings "NA", "FALSE" or "TRUE" at indices 0, 1
            ' and 2; any other value leaves the combobox selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared last, so the gated handlers start writing only after every control holds the
            ' loaded values.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Not gated by firstLoad, so it also fires when Loaded sets the text and writes back the same
    ''' string.
    ''' </summary>
    Private Sub txt_bandwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bandwidth = Me.txt_bandwidth.Text
    End Sub

    Private Sub txt_range_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.range_x = Me.txt_range_x.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The menu inserts a sample expression; txt_range_x_TextChanged then stores it in
        ' CurrentObject.
        Me.txt_range_x.Text = "list(c(2, 6), c(4, 6))"
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Pressing Return in the data box triggers the main window's plot run.
        If e.Key = Key.Return Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    'chọn item trong combobox input data
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Picking a dataset writes its name into txt_Data, reloads both column pickers and
        ' refreshes the geom control.
        If firstLoad = True Then Return
        If cb_Data.SelectedIndex > -1 Then
            txt_Data.txt_T.Text = cb_Data.SelectedItem

            Dim x As New List(Of String)
            For index = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(index).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(index).Columns) Then Exit For
                    For i = 0 To My.Application.lst_DataSets(index).Columns.Count - 1
                        x.Add(My.Application.lst_DataSets(index).Columns(i))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = x

                    cb_y.ItemsSource = Nothing
                    cb_y.ItemsSource = x

                    txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next

            ' Setting the index to -1 raises SelectionChanged again, and the > -1 test makes that
            ' second call do nothing. The reset also lets the same dataset be picked again.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Gated so the load-time Text assignment does not write y back.
        If firstLoad Then Return
        Me.CurrentObject.y = Me.txt_y.Text
    End Sub

    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = True Then Return
        If cb_y.SelectedIndex > -1 Then
            ' Holding Right Shift appends the column name to the existing text, so "a" then "b"
            ' gives "ab"; otherwise the name replaces the text. Either way, txt_y_TextChanged
            ' stores the result.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_y.Text = txt_y.Text & cb_y.SelectedItem
            Else
                txt_y.Text = cb_y.SelectedItem
            End If
            ' Resetting the index lets the same column be chosen again and makes the re-raised
            ' event a no-op.
            cb_y.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad Then Return
        ' Gated so the load-time Text assignment does not write x back.
        Me.CurrentObject.x = Me.txt_X.Text
    End Sub
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = True Then Return
        If cb_X.SelectedIndex > -1 Then
            ' Same append-or-replace rule as the Y picker, keyed on Right Shift.
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text = txt_X.Text & cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            cb_X.SelectedIndex = -1
        End If
    End Sub
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
            ' Not gated, so the checkbox state set during load is written straight back.
            CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
            CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Maps index 0, 1 and 2 to the strings read at load; index -1 changes nothing.
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
            Return
        End If
        If Me.cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
            Return
        End If
        If Me.cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
            Return
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
            ' Not gated by firstLoad, like the na_rm handlers.
            CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
            CurrentObject.inherit_aes = False
    End Sub


    Private Sub txt_gridsize_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Not gated, so it also fires when Loaded sets the text.
        CurrentObject.gridsize = Me.txt_gridsize.Text
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Inserts a sample grid size; the TextChanged handler stores it.
        Me.txt_gridsize.Text = "c(51, 51)"
    End Sub

    Private Sub chb_truncate_Checked(sender As Object, e As RoutedEventArgs)
        ' Gated so the check state set during load is not written back.
        If firstLoad = True Then Return
        CurrentObject.truncate = True
    End Sub

    Private Sub chb_truncate_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = True Then Return
        CurrentObject.truncate = False
    End Sub

    Private Sub cb_contour_Checked(sender As Object, e As RoutedEventArgs)
        ' Gated so the check state set during load is not written back.
        If firstLoad = True Then Return
        CurrentObject.contour = True
    End Sub

    Private Sub cb_contour_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = True Then Return
        CurrentObject.contour = False
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        ' Inserts a sample bandwidth; txt_bandwidth_TextChanged stores it in CurrentObject.
        Me.txt_bandwidth.Text = "c(0.25,0.25)"
    End Sub

End Class
