' A property panel that edits one geom_density object. CurrentObject must be assigned before the
' panel loads. On the first Loaded event the object's values are copied into the controls, and
' then FirstLoad is cleared. After that, the change handlers write each control's value back to
' the same object. The combo boxes turn positions into strings, so each forward mapping must keep
' the same order as its reverse mapping in the load routine.
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls

Public Class prop_geom_density
    Private _CurrentObject As DataClass.geom_density
    Public Property CurrentObject As DataClass.geom_density
        Set(value As DataClass.geom_density)
            _CurrentObject = value
        End Set
        Get
            Return _CurrentObject
        End Get
    End Property
    ''' <summary>
    ''' True until the first load has filled the controls. Guarded handlers check it so that the
    ''' values set during loading are not written straight back.
    ''' </summary>
    Dim FirstLoad As Boolean = True
    ''' <summary>
    ''' A stat change reported by the position control can affect the aesthetics, so the aesthetics
    ''' panel is redrawn.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub
    Private Sub prop_geom_density_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Runs only once, so the controls are filled from CurrentObject a single time. Any user
        ' edits made after that are not overwritten.
        If FirstLoad = True Then
            ' Both child controls get their references before their RefreshGUI calls, because a
            ' refresh draws from what it was handed.
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            Me.dataAES.m_geom = CurrentObject.aes
            Me.dataAES.RefreshGUI()
            txt_adjust.Text = CurrentObject.adjust
            If CurrentObject.trim = True Then
                chb_trim.IsChecked = True
            Else
                chb_trim.IsChecked = False
            End If

            ' If bw matches none of these five strings, the combo keeps its existing selection,
            ' and the model is left as it is.
            If CurrentObject.bw = "nrd0" Then
                cb_bw.SelectedIndex = 0
            ElseIf CurrentObject.bw = "nrd" Then
                cb_bw.SelectedIndex = 1
            ElseIf CurrentObject.bw = "ucv" Then
                cb_bw.SelectedIndex = 2
            ElseIf CurrentObject.bw = "bcv" Then
                cb_bw.SelectedIndex = 3
            ElseIf CurrentObject.bw = "SJ" Then
                cb_bw.SelectedIndex = 4
            End If

            ' The order here must match the index order in cb_kernel_SelectionChanged. For
            ' example, "cosine" maps to 5, and 5 maps back to "cosine".
            If CurrentObject.kernel = "gaussian" Then
                cb_kernel.SelectedIndex = 0
            ElseIf CurrentObject.kernel = "epanechnikov" Then
                cb_kernel.SelectedIndex = 1
            ElseIf CurrentObject.kernel = "rectangular" Then
                cb_kernel.SelectedIndex = 2
            ElseIf CurrentObject.kernel = "triangular" Then
                cb_kernel.SelectedIndex = 3
            ElseIf CurrentObject.kernel = "biweight" Then
                cb_kernel.SelectedIndex = 4
            ElseIf CurrentObject.kernel = "cosine" Then
                cb_kernel.SelectedIndex = 5
            ElseIf CurrentObject.kernel = "optcosine" Then
                cb_kernel.SelectedIndex = 6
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

            ' These indices map back in cb_ShowLegend_SelectionChanged as 0 to "NA", 1 to "FALSE"
            ' and 2 to "TRUE".
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' Cleared only after every control is set, so the guarded handlers ignore the changes
            ' made during loading.
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_adjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Skipped during loading, so setting the text from CurrentObject.adjust does not echo it
        ' back.
        If Not FirstLoad Then
            CurrentObject.adjust = txt_adjust.Text
        End If
    End Sub

    Private Sub cb_bw_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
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

    Private Sub chb_trim_Checked(sender As Object, e As RoutedEventArgs)
        ' Not guarded by FirstLoad. During loading it re-stores the value that was just read, so
        ' the model ends up unchanged.
        CurrentObject.trim = True
    End Sub

    Private Sub chb_trim_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.trim = False
    End Sub

    Private Sub cb_kernel_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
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

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        ' Enter runs the plot through the main window's plot definition, with the same effect as
        ' clicking its run button.
        If e.Key = Input.Key.Enter Then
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
        ' Not guarded by FirstLoad. A selection made during loading writes back the string that
        ' selection was derived from.
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    ''' <summary>
    ''' The inherit_aes flag follows the checkbox directly, in the same way as the trim and na_rm
    ''' handlers.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub
End Class
