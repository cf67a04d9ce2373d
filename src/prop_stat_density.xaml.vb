''' <summary>
''' Interaction logic for prop_stat_density.xaml
''' </summary>
Partial Public Class prop_stat_density

    ''' <summary>
    ''' Loaded reads this object and its parent without checking for Nothing, so it must be set
    ''' before the control is first loaded.
    ''' </summary>
    Public Property CurrentObject As DataClass.stat_density

    ''' <summary>
    ''' Stays True until Loaded has filled every control, so the text and combo handlers that check
    ''' it do not write the initial values back into CurrentObject. Because Loaded only runs its
    ''' body while this is True, a later Loaded event does not refill the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_stat_density_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then

            ' The child editors get the same object, and each then redraws itself from it.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            ' m_geom and obj are both assigned before RefreshGUI, so the geom editor redraws from
            ' the new state.
            txt_stat_geom.m_geom = CurrentObject.m_geom
            txt_stat_geom.obj = CurrentObject
            txt_stat_geom.RefreshGUI()

            ' cb_Data lists every dataset name in the order of lst_DataSets. The chosen item is
            ' then copied into txt_Data by cb_Data_SelectionChanged.
            Dim lst_DataFrame As New List(Of String)
            For i = 0 To (My.Application.lst_DataSets.Count - 1)
                lst_DataFrame.Add(My.Application.lst_DataSets(i).Name)
            Next
            Me.cb_Data.ItemsSource = lst_DataFrame
            Me.txt_Data.txt_T.Text = CurrentObject.Data
            Me.txt_Data.Obj = CurrentObject

            Me.txt_X.Text = CurrentObject.x

            'nacitanie stlpcov
            If CurrentObject.parent.Data <> "" Then
                ' The parent's dataset columns are loaded first, and the block at the next If then
                ' replaces them with this object's own dataset columns when that dataset is found.
                ' For example, if the parent Data is "df1" and the own Data is "", cb_X lists the
                ' columns of df1. A dataset whose Columns is Nothing leaves cb_X as it was.
                For i = 0 To (My.Application.lst_DataSets.Count - 1)
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_HlavickaY As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_HlavickaY.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        ' ItemsSource is cleared first, so the combo drops its old items before
                        ' the new list is bound.
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = lst_HlavickaY
                        Exit For
                    End If
                Next
            End If

            If CurrentObject.Data <> "" Then
                For i = 0 To (My.Application.lst_DataSets.Count - 1)
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If
                        Dim lst_HlavickaY As New List(Of String)
                        For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_HlavickaY.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next
                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = lst_HlavickaY
                        Exit For
                    End If
                Next
            End If

            Me.txt_adjust.Text = CurrentObject.adjust

            If CurrentObject.trim = True Then
                Me.chb_trim.IsChecked = True
            Else
                Me.chb_trim.IsChecked = False
            End If

            'bw - bandwidth("nrd0", "nrd", "ucv", "bcv", "SJ")
            If CurrentObject.bw = "nrd0" Then
                ' The order of strings here must stay in step with cb_bw_SelectionChanged. A value
                ' not in the list leaves the combo's selection as it is.
                Me.cb_bw.SelectedIndex = 0
            ElseIf CurrentObject.bw = "nrd" Then
                Me.cb_bw.SelectedIndex = 1
            ElseIf CurrentObject.bw = "ucv" Then
                Me.cb_bw.SelectedIndex = 2
            ElseIf CurrentObject.bw = "bcv" Then
                Me.cb_bw.SelectedIndex = 3
            ElseIf CurrentObject.bw = "SJ" Then
                Me.cb_bw.SelectedIndex = 4
            End If

            'kernel
            If CurrentObject.kernel = "gaussian" Then
                ' Indices 0 to 6 must match cb_kernel_SelectionChanged exactly. An unknown kernel
                ' string leaves the selection as it is.
                Me.cb_kernel.SelectedIndex = 0
            ElseIf CurrentObject.kernel = "epanechnikov" Then
                Me.cb_kernel.SelectedIndex = 1
            ElseIf CurrentObject.kernel = "rectangular" Then
                Me.cb_kernel.SelectedIndex = 2
            ElseIf CurrentObject.kernel = "triangular" Then
                Me.cb_kernel.SelectedIndex = 3
            ElseIf CurrentObject.kernel = "biweight" Then
                Me.cb_kernel.SelectedIndex = 4
            ElseIf CurrentObject.kernel = "cosine" Then
                Me.cb_kernel.SelectedIndex = 5
            ElseIf CurrentObject.kernel = "optcosine" Then
                Me.cb_kernel.SelectedIndex = 6
            End If

            Me.txt_n.Text = CurrentObject.n

            If CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If

            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            ' The flag is cleared only after all controls are set. Setting the fields above fires
            ' the gated handlers, and they ignore those changes.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' The raw text is stored on every keystroke with no parsing, so partial or non-numeric input
    ''' reaches the object as typed.
    ''' </summary>
    Private Sub txt_adjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.adjust = Me.txt_adjust.Text
        End If
    End Sub

    ''' <summary>
    ''' A SelectedIndex of -1, or any index outside 0 to 4, leaves bw unchanged.
    ''' </summary>
    Private Sub cb_bw_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_bw.SelectedIndex = 0 Then
                CurrentObject.bw = "nrd0"
            ElseIf cb_bw.SelectedIndex = 1 Then
                CurrentObject.bw = "nrd"
            ElseIf cb_bw.SelectedIndex = 2 Then
                CurrentObject.bw = "ucv"
            ElseIf cb_bw.SelectedIndex = 3 Then
                CurrentObject.bw = "bcv"
            ElseIf cb_bw.SelectedIndex = 4 Then
                CurrentObject.bw = "SJ"
            End If
        End If
    End Sub

    Private Sub cb_kernel_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_kernel.SelectedIndex = 0 Then
                CurrentObject.kernel = "gaussian"
            ElseIf cb_kernel.SelectedIndex = 1 Then
                CurrentObject.kernel = "epanechnikov"
            ElseIf cb_kernel.SelectedIndex = 2 Then
                CurrentObject.kernel = "rectangular"
            ElseIf cb_kernel.SelectedIndex = 3 Then
                CurrentObject.kernel = "triangular"
            ElseIf cb_kernel.SelectedIndex = 4 Then
                CurrentObject.kernel = "biweight"
            ElseIf cb_kernel.SelectedIndex = 5 Then
                CurrentObject.kernel = "cosine"
            ElseIf cb_kernel.SelectedIndex = 6 Then
                CurrentObject.kernel = "optcosine"
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler is not gated by firstLoad. When Loaded sets IsChecked to True it fires here and
    ''' writes back the value just read.
    ''' </summary>
    Private Sub chb_trim_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.trim = True
    End Sub

    Private Sub chb_trim_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.trim = False
    End Sub

    ''' <summary>
    ''' Enter in the data box starts a plot run through the main window's plot definition. This
    ''' needs Application.MainWindow to be a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Picking a dataset copies its name into txt_Data and rebuilds the cb_X column list from that
    ''' dataset. The selection is then reset to -1 so the same name can be picked again. The reset
    ''' fires this handler again, but the SelectedIndex &gt; -1 check stops it.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then
            Me.txt_Data.txt_T.Text = cb_Data.SelectedItem

            Dim lst_HlavickaY As New List(Of String)
            Dim i As Integer

            'data
            For i = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                        Exit For
                    End If
                    For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        lst_HlavickaY.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next
                    Me.cb_X.ItemsSource = Nothing
                    Me.cb_X.ItemsSource = lst_HlavickaY

                    ' The geom editor is refreshed only when the chosen dataset is found and has
                    ' columns.
                    Me.txt_stat_geom.RefreshGUI()
                    Exit For
                End If
            Next

            cb_Data.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' This also runs when cb_X_SelectionChanged writes into txt_X, so picking a column updates
    ''' CurrentObject.x through this handler.
    ''' </summary>
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.x = Me.txt_X.Text
        End If
    End Sub

    ''' <summary>
    ''' Holding Right Shift appends the column instead of replacing the text. For example, with "a"
    ''' in txt_X, picking "b" gives "ab"; without Shift it gives "b". The reset to -1 lets the same
    ''' column be picked twice in a row.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False AndAlso cb_X.SelectedIndex > -1 Then
            If Input.Keyboard.IsKeyDown(Input.Key.RightShift) Then
                Me.txt_X.Text = Me.txt_X.Text & (cb_X.SelectedItem)
            Else
                Me.txt_X.Text = cb_X.SelectedItem
            End If
            cb_X.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' This handler is not gated either, so Loaded's assignment to chb_na_rm also passes through
    ''' here.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' This handler has no firstLoad check, so Loaded's assignment of SelectedIndex writes the same
    ''' string straight back. The indices 0, 1 and 2 must match the order used in Loaded.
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

    ''' <summary>
    ''' Like the other checkbox handlers, this one fires during Loaded and stores the value just
    ''' read.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' n is stored as the typed text, so an empty or non-numeric entry is kept as it is.
    ''' </summary>
    Private Sub txt_n_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.n = Me.txt_n.Text
        End If
    End Sub
End Class
