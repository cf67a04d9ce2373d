' Lets the user edit the plot's layer list: pressing Delete removes every selected layer from
' CurrentPlot.Objects after a Yes answer, and the menu item appends a clone of the selected layer,
' each then calling RefreshPanel.
Imports System.Windows
Imports System.Windows.Threading

Imports Norvetix.DataClass
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class win_PairsPlot_Panel
    Inherits Window

#Region "Global declaration"

#End Region

#Region "lst_PlotObjects"

    Private Sub lst_PlotObjects_KeyDown(sender As Object, e As KeyEventArgs)
        Try
            If e.Key = Key.Delete Then
                ' A No answer leaves the layers unchanged and skips the refresh.
                If MessageBox.Show("Can you really remove selected layer?", "Remove Layer", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                    For Each sel In lst_PlotObjects.SelectedItems
                        CurrentPlot.Objects.Remove(sel)
                    Next
                    ' Runs once, after all removals, rather than once per removed layer.
                    RefreshPanel()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Button overrides"

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' With no selection, nothing is cloned, added or refreshed.
            If IsNothing(lst_PlotObjects.SelectedItem) = True Then Exit Sub

            Dim MyOldPlotObject As Object = lst_PlotObjects.SelectedItem
            Dim MyNewPlotObject As Object = New Object

            MyNewPlotObject = Functions.DeepClone(MyOldPlotObject)

            ' The clone goes at the end of the object list.
            CurrentPlot.Objects.Add(MyNewPlotObject)

            RefreshPanel()
        Catch ex As Exception
        End Try
    End Sub

#End Region


End Class
