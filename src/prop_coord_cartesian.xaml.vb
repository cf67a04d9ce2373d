' Edits the x and y limits and the expand flag of a plot coordinate object through two text boxes
' and a check box. The first Loaded event copies the object's values into the controls. The
' firstLoad flag stops the change handlers from writing back until that copy is done, and every
' later edit then goes straight to CurrentObject. Enter reruns the plot, and menu items fill in a
' preset range.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_coord_cartesian
    ''' <summary>
    ''' Declared without a type, so xlim, ylim and expand are looked up at run time on whatever
    ''' object is assigned before the control loads.
    ''' </summary>
    Public CurrentObject
    Dim firstLoad As Boolean = True
    Private Sub prop_coord_cartesian_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_xlim.Text = CurrentObject.xlim
            txt_ylim.Text = CurrentObject.ylim
            If CurrentObject.expand = True Then
                cb_expand.IsChecked = True
            Else
                cb_expand.IsChecked = False
            End If
            firstLoad = False
        End If
    End Sub
    Private Sub txt_xlim_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.xlim = txt_xlim.Text
        End If
    End Sub
    Private Sub txt_ylim_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.ylim = txt_ylim.Text
        End If
    End Sub
    Private Sub cb_expand_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.expand = True
        End If
    End Sub

    Private Sub cb_expand_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentObject.expand = False
        End If
    End Sub
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            Dim main As MainWindow = My.Application.MainWindow
            ' Starts the plot by calling the run button's handler directly, with no sender or
            ' event arguments.
            main.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' After loading, this preset reaches CurrentObject only through the text-changed handler.
        txt_xlim.Text = "1,100"
    End Sub
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_ylim.Text = "1,100"
    End Sub
End Class
