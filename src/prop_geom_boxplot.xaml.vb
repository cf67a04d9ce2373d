' Code-behind for a WPF property panel that edits a boxplot layer object held in CurrentObject.
' The Loaded handler fills the controls from that object once. It also hands the same object to
' the stat/position and outlier child controls, and points the aesthetics control at its aes.
' After that, each checkbox, text box and combo box handler writes the user's change straight back
' to the object. The shared FirstLoad flag stops the copy-in from repeating and keeps the
' text-changed handlers from writing back while the controls are being filled.
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_geom_boxplot
    Dim _CurrentObject As DataClass.geom_boxplot

    Public Property CurrentObject As DataClass.geom_boxplot
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_boxplot)
            _CurrentObject = value

        End Set
    End Property

    ''' <summary>
    ''' Whenever the stat/position control reports a change, the aesthetics panel is redrawn.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt_StatPos.StatChanged

        dataAES.RefreshGUI()

    End Sub

    ''' <summary>
    ''' Stays True until the first Loaded pass has copied the object into the controls. The
    ''' text-changed handlers read it to ignore their own initial population.
    ''' </summary>
    Private FirstLoad As Boolean = True
    ''' <summary>
    ''' CurrentObject must already be set when this runs, since the first pass reads its members
    ''' directly.
    ''' </summary>
    Private Sub prop_geom_boxplot_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' The outlier Mode strings are reassigned on every Loaded event, but the values are copied
        ' in only on the first one. This means a later reload keeps whatever the user has edited.
        txt_outlier_Colour.Mode = "outlier.colour"
        txt_outlier_fill.Mode = "outlier.fill"
        txt_outlier_shape.Mode = "outlier.shape"
        txt_outlier_size.Mode = "outlier.size"
        txt_outlier_stroke.Mode = "outlier.stroke"
        txt_outlier_alpha.Mode = "outlier.alpha"
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()


            txt_outlier_alpha.txt_T.Text = CurrentObject.outlier_alpha
            txt_outlier_Colour.txt_T.Text = CurrentObject.outlier_colour
            txt_outlier_fill.txt_T.Text = CurrentObject.outlier_fill
            txt_outlier_shape.txt_T.Text = CurrentObject.outlier_shape
            txt_outlier_size.txt_T.Text = CurrentObject.outlier_size
            txt_outlier_stroke.txt_T.Text = CurrentObject.outlier_stroke

            txt_outlier_Colour.Obj = CurrentObject
            txt_outlier_alpha.Obj = CurrentObject
            txt_outlier_fill.Obj = CurrentObject
            txt_outlier_shape.Obj = CurrentObject
            txt_outlier_size.Obj = CurrentObject
            txt_outlier_stroke.Obj = CurrentObject

            ' Setting IsChecked here raises the Checked or Unchecked handler, which writes the
            ' same value back to the object, so nothing changes.
            If CurrentObject.notch Then
                chb_notch.IsChecked = True
            Else
                chb_notch.IsChecked = False
            End If
            txt_notchwidth.Text = CurrentObject.notchwidth
            If CurrentObject.varwidth Then
                chb_varwidth.IsChecked = True
            Else
                chb_varwidth.IsChecked = False
            End If
            txt_coef.Text = CurrentObject.coef
            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If
            ' Maps the stored string to a combo index: "NA"→0, "FALSE"→1, "TRUE"→2. Any other
            ' string leaves the selection as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2

            End If

            ' Cleared only after every control is filled, so the notchwidth and coef text
            ' assignments above did not write back.
            FirstLoad = False
        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As System.Object, e As System.Windows.Input.KeyEventArgs)


        ' Pressing Enter reruns the plot through the main window's plot-definition run handler,
        ' with no sender or event arguments.
        If e.Key = Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)

        End If

    End Sub
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Inverse of the mapping used on load. For example, index 1 stores "FALSE", and any other
        ' index stores nothing.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
            Return
        End If
        If cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
            Return
        End If
        If cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
            Return
        End If

    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Resets the notch width text. After the first load, the TextChanged handler then copies
        ' "0.5" into the object.
        txt_notchwidth.Text = "0.5"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_coef.Text = "1.5"

    End Sub

    Private Sub chb_notch_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.notch = True
    End Sub

    Private Sub chb_notch_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.notch = False
    End Sub

    Private Sub txt_notchwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' During the first load, FirstLoad is still True, so the value just read from the object
        ' is not stored again as text.
        If Not FirstLoad Then
            CurrentObject.notchwidth = txt_notchwidth.Text
        End If

    End Sub

    Private Sub chb_varwidth_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.varwidth = True
    End Sub

    Private Sub chb_varwidth_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.varwidth = False

    End Sub

    Private Sub txt_coef_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Same guard as notchwidth. After loading, the raw text, such as "1.5" from the reset menu
        ' item, is assigned to coef.
        If Not FirstLoad Then
            CurrentObject.coef = txt_coef.Text
        End If

    End Sub
End Class
