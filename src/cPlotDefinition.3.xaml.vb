' Lets the user reorder and remove the objects of the plot being edited through lst_PlotObjects
' and its icons, and shows the whole plot's properties when an image is released. Each edit
' changes CurrentPlot.Objects directly and then calls RefreshPanel to rebuild the list. The move
' routines then reselect the moved object. Any exception in these routines is caught and ignored.
Imports Microsoft.Win32
Imports Xceed.Wpf.AvalonDock.Layout
Imports unvell.ReoGrid
Imports System.Windows

Partial Public Class cPlotDefinition
    Inherits System.Windows.Controls.UserControl

    Private Sub DeletePlotObjects()
        Try
            ' Nothing is removed unless the user answers Yes.
            If MessageBox.Show("Can you really remove selected plot objects?", "Remove plot object", MessageBoxButton.YesNo, MessageBoxImage.Question) = Windows.MessageBoxResult.Yes Then
                For Each OBJ In lst_PlotObjects.SelectedItems
                    CurrentPlot.Objects.Remove(OBJ)
                Next
                RefreshPanel()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub MovePlotObjectUp()
        Try
            If lst_PlotObjects.SelectedItems.Count = 1 Then
                Dim ind As Integer = CurrentPlot.Objects.IndexOf(lst_PlotObjects.SelectedItem)
                ' With objects A, B, C and B selected, ind is 1, so B is reinserted at 0, giving
                ' B, A, C. The first item, at index 0, is left where it is.
                If ind > 0 Then
                    Dim OBJ As New Object
                    OBJ = lst_PlotObjects.SelectedItem
                    CurrentPlot.Objects.Remove(OBJ)
                    CurrentPlot.Objects.Insert(ind - 1, OBJ)
                    RefreshPanel()
                    ' Reselecting keeps the same object selected, so repeated clicks keep moving
                    ' it.
                    lst_PlotObjects.SelectedItem = OBJ
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub MovePlotObjectDown()
        Try
            If lst_PlotObjects.SelectedItems.Count = 1 Then
                Dim ind As Integer = CurrentPlot.Objects.IndexOf(lst_PlotObjects.SelectedItem)
                ' With A, B, C and B selected, ind is 1. Removing B leaves A, C, and inserting at
                ' 2 gives A, C, B. The last item is left where it is.
                If ind < CurrentPlot.Objects.Count - 1 Then
                    Dim OBJ As New Object
                    OBJ = lst_PlotObjects.SelectedItem
                    CurrentPlot.Objects.Remove(OBJ)
                    CurrentPlot.Objects.Insert(ind + 1, OBJ)
                    RefreshPanel()
                    lst_PlotObjects.SelectedItem = OBJ
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' The move and remove icons above lst_PlotObjects.
    Private Sub img_MovePlotObjectUp_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        MovePlotObjectUp()
    End Sub
    Private Sub img_MovePlotObjectDown_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        MovePlotObjectDown()
    End Sub
    Private Sub img_DeletePlotObjects_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        DeletePlotObjects()
    End Sub

    Private Sub Image_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            ' Clearing the selection goes with swapping the properties pane to the plot itself
            ' rather than one object.
            lst_PlotObjects.SelectedIndex = -1
            Dim prop As New prop_Plot()
            prop.CurrentPlot = CurrentPlot
            cProperties.Child = prop
        Catch ex As Exception

        End Try
    End Sub


End Class
