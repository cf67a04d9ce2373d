' Edits a voronoi-tile geometry object through a property panel. On the first Loaded event the
' panel copies the object's settings into its controls and hands the same object to the
' stat/position editor and its aes member to the aesthetics editor. After that, each control's
' change handler writes its value straight back to the object. The FirstLoad flag keeps the
' one-time fill from running again and stops the normalize handlers from reacting to the fill
' itself.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Partial Class prop_geom_voronoi_tile
    Private _CurrentObject As Object
    ''' <summary>
    ''' True until Loaded has filled the controls once; later Loaded events skip the fill so edits
    ''' already in the controls are not overwritten.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' Typed Object, so members such as bound or na_rm are resolved at run time; it must be
    ''' assigned before Loaded fires.
    ''' </summary>
    Public Property CurrentObject() As Object
        Set(ByVal value As Object)
            _CurrentObject = value
        End Set
        Get
            Return _CurrentObject
        End Get
    End Property

    ''' <summary>
    ''' Redraws the aesthetics editor whenever the stat/position editor reports a change, keeping
    ''' the two editors in step.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_voronoi_tile_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            Me.txt_StatPos.objs = CurrentObject
            Me.txt_StatPos.RefreshGUI()

            ' The aesthetics editor receives the object's aes member rather than the whole object.
            Me.dataAES.m_geom = CurrentObject.aes
            Me.dataAES.RefreshGUI()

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

            ' Maps the stored text to the combo order NA, FALSE, TRUE (index 0, 1, 2); any other
            ' value leaves the selection unchanged.
            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            ' Values are copied as text with no parsing, so bound can hold an expression such as
            ' the menu's sample vector.
            Me.txt_bound.Text = CurrentObject.bound
            Me.txt_eps.Text = CurrentObject.eps

            If CurrentObject.normalize = True Then
                Me.chb_normalize.IsChecked = True
            Else
                Me.chb_normalize.IsChecked = False
            End If

            Me.txt_expand.Text = CurrentObject.expand
            Me.txt_radius.Text = CurrentObject.radius

            ' Cleared only after every control has been set.
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_bound_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bound = Me.txt_bound.Text
    End Sub

    Private Sub txt_eps_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.eps = Me.txt_eps.Text
    End Sub

    Private Sub chb_normalize_Checked(sender As Object, e As RoutedEventArgs)
        ' Skipped during the first fill, so only later check changes reach normalize.
        If FirstLoad <> True Then
            CurrentObject.normalize = True
        End If
    End Sub

    Private Sub chb_normalize_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad <> True Then
            CurrentObject.normalize = False
        End If
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.expand = Me.txt_expand.Text
    End Sub

    Private Sub txt_radius_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.radius = Me.txt_radius.Text
    End Sub


    ''' <summary>
    ''' Not gated by FirstLoad, so the fill writes the same value back to na_rm.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Inverse of the mapping in Loaded: choosing index 1 stores "FALSE"; an index of -1 (no
    ''' selection) stores nothing.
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

    ''' <summary>
    ''' Enter here runs the plot through the main window's plot definition, passing Nothing for both
    ''' sender and event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Puts a sample four-value bound vector into the text box.
        Me.txt_bound.Text = "c(1, 5, 2, 4)"
    End Sub
End Class
