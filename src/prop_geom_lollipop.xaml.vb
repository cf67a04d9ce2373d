' Binds a lollipop geometry object to its property panel. On the first Loaded event the panel
' copies the object's aesthetics, point colour and size, flags and legend setting into the
' controls. After that, each control's handler writes user edits straight back into the same
' object. CurrentObject must be assigned before the panel loads, because every handler
' dereferences it.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_geom_lollipop
    Private _CurrentObject As DataClass.geom_lollipop
    Public Property CurrentObject As DataClass.geom_lollipop
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.geom_lollipop)
            _CurrentObject = value
        End Set
    End Property


    ''' <summary>
    ''' Limits the fill of the controls to the first Loaded event, since Loaded can fire again when
    ''' the panel re-enters the visual tree. The horizontal handlers also read it to ignore changes
    ''' made during the fill.
    ''' </summary>
    Private FirstLoad As Boolean = True
    Private Sub prop_geom_lollipop_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad Then
            Me.dataAES.m_geom = CurrentObject.aes
            Me.dataAES.RefreshGUI()
            ' The colour control gets the "point.colour" mode key and the object itself, while its
            ' inner text box shows the current value.
            txt_point_colour.Mode = "point.colour"
            txt_point_colour.Obj = CurrentObject
            txt_point_colour.txt_T.Text = CurrentObject.point_colour
            txt_point_size.Text = CurrentObject.point_size

            If CurrentObject.horizontal = True Then
                chb_horizontal.IsChecked = True
            Else
                chb_horizontal.IsChecked = False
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

            ' A string other than these three leaves the combo box on its default selection.
            ' Setting SelectedIndex fires the selection handler, which writes the same string
            ' back.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim mainW As MainWindow
            ' The cast throws if the application's main window is not a MainWindow. The run
            ' handler is then called directly with no sender or arguments.
            mainW = CType(Application.Current.MainWindow, MainWindow)
            mainW.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub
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

    Private Sub txt_point_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.point_size = txt_point_size.Text
    End Sub

    Private Sub chb_horizontal_Checked(sender As Object, e As RoutedEventArgs)

        ' Setting IsChecked during the initial fill raises this handler, and returning early stops
        ' that fill from writing back into the object.
        If FirstLoad Then Exit Sub
        CurrentObject.horizontal = True
    End Sub

    Private Sub chb_horizontal_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Exit Sub
        CurrentObject.horizontal = False
    End Sub
End Class
