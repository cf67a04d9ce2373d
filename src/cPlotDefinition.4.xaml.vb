' Event handlers for a panel that turns the currently loaded object into R code or on-screen
' output, and that edits its plot layers or data-processing steps. The handlers share the panel's
' Current* fields and currentDataSet. Most of them pick the first non-null field, in a fixed order
' that differs from handler to handler, so when several are set only the first one counts. Output
' either goes to R as code through StreamInput or into Functions.ActivePlot, a cPlotDocument tab
' that is created when none exists. After changing CurrentPlot.Objects or currentDataSet.Objects,
' the handlers call RefreshPanel so the lists show the new contents, and most wrap their work in
' Try blocks that discard any exception without a message.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Xceed.Wpf.AvalonDock.Layout

Partial Public Class cPlotDefinition
    Inherits UserControl


    ''' <summary>
    ''' A set currentDataSet takes priority, and then its code is only streamed. Otherwise an
    ''' interactive plot is sent to R as a plotly call built from its options, and any other object
    ''' is assigned to ActivePlot and drawn there. The handler re-queues itself, so one click can
    ''' run it twice.
    ''' </summary>
    Sub btn_RunPlot_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try

            If IsNothing(currentDataSet) Then
                ' A table whose DataFinal is empty has no data to draw, so the run stops here with
                ' a message. This check is reached only when no dataset is loaded.
                If Not IsNothing(CurrentTable) AndAlso CurrentTable.DataFinal = "" Then
                    MessageBox.Show("Set dataset for table rendering.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                Else
                    ' This is True only when CurrentPlot exists and is flagged interactive;
                    ' tables, images, text and the other objects always count as non-interactive.
                    Dim isPlotInteractive As Boolean = False
                    If Not IsNothing(CurrentPlot) Then
                        isPlotInteractive = True
                        If CurrentPlot.IsInteractive = False Then
                            isPlotInteractive = False
                        End If

                    End If
                    If IsNothing(Functions.ActivePlot) Then


                        If isPlotInteractive = False Then

                            ' With no active tab, a non-interactive run opens a new tab, makes it
                            ' ActivePlot and runs again once the tab is laid out, so the branch
                            ' below renders into it at the tab's size.
                            Dim NewTab As New cPlotDocument
                            Dim pnl As New LayoutDocument
                            ' The counter is read before it is incremented, so the first tab
                            ' carries the starting value and each later tab the next number.
                            pnl.Title = "Plot " & Functions.PlotDocumentCounter & "*"
                            Functions.PlotDocumentCounter += 1
                            pnl.Content = NewTab
                            Functions.ActivePlot = NewTab
                            CType(CType(My.Application.MainWindow, MainWindow).documentArea, LayoutDocumentPane).Children.Add(pnl)
                            pnl.IsSelected = True

                            NewTab.pnl = pnl
                            ' ActivePlot is set before the call is queued, so the second call
                            ' cannot reach this branch again and open another tab.
                            Dispatcher.BeginInvoke(Windows.Threading.DispatcherPriority.Loaded, New Action(Sub() btn_RunPlot_Click(sender, e)))
                        Else

                            ' The plot's own definition is streamed first, ahead of the ggplotly
                            ' call that refers to CurrentPlot.Name.
                            Functions.StreamInput(CurrentPlot.RCode)

                            ' In this branch ggplotly receives only the plot name; tooltip and
                            ' dynamicTicks are added only when a tab is already active.
                            Dim res As String = "plotly::ggplotly(" & CurrentPlot.Name & ") "

                            'animation_opts
                            res &= "%>% plotly::animation_opts("
                            ' Frame and transition are pasted unquoted, as R numbers or
                            ' expressions, while easing and mode are wrapped in Chr(34) double
                            ' quotes as R strings.
                            If CurrentPlot.opts_frame <> "" Then
                                res &= "frame=" & CurrentPlot.opts_frame & ", "
                            End If

                            If CurrentPlot.opts_transition <> "" Then
                                res &= "transition=" & CurrentPlot.opts_transition & ", "
                            End If

                            If CurrentPlot.opts_easing <> "" Then
                                res &= "easing=" & Chr(34) & CurrentPlot.opts_easing & Chr(34) & ", "
                            End If

                            If CurrentPlot.opts_redraw Then
                                res &= "redraw=TRUE, "
                            Else
                                res &= "redraw=FALSE, "
                            End If

                            If CurrentPlot.opts_mode <> "" Then
                                res &= "mode=" & Chr(34) & CurrentPlot.opts_mode & Chr(34) & ", "
                            End If

                            ' Redraw is always appended, so the option list is never empty and
                            ' this removes the final separator. Example: frame 500, easing linear
                            ' and redraw on give plotly::ggplotly(p) %>%
                            ' plotly::animation_opts(frame=500, easing="linear", redraw=TRUE).
                            If res.EndsWith(", ") Then
                                res = res.Substring(0, res.Length - 2)
                            End If

                            res &= ")"


                            Functions.StreamInput(res)
                        End If
                    Else


                        If Not IsNothing(CurrentPlot) Then
                            If CurrentPlot.IsInteractive = True Then
                                Functions.StreamInput(CurrentPlot.RCode)

                                ' Unlike the no-tab branch, the call is opened with a separator so
                                ' that tooltip and dynamicTicks can follow the name. The tooltip
                                ' text is inserted verbatim, so it must already be valid R.
                                Dim res As String = "plotly::ggplotly(" & CurrentPlot.Name & ", "

                                If CurrentPlot.tooltip <> "" Then
                                    res &= "tooltip=" & CurrentPlot.tooltip & ", "
                                End If

                                If CurrentPlot.dynamicTicks Then
                                    res &= "dynamicTicks=TRUE, "
                                Else
                                    res &= "dynamicTicks=FALSE, "
                                End If

                                ' DynamicTicks is always added, so a trailing separator is always
                                ' present and is cut before the parenthesis is closed. Example:
                                ' tooltip c("x") with dynamicTicks off gives plotly::ggplotly(p,
                                ' tooltip=c("x"), dynamicTicks=FALSE).
                                If res.EndsWith(", ") Then
                                    res = res.Substring(0, res.Length - 2)
                                End If

                                res &= ")"
                                'animation_opts
                                res &= "%>% plotly::animation_opts("
                                If CurrentPlot.opts_frame <> "" Then
                                    res &= "frame=" & CurrentPlot.opts_frame & ", "
                                End If

                                If CurrentPlot.opts_transition <> "" Then
                                    res &= "transition=" & CurrentPlot.opts_transition & ", "
                                End If

                                If CurrentPlot.opts_easing <> "" Then
                                    res &= "easing=" & Chr(34) & CurrentPlot.opts_easing & Chr(34) & ", "
                                End If

                                If CurrentPlot.opts_redraw Then
                                    res &= "redraw=TRUE, "
                                Else
                                    res &= "redraw=FALSE, "
                                End If

                                If CurrentPlot.opts_mode <> "" Then
                                    res &= "mode=" & Chr(34) & CurrentPlot.opts_mode & Chr(34) & ", "
                                End If

                                If res.EndsWith(", ") Then
                                    res = res.Substring(0, res.Length - 2)
                                End If

                                res &= ")"

                                Functions.StreamInput(res)
                            Else
                                ' A non-interactive plot is handed to the tab to be drawn by
                                ' RenderPlot instead of through plotly.
                                Functions.ActivePlot.Plot = CurrentPlot
                            End If
                        ElseIf Not IsNothing(CurrentTable) Then
                            ' Without a plot, the first non-null of table, image, text, pairs,
                            ' grid panel, paragraph and annotation is shown, in that order. If
                            ' none is set, the tab keeps its previous Plot.
                            Functions.ActivePlot.Plot = CurrentTable
                        ElseIf Not IsNothing(CurrentImage) Then
                            Functions.ActivePlot.Plot = CurrentImage
                        ElseIf Not IsNothing(CurrentText) Then
                            Functions.ActivePlot.Plot = CurrentText
                        ElseIf Not IsNothing(CurrentPairs) Then
                            Functions.ActivePlot.Plot = CurrentPairs
                        ElseIf Not IsNothing(currentGridPanel) Then
                            Functions.ActivePlot.Plot = currentGridPanel
                        ElseIf Not IsNothing(CurrentTextParagraph) Then
                            Functions.ActivePlot.Plot = CurrentTextParagraph
                        ElseIf Not IsNothing(currentAnnotation) Then
                            Functions.ActivePlot.Plot = currentAnnotation
                        End If
                        ' Previous output is cleared so that RenderPlot draws into an empty grid.
                        ' An interactive plot is shown by plotly, so the tab is left as it is.
                        If IsNothing(CurrentPlot) OrElse Not CurrentPlot.IsInteractive Then
                            Functions.ActivePlot.myGRD.Children.Clear()
                            Functions.ActivePlot.RenderPlot()
                            ' The tab's cursor is switched to Wait after the render call, and
                            ' nothing in this handler sets it back.
                            Functions.ActivePlot.Cursor = Cursors.Wait
                        End If
                    End If
                End If

            Else
                ' With a dataset loaded the run only streams RCode(True); Button_Click streams the
                ' same dataset with RCode(False).
                Functions.StreamInput(currentDataSet.RCode(True))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens a modeless save window named after the first non-null object. Here grid panel and
    ''' annotation are checked before pairs, unlike the run handler, so with several set a different
    ''' object can be chosen. Datasets are not offered, and with nothing set no window opens.
    ''' </summary>
    Private Sub btn_SavePlot_Click(sender As Object, e As RoutedEventArgs)
        Try
            If Not IsNothing(CurrentPlot) Then
                Dim w As New win_SavePlot
                w.PlotName = CurrentPlot.Name
                w.Show()
            ElseIf Not IsNothing(CurrentTable) Then
                Dim w As New win_SavePlot
                w.PlotName = CurrentTable.Name
                w.Show()
            ElseIf Not IsNothing(CurrentImage) Then
                Dim w As New win_SavePlot
                w.PlotName = CurrentImage.Name
                w.Show()
            ElseIf Not IsNothing(CurrentText) Then
                Dim w As New win_SavePlot
                w.PlotName = CurrentText.Name
                w.Show()
            ElseIf Not IsNothing(currentGridPanel) Then
                Dim w As New win_SavePlot
                w.PlotName = currentGridPanel.Name
                w.Show()
            ElseIf Not IsNothing(currentAnnotation) Then
                Dim w As New win_SavePlot
                w.PlotName = currentAnnotation.Name
                w.Show()
            ElseIf Not IsNothing(CurrentPairs) Then
                Dim w As New win_SavePlot
                w.PlotName = CurrentPairs.Name
                w.Show()
            ElseIf Not IsNothing(CurrentTextParagraph) Then
                Dim w As New win_SavePlot
                w.PlotName = CurrentTextParagraph.Name
                w.Show()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lst_PlotObjects_KeyDown(sender As Object, e As KeyEventArgs)
        Try
            If e.Key = Key.Delete Then
                If MessageBox.Show("Can you really remove selected layer?", "Remove Layer", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then


                    ' Each selected item is removed from CurrentPlot.Objects by reference, then
                    ' RefreshPanel rebuilds the list. CurrentPlot must be set; otherwise the
                    ' exception is swallowed and nothing changes.
                    For Each it In lst_PlotObjects.SelectedItems
                        CurrentPlot.Objects.Remove(it)
                    Next
                    RefreshPanel()
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)

        Try

            If Not IsNothing(lst_PlotObjects.SelectedItem) Then
                Dim lay As Object = lst_PlotObjects.SelectedItem
                ' Unregistered use allows duplicating only the six listed geometries, so a
                ' geom_boxplot layer is refused while geom_point is cloned. Registered use allows
                ' any layer. The And operators evaluate every comparison.
                If run.isRegistered = False AndAlso (lay.text.ToString <> "geom_bar" And lay.text.ToString <> "geom_col" And lay.text.ToString <> "geom_point" And lay.text.ToString <> "geom_text" And lay.text.ToString <> "geom_line" And lay.text.ToString <> "geom_path") Then
                    MessageBox.Show("In free version you can use only following geometries - geom_point, geom_bar, geom_col, geom_text, geom_line and geom_path.", "Warning", MessageBoxButton.OK, MessageBoxImage.Information)
                Else
                    Dim y As New Object
                    ' The clone is appended to the end of CurrentPlot.Objects, and its parent is
                    ' then pointed at CurrentPlot.
                    y = DeepClone(lay)
                    CurrentPlot.Objects.Add(y)
                    y.parent = CurrentPlot
                    RefreshPanel()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' The clicked menu item's Tag is the argument to AddGeomToPlot. There is no Try block
        ' here, so an error propagates to the caller.
        Functions.AddGeomToPlot(sender.Tag)
    End Sub

    Private Sub ChangePlot(sender As Object, e As RoutedEventArgs)
        Try
            ' Plots are searched before datasets, and only the first match by Name is loaded. A
            ' plot and a dataset sharing a name therefore resolve to the plot, and a name matching
            ' neither leaves the panel unchanged.
            Dim CurrentTitle As String = sender.Tag
            Dim plotFound As Boolean = False
            For i = 0 To My.Application.lst_Plot.Count - 1
                If My.Application.lst_Plot(i).Name = CurrentTitle Then
                    LoadPlot(My.Application.lst_Plot(i))
                    plotFound = True
                    Exit For
                End If
            Next

            If plotFound = False Then
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(i).Name = CurrentTitle Then
                        LoadPlot(My.Application.lst_DataSets(i))
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)

        Try
            If Not IsNothing(lst_PlotObjects.SelectedItem) Then
                ' Trimming first exposes a trailing " +" even when spaces or a newline follow it.
                ' Cutting it leaves a standalone layer call on the clipboard, e.g. "geom_point()
                ' +" becomes "geom_point()".
                Dim lay As String = CType(lst_PlotObjects.SelectedItem, Object).RCode.ToString.Trim
                If lay.EndsWith(" +") Then
                    lay = lay.Substring(0, lay.Length - 2)
                End If
                Clipboard.SetText(lay)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Image_MouseUp_1(sender As Object, e As MouseButtonEventArgs)
        Try

            ' The layer selection is cleared, and a new prop_Table bound to CurrentTable replaces
            ' the border's child, so each click builds a fresh editor.
            lst_PlotObjects.SelectedIndex = -1
            Dim fm As New prop_Table
            fm.CurrentTable = CurrentTable
            cTableProperties.Child = fm
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Image_MouseUp_2(sender As Object, e As MouseButtonEventArgs)

        Try

            ' Same pattern for the image editor: clear the layer selection, then put a new
            ' prop_Image bound to CurrentImage into its border.
            lst_PlotObjects.SelectedIndex = -1
            Dim fm As New prop_Image
            fm.CurrentImage = CurrentImage

            cImageProperties.Child = fm
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Image_MouseUp_3(sender As Object, e As MouseButtonEventArgs)
        Try


            ' Same pattern for text: a new prop_text bound to CurrentText replaces the child of
            ' cTextProperties.
            lst_PlotObjects.SelectedIndex = -1
            Dim fm As New prop_text
            fm.currentText = CurrentText
            cTextProperties.Child = fm
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Image_MouseUp_4(sender As Object, e As MouseButtonEventArgs)

    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Try


            ' Streams the R code of the first non-null object without rendering anything. The
            ' dataset is checked last here, whereas the run handler checks it first, and it is
            ' streamed with RCode(False).
            If Not IsNothing(CurrentPlot) Then
                StreamInput(CurrentPlot.RCode)
            ElseIf Not IsNothing(CurrentTable) Then
                StreamInput(CurrentTable.RCode)
            ElseIf Not IsNothing(CurrentImage) Then
                StreamInput(CurrentImage.RCode)
            ElseIf Not IsNothing(CurrentText) Then
                StreamInput(CurrentText.RCode)
            ElseIf Not IsNothing(currentGridPanel) Then
                StreamInput(currentGridPanel.RCode)
            ElseIf Not IsNothing(currentAnnotation) Then
                StreamInput(currentAnnotation.RCode)
            ElseIf Not IsNothing(CurrentPairs) Then
                StreamInput(CurrentPairs.RCode)
            ElseIf Not IsNothing(CurrentTextParagraph) Then
                StreamInput(CurrentTextParagraph.RCode)
            ElseIf Not IsNothing(currentDataSet) Then
                StreamInput(currentDataSet.RCode(False))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        If IsNothing(lst_PlotObjects.SelectedItem) Then Exit Sub
        ' Only layers whose Text starts with geom_ can be switched. Because the dialog is modal,
        ' isApplied and newGeom are read after it closes, and choosing the same geometry leaves
        ' the plot untouched. There is no Try block here.
        If lst_PlotObjects.SelectedItem.Text.ToString.StartsWith("geom_") Then

            Dim w As New win_switch_geometry
            w.oldGeom = lst_PlotObjects.SelectedItem
            w.ShowDialog()
            If w.isApplied Then
                If w.oldGeom.Text <> w.newGeom.Text Then
                    ' The list position is used as the position in CurrentPlot.Objects, so both
                    ' must hold the layers in the same order. The new layer takes the old one's
                    ' slot, so layer order is kept.
                    Dim index As Integer = lst_PlotObjects.SelectedIndex
                    CurrentPlot.Objects.RemoveAt(index)
                    CurrentPlot.Objects.Insert(index, w.newGeom)
                    RefreshPanel()
                End If
            End If

        Else
            MessageBox.Show("You can switch geometry types only.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End If
    End Sub

    Private Sub Image_MouseUp_5(sender As Object, e As MouseButtonEventArgs)
        Try


            ' Only rebuilds the panel from the current objects; no object is changed.
            RefreshPanel()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lst_DataObjects_KeyDown(sender As Object, e As KeyEventArgs)
        Try
            If e.Key = Key.Delete Then
                If MessageBox.Show("Can you really remove selected step?", "Remove Processing Step", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then


                    ' Same pattern as the layer delete, but on currentDataSet.Objects: each
                    ' selected step is removed by reference and the panel is rebuilt. This needs
                    ' currentDataSet to be set.
                    For Each it In lst_DataObjects.SelectedItems
                        currentDataSet.Objects.Remove(it)
                    Next
                    RefreshPanel()
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
