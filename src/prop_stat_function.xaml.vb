' A WPF property panel for a DataClass.stat_function object. On its first Loaded event it copies
' the object's fields into the controls and fills the combo boxes with dataset names and column
' names from My.Application.lst_DataSets. Afterwards each handler writes its control's value back
' into CurrentObject. The firstLoad flag keeps the text-box handlers from writing back while the
' controls are being filled. CurrentObject must be set before the panel loads. cb_Data and cb_X
' only pick values: each copies its choice into a text box and then clears its selection.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_stat_function
    Public Property CurrentObject As DataClass.stat_function
    ''' <summary>
    ''' True until the first Loaded run has filled the controls. The TextChanged handlers check it
    ''' so that filling the boxes does not echo values back. Because it then stays False, a later
    ''' Loaded event does not refill the controls.
    ''' </summary>
    Private firstLoad As Boolean = True

    Private Sub stat_function_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            ' The child panels get their object references before RefreshGUI, so the refresh can
            ' show this object's values.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            Dim lst As New List(Of String)
            ' cb_Data lists the name of every dataset. If there are no datasets, the combo box
            ' stays empty.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lst.Add(My.Application.lst_DataSets(i).Name)
            Next
            cb_Data.ItemsSource = lst

            txt_Data.txt_T.Text = CurrentObject.Data
            txt_Data.Obj = CurrentObject

            txt_X.Text = CurrentObject.x

            'Pokud je nastaveno Data z parenta, pak tyto sloupce nacti do listu, 
            If Not CurrentObject.parent.Data = "" Then
                ' Finds the first dataset whose name equals the parent's Data. If that dataset has
                ' no Columns, the loop stops and cb_X is left as it was.
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        'Pokud neni set sloupec
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                        Dim lstX As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstX.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstX
                        Exit For
                    End If
                Next
            End If

            'Pokud je nastaveny Data - dotaz na grafiku - pak nastav sloupce i sem
            If Not CurrentObject.Data = "" Then
                ' The same lookup for the object's own Data. It runs after the parent block, so
                ' when both datasets have columns, the own dataset wins. For example, with parent
                ' Data "a" and own Data "b", cb_X ends up listing the columns of "b".
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then

                        'Pokud neni nastavne data - dotaz na grafiku, sloupce, pak konec
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                        Dim lstX As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lstX.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        cb_X.ItemsSource = Nothing
                        cb_X.ItemsSource = lstX
                        Exit For
                    End If
                Next
            End If

            'TextBox s funkci
            txt_fun.Text = CurrentObject.fun

            '    TextBox s xlimit
            txt_xlim.Text = CurrentObject.xlim

            ' textbox s n
            txt_n.Text = CurrentObject.n

            ' textbox s args
            txt_args.Text = CurrentObject.args

            ' checkbox s na rm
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

            ' Maps "NA", "FALSE" and "TRUE" to indexes 0, 1 and 2. Any other value leaves the
            ' selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            Me.firstLoad = False
        End If
    End Sub

    Private Sub txt_fun_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.fun = txt_fun.Text
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter in the data box runs the plot through the main window's plot
            ' definition. The cast requires the application's main window to be a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The menu item's Tag holds the function text. Setting txt_fun raises txt_fun_TextChanged,
        ' which stores the text in CurrentObject once loading is done.
        txt_fun.Text = sender.Tag
    End Sub

    Private Sub txt_xlim_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.xlim = txt_xlim.Text
        End If
    End Sub


    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.n = txt_n.Text
        End If
    End Sub


    Private Sub txt_args_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.args = txt_args.Text
        End If
    End Sub


    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Copies the chosen dataset name into the data text box, refills cb_X with that dataset's
        ' columns and refreshes the geom panel. Setting SelectedIndex back to -1 at the end raises
        ' this handler again, but the index check stops that second call, and the same item can
        ' then be picked again.
        If firstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then
            txt_Data.txt_T.Text = cb_Data.SelectedItem
            Dim lst As New List(Of String)
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                        Exit For
                    End If

                    For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        lst.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next
                    cb_X.ItemsSource = Nothing
                    cb_X.ItemsSource = lst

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

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_X.SelectedIndex > -1 Then
            ' Holding Right Shift appends the column name instead of replacing the text. For
            ' example, txt_X "a+" followed by picking "b" gives "a+b".
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_X.Text = txt_X.Text & cb_X.SelectedItem
            Else
                txt_X.Text = cb_X.SelectedItem
            End If
            cb_X.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' The checkbox handlers have no firstLoad check, so setting IsChecked during Loaded writes the
    ''' value just read back into the object.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' The reverse of the mapping in Loaded. Index -1 leaves show_legend unchanged.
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

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Works like MenuItem_Click, but puts the Tag text into the xlim box, whose handler then
        ' stores it.
        txt_xlim.Text = sender.Tag
    End Sub
End Class
