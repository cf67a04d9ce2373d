' A WPF property panel for a stat_unique object. On first load it copies the object's position,
' geometry, data set name, x and y expressions, flags and legend mode into the controls. After
' that, each control handler writes its change back into that same object. The data set and column
' combo boxes act only as pickers: they fill text boxes and then reset themselves to no selection.
' Column lists come from My.Application.lst_DataSets, matched by data set name.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Interaction logic for prop_Stat_unique.xaml
''' </summary>
Partial Public Class prop_stat_unique

    ' ==================================================================================
    ' Control parameter
    ' ==================================================================================

#Region "Control Parameter"
    Private _CurrentObject As DataClass.stat_unique
    ''' <summary>
    ''' Loaded reads this object and its parent without null checks, so it has to be assigned before
    ''' the panel is shown.
    ''' </summary>
    Property CurrentObject As DataClass.stat_unique
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.stat_unique)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Stays True until the first Loaded pass ends, so the data, x and y handlers skip the events
    ''' raised while the controls are filled. The checkbox and legend handlers ignore it and simply
    ''' write back the value just read.
    ''' </summary>
    Public firstLoad As Boolean = True
#End Region

    ''' <summary>
    ''' Loaded can fire again if the panel is re-shown; the firstLoad check limits initialisation to
    ''' the first time.
    ''' </summary>
    Private Sub prop_stat_unique_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Me.firstLoad Then
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.txt_stat_geom.m_geom = Me.CurrentObject.m_geom
            Me.txt_stat_geom.obj = Me.CurrentObject
            Me.txt_stat_geom.RefreshGUI()


            ' Names of all known data sets, offered as picks for the layer's data field.
            Dim lst_Data As New List(Of String)
            For i = 0 To My.Application.lst_DataSets.Count - 1
                lst_Data.Add(My.Application.lst_DataSets(i).Name)
            Next
            Me.cb_Data.ItemsSource = lst_Data
            ' An empty Data means the layer has no data set of its own, and the x and y lists then
            ' come from the parent.
            Me.txt_Data.txt_T.Text = Me.CurrentObject.Data
            Me.txt_Data.Obj = Me.CurrentObject


            Me.txt_X.Text = Me.CurrentObject.x
            Me.txt_y.Text = Me.CurrentObject.y


            ' The parent's data set feeds both the x and y column lists. The layer's own data set,
            ' handled below, replaces both lists.
            If CurrentObject.parent.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.parent.Data Then
                        ' A matching data set without columns ends the search and leaves the
                        ' column lists as they were.
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        Dim lst_Layers As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_Layers.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next

                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = lst_Layers

                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = lst_Layers
                        Exit For
                    End If
                Next
            End If

            ' Runs after the parent block so the layer's own data set wins. For example, parent
            ' "df1" has columns a and b and the layer has "df2" with column c, so the lists end up
            ' showing only c. If the name matches no data set, the parent's lists stay.
            If CurrentObject.Data <> "" Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentObject.Data Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        Dim lst_Layers As New List(Of String)
                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_Layers.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next

                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = lst_Layers

                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = lst_Layers
                        Exit For
                    End If
                Next
            End If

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


            ' Legend mode is stored as one of the strings "NA", "FALSE" or "TRUE", mapped to combo
            ' indexes 0, 1 and 2. Any other value leaves the combo unselected.
            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            Me.firstLoad = False
        End If
    End Sub


    ' ==================================================================================
    ' Data
    ' ==================================================================================

#Region "Data"

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter in the data text box runs the plot through the main window's plot
            ' definition.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_Data.SelectedIndex > -1 Then
                ' Picking a data set here refills both the x and y lists.
                Me.txt_Data.txt_T.Text = cb_Data.SelectedItem

                ' If no data set has the picked name, or it has no columns, the x and y lists keep
                ' their previous contents.
                Dim lst_Layers As New List(Of String)
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = cb_Data.SelectedItem Then
                        If IsNothing(My.Application.lst_DataSets(i).Columns) Then
                            Exit For
                        End If

                        For j = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                            lst_Layers.Add(My.Application.lst_DataSets(i).Columns(j))
                        Next


                        Me.cb_X.ItemsSource = Nothing
                        Me.cb_X.ItemsSource = lst_Layers

                        Me.cb_y.ItemsSource = Nothing
                        Me.cb_y.ItemsSource = lst_Layers

                        ' The geometry control is refreshed because its display can depend on the
                        ' newly chosen data.
                        Me.txt_stat_geom.RefreshGUI()

                        Exit For
                    End If
                Next

                ' Clearing the selection lets the same data set be picked again. The
                ' SelectionChanged event this raises has index -1 and is ignored by the check
                ' above.
                cb_Data.SelectedIndex = -1
            End If
        End If
    End Sub

#End Region

    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            ' The raw text is stored as typed, with no check against the column list.
            CurrentObject.x = Me.txt_X.Text
        End If
    End Sub

    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_X.SelectedIndex > -1 Then
                ' Holding Right Shift appends the picked column instead of replacing the text;
                ' "log(" plus a pick of "a" gives "log(a". Either way the Text change fires
                ' txt_X_TextChanged, which stores the result in CurrentObject.x.
                If Keyboard.IsKeyDown(Windows.Input.Key.RightShift) Then
                    txt_X.Text = Me.txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If
                cb_X.SelectedIndex = -1
            End If
        End If
    End Sub


    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = Me.txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Same picker behaviour as cb_X, feeding txt_y and so CurrentObject.y.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Windows.Input.Key.RightShift) Then
                    txt_y.Text = Me.txt_y.Text & cb_y.SelectedItem
                Else
                    txt_y.Text = cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires during loading too when IsChecked is set to True.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Inverse of the mapping used on load; index -1 leaves show_legend unchanged.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    ''' <summary>
    ''' Like na_rm, inherit_aes is written directly with no firstLoad check.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
