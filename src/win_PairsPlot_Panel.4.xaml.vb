' Manages the plot-object list and blank-mode selector of a pairs-plot panel window. Copy, delete
' and reorder act on the items selected in lst_PlotObjects, while delete and reorder change
' CurrentPlot.Objects. After a delete or reorder, RefreshPanel is called so the list shows the
' collection again. The Mode string decides which parent field receives the combo-box choice. Four
' methods swallow all exceptions in empty Catch blocks, so a failure leaves the window unchanged
' and silent.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports FastColoredTextBoxNS
Imports Microsoft.VisualBasic.CompilerServices


Partial Public Class win_PairsPlot_Panel
    Inherits System.Windows.Window


    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)

        Try

            If Not IsNothing(lst_PlotObjects.SelectedItem) Then

                ' SelectedItem is typed Object, so RCode is resolved late-bound at run time and
                ' then trimmed.
                Dim selected_R As String = lst_PlotObjects.SelectedItem.RCode.ToString.Trim
                ' Drops a trailing " +" continuation so the copied code stands alone, e.g.
                ' "geom_point() +" becomes "geom_point()".
                If selected_R.EndsWith(" +") Then selected_R = selected_R.Substring(0, selected_R.Length - 2)
                Clipboard.SetText(selected_R)

            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub DeletePlotObjects()

        Try

            ' Nothing is removed unless the user answers Yes.
            If MessageBox.Show("Can you really remove selected plot objects?", "Remove plot object", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then

                For Each SelectedItem In lst_PlotObjects.SelectedItems

                    CurrentPlot.Objects.Remove(SelectedItem)

                Next

                ' The list is rebuilt once, after all removals, rather than once per item.
                RefreshPanel()

            End If

        Catch ex As Exception

        End Try

    End Sub


    Private Sub MovePlotObjectUp()

        Try

            ' exit if more then 1 plot object is selected
            If lst_PlotObjects.SelectedItems.Count = 1 Then

                ' The list position is looked up in CurrentPlot.Objects, so the list order must
                ' match the collection; a missing item gives -1, which fails the test below.
                Dim objIndex As Integer = CurrentPlot.Objects.IndexOf(lst_PlotObjects.SelectedItem)

                ' exit if already 1-st object
                If objIndex > 0 Then


                    ' This new Object is only a placeholder and is replaced on the next step.
                    Dim PlotObjSingle As Object = New Object

                    'save plot object
                    PlotObjSingle = lst_PlotObjects.SelectedItem

                    ' remove plot object
                    CurrentPlot.Objects.Remove(PlotObjSingle)

                    ' insert to upper position
                    CurrentPlot.Objects.Insert(objIndex - 1, PlotObjSingle)

                    ' Refresh runs before reselecting so the moved object is selected again and
                    ' can be moved repeatedly.
                    RefreshPanel()

                    ' reselect plot object
                    lst_PlotObjects.SelectedItem = PlotObjSingle

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub MovePlotObjectDown()

        Try

            ' exit if more then 1 plot object is selected
            If lst_PlotObjects.SelectedItems.Count = 1 Then

                ' With three objects, index 2 fails 2 < 2, so the last object stays put.
                Dim objIndex As Integer = CurrentPlot.Objects.IndexOf(lst_PlotObjects.SelectedItem)

                ' exit if already last object
                If objIndex < CurrentPlot.Objects.Count - 1 Then

                    Dim PlotObjSingle As Object = New Object

                    'save plot object
                    PlotObjSingle = lst_PlotObjects.SelectedItem

                    ' remove plot object
                    CurrentPlot.Objects.Remove(PlotObjSingle)

                    ' insert to below position
                    CurrentPlot.Objects.Insert(objIndex + 1, PlotObjSingle)

                    ' As when moving up, refresh comes before reselecting the object.
                    RefreshPanel()

                    ' reselect plot object
                    lst_PlotObjects.SelectedItem = PlotObjSingle

                End If

            End If

        Catch ex As Exception

        End Try


    End Sub

    ' The move and remove icons below lst_PlotObjects.
    Private Sub img_MovePlotObjectUp_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' The icon handlers share the same methods and ignore which mouse button was pressed.
        MovePlotObjectUp()
    End Sub
    Private Sub img_MovePlotObjectDown_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        MovePlotObjectDown()
    End Sub
    Private Sub img_DeletePlotObjects_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        DeletePlotObjects()
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)

        Close()

    End Sub

    Private Sub cb_IsBlank_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        ' Mode chooses which one of eleven ObjParent fields is set; any other Mode value sets
        ' none.
        If Mode = "Lower_Continuous" Then

            ' CStr converts the selected combo item to the string stored on the parent.
            ObjParent.m_IsLower_Continuous_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Lower_Combo" Then

            ObjParent.m_IsLower_Combo_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Lower_Discrete" Then

            ObjParent.m_IsLower_Discrete_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Lower_NA" Then

            ObjParent.m_IsLower_NA_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Upper_Continuous" Then

            ObjParent.m_IsUpper_Continuous_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Upper_Combo" Then

            ObjParent.m_IsUpper_Combo_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Upper_Discrete" Then

            ObjParent.m_IsUpper_Discrete_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Upper_NA" Then

            ObjParent.m_IsUpper_NA_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Diag_Continuous" Then

            ObjParent.m_IsDiag_Continuous_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Diag_Discrete" Then

            ObjParent.m_IsDiag_Discrete_Mode = CStr(cb_IsBlank.SelectedItem)

        ElseIf Mode = "Diag_NA" Then

            ObjParent.m_IsDiag_NA_Mode = CStr(cb_IsBlank.SelectedItem)

        End If


        ' The refresh runs for every Mode, including one that matched no branch.
        RefreshPanel()

    End Sub

End Class
