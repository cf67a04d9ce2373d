' Edits the settings of one tufte boxplot layer through a WPF panel. The Loaded handler copies the
' values of CurrentObject into the controls once. The remaining handlers write each user change
' straight back into that same object. CurrentObject is the shared state and must be assigned
' before the panel loads, because the first Loaded call reads its fields and aes directly. The
' FirstLoad flag limits the copy to the first Loaded event and keeps the median type handler from
' writing back while its combo is being filled. Pressing Enter in the data box asks the main
' window to run the plot.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Public Class prop_geom_tufteboxplot


    Property CurrentObject As DataClass.geom_tufteboxplot

    ''' <summary>
    ''' True until the first Loaded event has copied CurrentObject into the controls; later Loaded
    ''' events skip the copy, so edits made in the panel are not overwritten.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' A stat or position change makes the aesthetics editor redraw from its current state.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_tufteboxplot_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        txt_outlier_Colour.Mode = "outlier.colour"
        txt_outlier_shape.Mode = "outlier.shape"
        txt_outlier_size.Mode = "outlier.size"
        txt_outlier_stroke.Mode = "outlier.stroke"
        If FirstLoad = True Then

            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()

            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            txt_outlier_Colour.txt_T.Text = CurrentObject.outlier_colour
            txt_outlier_shape.txt_T.Text = CurrentObject.outlier_shape
            txt_outlier_size.txt_T.Text = CurrentObject.outlier_size
            txt_outlier_stroke.txt_T.Text = CurrentObject.outlier_stroke

            txt_outlier_Colour.Obj = CurrentObject
            txt_outlier_shape.Obj = CurrentObject
            txt_outlier_size.Obj = CurrentObject
            txt_outlier_stroke.Obj = CurrentObject

            txt_voffset.Text = CurrentObject.voffset
            txt_hoffset.Text = CurrentObject.hoffset
            
            ' The stored value includes literal double quotes, so only the seven-character string
            ' "point" with its quotes matches here; any other value leaves the combo's selection
            ' as it was.
            If CurrentObject.median_type = Chr(34) & "point" & Chr(34) Then
                cb_median_type.SelectedIndex = 0
            ElseIf CurrentObject.median_type = Chr(34) & "line" & Chr(34) Then
                cb_median_type.SelectedIndex = 1
            End If

            If CurrentObject.whisker_type = Chr(34) & "point" & Chr(34) Then
                cb_whisker_type.SelectedIndex = 0
            ElseIf CurrentObject.whisker_type = Chr(34) & "line" & Chr(34) Then
                cb_whisker_type.SelectedIndex = 1
            End If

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


            ' Indexes 0, 1 and 2 map to NA, FALSE and TRUE, the same order that
            ' cb_ShowLegend_SelectionChanged uses when writing back.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is filled, so the median type handler ignores the
            ' selections made above.
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_voffset_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The text is stored unchanged with no number check, so an empty box gives an empty
        ' offset.
        CurrentObject.voffset = txt_voffset.Text
    End Sub

    Private Sub txt_hoffset_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.hoffset = txt_hoffset.Text
    End Sub

    Private Sub cb_median_type_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If Me.cb_median_type.SelectedIndex = 0 Then
                CurrentObject.median_type = Chr(34) & "point" & Chr(34)
            ElseIf Me.cb_median_type.SelectedIndex = 1 Then
                CurrentObject.median_type = Chr(34) & "line" & Chr(34)
            End If

        End If
    End Sub

    Private Sub cb_whisker_type_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_whisker_type.SelectedIndex = 0 Then
            CurrentObject.whisker_type = Chr(34) & "point" & Chr(34)
        ElseIf Me.cb_whisker_type.SelectedIndex = 1 Then
            CurrentObject.whisker_type = Chr(34) & "line" & Chr(34)
        End If

    End Sub


    ''' <summary>
    ''' Enter runs the whole plot through the main window's plot definition, passing Nothing for
    ''' both the sender and the arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mainWnd As MainWindow = My.Application.MainWindow
            mainWnd.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub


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
End Class
