' Binds a theme_pander object to a property panel. The first Loaded event copies its fields into
' text boxes, check boxes and a combo box, and later edits flow back through one handler per
' control. The editors for fc, gc, gl, bc and pc each receive the object plus a Mode string, while
' the family editor gets only the object. The firstLoad flag blocks write-back while the controls
' are being filled, except for the axis box, whose handler writes unconditionally. Pressing Enter
' asks the main window's plot definition to run.
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class prop_theme_pander
    Public Property CurrentObject As DataClass.theme_pander
    Dim firstLoad As Boolean = True

    Private Sub prop_theme_pander_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then
            txt_base_family.Obj = CurrentObject
            txt_base_family.txt_T.Text = CurrentObject.base_family
            txt_base_size.Text = CurrentObject.base_size

            ' Each of these editors gets the same object and a Mode equal to the name of the
            ' property it shows, for example "fc" for CurrentObject.fc.
            txt_fc.Obj = CurrentObject
            txt_fc.Mode = "fc"
            txt_fc.txt_T.Text = CurrentObject.fc

            ' Setting IsChecked here can raise the Checked or Unchecked handlers, but they do
            ' nothing while firstLoad is still True.
            If CurrentObject.nomargin Then chb_nomargin.IsChecked = True Else chb_nomargin.IsChecked = False
            If CurrentObject.gM_ Then chb_gM_.IsChecked = True Else chb_gM_.IsChecked = False


            If CurrentObject.gm Then chb_gm.IsChecked = True Else chb_gm.IsChecked = False

            txt_gc.Obj = CurrentObject
            txt_gc.Mode = "gc"
            txt_gc.txt_T.Text = CurrentObject.gc

            txt_gl.Obj = CurrentObject
            txt_gl.mode = "gl"
            txt_gl.txt_T.Text = CurrentObject.gl

            If CurrentObject.boxes Then chb_boxes.IsChecked = True Else chb_boxes.IsChecked = False

            txt_bc.Obj = CurrentObject
            txt_bc.Mode = "bc"
            txt_bc.txt_T.Text = CurrentObject.bc

            txt_pc.Obj = CurrentObject
            txt_pc.Mode = "pc"
            txt_pc.txt_T.Text = CurrentObject.pc


            ' lp is stored with its quotes. The order left, top, right, bottom must match the
            ' combo items and the mapping in cb_lp_SelectionChanged. A value outside these four
            ' leaves the current selection unchanged.
            If CurrentObject.lp = """left""" Then
                cb_lp.SelectedIndex = 0
            ElseIf CurrentObject.lp = """top""" Then
                cb_lp.SelectedIndex = 1
            ElseIf CurrentObject.lp = """right""" Then
                cb_lp.SelectedIndex = 2
            ElseIf CurrentObject.lp = """bottom""" Then
                cb_lp.SelectedIndex = 3
            End If

            ' Setting Text here raises txt_axis_TextChanged, which has no firstLoad check and
            ' writes the same value straight back to axis.
            txt_axis.Text = CurrentObject.axis

            firstLoad = False
        End If
    End Sub

#Region "change property value"

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub

    Private Sub txt_base_size_TextChanged_1(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then CurrentObject.base_size = txt_base_size.Text
    End Sub

    ''' <summary>
    ''' Each Checked/Unchecked pair keeps one boolean in step with its box, and both handlers are
    ''' ignored until loading finishes.
    ''' </summary>
    Private Sub chb_nomargin_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.nomargin = True
    End Sub

    Private Sub chb_nomargin_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.nomargin = False
    End Sub

    Private Sub chb_gM__Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.gM_ = True
    End Sub

    Private Sub chb_gM__Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.gM_ = False
    End Sub

    Private Sub chb_gm_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.gm = True
    End Sub

    Private Sub chb_gm_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.gm = False
    End Sub

    Private Sub chb_boxes_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.boxes = True
    End Sub

    Private Sub chb_boxes_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then CurrentObject.boxes = False
    End Sub

    ''' <summary>
    ''' Maps the index back to the same quoted strings that Loaded reads. Index -1 (no selection)
    ''' leaves lp unchanged.
    ''' </summary>
    Private Sub cb_lp_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            If cb_lp.SelectedIndex = 0 Then
                CurrentObject.lp = """left"""
            ElseIf cb_lp.SelectedIndex = 1 Then
                CurrentObject.lp = """top"""
            ElseIf cb_lp.SelectedIndex = 2 Then
                CurrentObject.lp = """right"""
            ElseIf cb_lp.SelectedIndex = 3 Then
                CurrentObject.lp = """bottom"""
            End If

        End If
    End Sub


    Private Sub txt_axis_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.axis = txt_axis.Text
    End Sub

    ''' <summary>
    ''' Each menu item puts a fixed number from 1 to 4 into txt_axis. VB converts the Integer to
    ''' text, and the resulting TextChanged event stores it in axis.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_axis.Text = 1
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_axis.Text = 2
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_axis.Text = 3
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_axis.Text = 4
    End Sub


#End Region

End Class
