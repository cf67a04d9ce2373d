' Binds a property panel to a DataClass.geom_raster held in CurrentObject. The first Loaded event
' passes the object to txt_StatPos and its aes to dataAES. It then fills the hjust and vjust text
' boxes, the interpolate, na_rm and inherit_aes check boxes, and the legend combo box. Later edits
' in each control are written straight back to CurrentObject.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Partial Public Class prop_geom_raster


    ''' <summary>
    ''' Must be set before the control loads; the Loaded handler reads it without a null check.
    ''' </summary>
    Public Property CurrentObject As DataClass.geom_raster

    ''' <summary>
    ''' Prevents repopulation when WPF raises Loaded again. It also keeps the TextChanged handlers
    ''' from writing back the text assigned during load.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_raster_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()

            Me.dataAES.m_geom = Me.CurrentObject.aes
            Me.dataAES.RefreshGUI()

            ' The values are put into the boxes as they are, with no parsing or validation in this
            ' panel.
            Me.txt_hjust.Text = Me.CurrentObject.hjust
            Me.txt_vjust.Text = Me.CurrentObject.vjust
            ' Both branches are set, so the box always matches interpolate after load, whatever
            ' the markup's initial state.
            If Me.CurrentObject.interpolate = True Then
                Me.chb_interpolate.IsChecked = True
            Else
                Me.chb_interpolate.IsChecked = False
            End If
            If Me.CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            If Me.CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If


            ' "NA", "FALSE" and "TRUE" select positions 0, 1 and 2. An unrecognised string keeps
            ' the current selection.
            If Me.CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf Me.CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf Me.CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If
            FirstLoad = False
        End If
    End Sub


    ''' <summary>
    ''' Copies the raw text after load with no numeric check, so typing "0.5" stores "0.5" and a
    ''' half-typed value is stored too.
    ''' </summary>
    Private Sub txt_hjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.hjust = Me.txt_hjust.Text
        End If
    End Sub

    Private Sub txt_vjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.vjust = Me.txt_vjust.Text
        End If
    End Sub

    '****************************************************************************************************
    ' Délclanchement de la création du graphe lorsque l'utilisateur appui sur "Enter" dans une texbox.
    '****************************************************************************************************
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        ' Runs the plot from the main window, the same as the run button; this requires the main
        ' window to be a MainWindow, or CType throws.
        If e.Key = Key.Enter Then
            Dim myWin = CType(Application.Current.MainWindow, MainWindow)
            myWin.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' For example, choosing the third entry (index 2) stores "TRUE"; a selection of -1 changes
    ''' nothing.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            Me.CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            Me.CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
            Me.CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = False
    End Sub

    ''' <summary>
    ''' Unguarded: during load it writes back the interpolate value just read, so the value does not
    ''' change.
    ''' </summary>
    Private Sub chb_interpolate_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.interpolate = True
    End Sub

    Private Sub chb_interpolate_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.interpolate = False
    End Sub
End Class
