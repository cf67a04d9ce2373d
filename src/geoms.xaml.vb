' Lets the user edit the aesthetic mappings of the geom held in m_geom through pairs of text boxes
' and combo boxes. Choosing a dataset in cb_Data fills every mapping combo box with that dataset's
' column names, followed by the computed variable names that GetCalculatedStatValues returns for
' the current stat of m_geom.parent. Choosing an entry in a mapping combo box writes it into the
' matching text box. The text box's TextChanged handler then copies the text into the matching
' property of m_geom, so the model is only ever written from the text boxes. While FirstLoad is
' True, both kinds of handler skip their work, and pressing Enter in the data box asks the main
' window's plot definition to run the plot.
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class c_geom_aes
    Inherits UserControl

    ''' <summary>
    ''' Maps the stat name in m_geom.parent.stat to the computed variables that stat offers, written
    ''' in the double-dot form, e.g. "..count..", so they can be picked like ordinary columns. The
    ''' stat string is compared against literal names, and any name not listed gives an empty list.
    ''' For example, stat "count" yields "..count.." then "..prop..", and that order is the order
    ''' they appear in every mapping dropdown.
    ''' </summary>
    Public Function GetCalculatedStatValues() As List(Of String)
        ' A new list is built on every call, so the caller can append the result to its own list
        ' without sharing state between calls.
        Dim returnStrings As New List(Of String)

        ' Reads m_geom.parent.stat at call time, so the names follow whatever stat is set when a
        ' dataset is chosen, not when the stat changes later.
        Select Case m_geom.parent.stat

            ' bin, bin2d and binhex produce the same four names in the same order; keep them in
            ' step if one is changed.
            Case "bin"
                returnStrings.Add("..count..")
                returnStrings.Add("..density..")
                returnStrings.Add("..ncount..")
                returnStrings.Add("..ndensity..")

            Case "bin2d"
                returnStrings.Add("..count..")
                returnStrings.Add("..density..")
                returnStrings.Add("..ncount..")
                returnStrings.Add("..ndensity..")

            ' bindot also exposes its x, y and binwidth positions, and it orders density after
            ' ncount, unlike the bin cases above.
            Case "bindot"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..binwidth..")
                returnStrings.Add("..count..")
                returnStrings.Add("..ncount..")
                returnStrings.Add("..density..")
                returnStrings.Add("..ndensity..")

            Case "binhex"
                returnStrings.Add("..count..")
                returnStrings.Add("..density..")
                returnStrings.Add("..ncount..")
                returnStrings.Add("..ndensity..")

            ' Eight boxplot summaries run from ..width.. through ..ymax.., so the dropdown lists
            ' them from lowest to highest after the width entry.
            Case "boxplot"
                returnStrings.Add("..width..")
                returnStrings.Add("..ymin..")
                returnStrings.Add("..lower..")
                returnStrings.Add("..notchlower..")
                returnStrings.Add("..middle..")
                returnStrings.Add("..notchupper..")
                returnStrings.Add("..upper..")
                returnStrings.Add("..ymax..")

            Case "contour"
                returnStrings.Add("..level..")

            Case "count"
                returnStrings.Add("..count..")
                returnStrings.Add("..prop..")

            Case "density"
                returnStrings.Add("..density..")
                returnStrings.Add("..count..")
                returnStrings.Add("..scaled..")

            Case "density_2d"
                returnStrings.Add("..level..")

            Case "ecdf"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")

            Case "qq"
                returnStrings.Add("..sample..")
                returnStrings.Add("..theoretical..")

            Case "quantile"
                returnStrings.Add("..quantile..")

            Case "smooth"
                returnStrings.Add("..y..")
                returnStrings.Add("..ymin..")
                returnStrings.Add("..ymax..")
                returnStrings.Add("..se..")

            ' spoke yields an empty list, which has the same effect as an unknown stat: the
            ' dropdowns show only the dataset's columns.
            Case "spoke"
                '' no variables

            Case "sum"
                returnStrings.Add("..n..")
                returnStrings.Add("..prop..")

            Case "summary_hex"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..value..")

            Case "summary2d"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..value..")

            Case "ydensity"
                returnStrings.Add("..density..")
                returnStrings.Add("..scaled..")
                returnStrings.Add("..count..")
                returnStrings.Add("..violinwidth..")
                returnStrings.Add("..n..")
                returnStrings.Add("..width..")

            ' Names such as ..p.value.. contain dots inside the name, so the text pasted into a
            ' mapping is the whole string, including the inner dot.
            Case "cor"
                returnStrings.Add("..estimate..")
                returnStrings.Add("..p.value..")
                returnStrings.Add("..method..")
                returnStrings.Add("..label..")

            Case "chull"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")

            ' compare_means offers both raw and adjusted p values plus two text forms, five names
            ' in all.
            Case "compare_means"
                returnStrings.Add("..p..")
                returnStrings.Add("..p.adj..")
                returnStrings.Add("..p.signif..")
                returnStrings.Add("..p.format..")
                returnStrings.Add("..method..")

            Case "mean"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")

            Case "stars"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..xend..")
                returnStrings.Add("..yend..")

            Case "density_ridges"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..count..")
                returnStrings.Add("..density..")
                returnStrings.Add("..ecdf..")
                returnStrings.Add("..quantile..")

            Case "binline"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..count..")
                returnStrings.Add("..density..")
                returnStrings.Add("..ncount..")
                returnStrings.Add("..ndensity..")

            Case "bkde"
                returnStrings.Add("..x..")
                returnStrings.Add("..count..")
                returnStrings.Add("..density..")
                returnStrings.Add("..scaled..")

            Case "bkde2d"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..level..")

            Case "mosaic"
                returnStrings.Add("..xmin..")
                returnStrings.Add("..xmax..")
                returnStrings.Add("..ymin..")
                returnStrings.Add("..ymax..")

            Case "xspline"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")

            Case "ash"
                returnStrings.Add("..x..")
                returnStrings.Add("..count..")
                returnStrings.Add("..density..")
                returnStrings.Add("..scaled..")

            Case "stepribbon"
                returnStrings.Add("..x..")
                returnStrings.Add("..ymin..")
                returnStrings.Add("..ymax..")

            Case "valleys"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..x.label..")
                returnStrings.Add("..y.label..")

            Case "peaks"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..x.label..")
                returnStrings.Add("..y.label..")

            ' poly_eq has the longest list of label variables here, and ..hjust.. is offered
            ' alongside them as a computed value.
            Case "poly_eq"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..eq.label..")
                returnStrings.Add("..rr.label..")
                returnStrings.Add("..adj.rr.label..")
                returnStrings.Add("..AIC.label..")
                returnStrings.Add("..BIC.label..")
                returnStrings.Add("..hjust..")

            Case "dens2d_filter"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..labels..")

            Case "dens2d_filter_g"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..labels..")

            Case "fit_deviations"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..x.fitted..")
                returnStrings.Add("..y.fitted..")

            Case "pp_band"
                returnStrings.Add("..x..")
                returnStrings.Add("..lower..")
                returnStrings.Add("..upper..")

            ' pp_line and qq_line, and pp_point and qq_point, return identical pairs, so a change
            ' to one of them should be mirrored in the other.
            Case "pp_line"
                returnStrings.Add("..xline..")
                returnStrings.Add("..yline..")

            Case "pp_point"
                returnStrings.Add("..theoretical..")
                returnStrings.Add("..sample..")

            Case "qq_band"
                returnStrings.Add("..x..")
                returnStrings.Add("..lower..")
                returnStrings.Add("..upper..")

            Case "qq_line"
                returnStrings.Add("..xline..")
                returnStrings.Add("..yline..")

            Case "qq_point"
                returnStrings.Add("..theoretical..")
                returnStrings.Add("..sample..")

            Case "horizon"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..band..")

            Case "arc"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..xend..")
                returnStrings.Add("..yend..")
                returnStrings.Add("..curvature..")

            Case "arc_bar"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")

            Case "bspline"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..index..")

            Case "bspline_closed"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..index..")

            Case "bezier"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..index..")

            Case "link"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..index..")

            Case "link2"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..index..")

            Case "circle"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")

            Case "sina"
                returnStrings.Add("..bin_counts..")
                returnStrings.Add("..scaled..")

            ' delvor_summary is the largest case, with thirteen names covering centroid, original
            ' point, triangle and Voronoi measures.
            Case "delvor_summary"
                returnStrings.Add("..x..")
                returnStrings.Add("..y..")
                returnStrings.Add("..xcent..")
                returnStrings.Add("..ycent..")
                returnStrings.Add("..xorig..")
                returnStrings.Add("..yorig..")
                returnStrings.Add("..ntri..")
                returnStrings.Add("..triarea..")
                returnStrings.Add("..triprop..")
                returnStrings.Add("..nsides..")
                returnStrings.Add("..nedges..")
                returnStrings.Add("..vorarea..")
                returnStrings.Add("..vorprop..")

            Case "fivenumber"
                returnStrings.Add("..ymin..")
                returnStrings.Add("..lower..")
                returnStrings.Add("..middle..")
                returnStrings.Add("..upper..")
                returnStrings.Add("..ymax..")

        End Select


        ' The list may be empty; callers decide whether to append it.
        Return returnStrings
    End Function

    ''' <summary>
    ''' Rebuilds the item sources of all mapping combo boxes from the dataset chosen in cb_Data. It
    ''' copies the chosen name into the data text box, finds the dataset whose Name equals it, and
    ''' collects that dataset's columns. It appends the stat's computed names and assigns the one
    ''' resulting list to every combo box. For example, columns "a" and "b" with stat "count" give
    ''' a, b, ..count.., ..prop...
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        ' The SelectedIndex check makes the second SelectionChanged raised by the reset at the end
        ' of this handler do nothing.
        If FirstLoad = False AndAlso cb_Data.SelectedIndex > -1 Then
            ' Only the inner txt_T text of the data control is set; this handler does not write
            ' the dataset name into m_geom.
            txt_Data.txt_T.Text = cb_Data.SelectedItem

            Dim Variablen As New List(Of String)

            ' A linear search by name; the Exit For below means only the first dataset with a
            ' matching Name is used, and if none matches, every combo box keeps its previous
            ' items.
            For i = 0 To My.Application.lst_DataSets.Count - 1
                If My.Application.lst_DataSets.Item(i).Name = cb_Data.SelectedItem Then
                    ' A dataset without a Columns collection ends the search early and leaves the
                    ' existing dropdown contents untouched rather than clearing them.
                    If IsNothing(My.Application.lst_DataSets.Item(i).Columns) Then Exit For
                    For x = 0 To My.Application.lst_DataSets.Item(i).Columns.Count - 1
                        Variablen.Add(My.Application.lst_DataSets.Item(i).Columns(x))
                    Next
                    ' With zero columns, the computed stat names are not added either, so every
                    ' mapping dropdown becomes empty.
                    If Variablen.Count > 0 Then
                        Variablen.AddRange(GetCalculatedStatValues)
                    End If

                    ''ordering Names
                    cb_group.ItemsSource = Variablen
                    ' Every combo box receives the same List instance; since a plain List raises
                    ' no change notifications, the dropdowns only change when a new list is
                    ' assigned here.
                    cb_x.ItemsSource = Variablen
                    cb_xend.ItemsSource = Variablen
                    cb_xmax.ItemsSource = Variablen
                    cb_xmin.ItemsSource = Variablen
                    cb_xintercept.ItemsSource = Variablen
                    cb_yintercept.ItemsSource = Variablen
                    cb_slope.ItemsSource = Variablen
                    cb_intercept.ItemsSource = Variablen
                    cb_y.ItemsSource = Variablen
                    cb_yend.ItemsSource = Variablen
                    cb_ymax.ItemsSource = Variablen
                    cb_ymin.ItemsSource = Variablen
                    cb_z.ItemsSource = Variablen
                    cb_lower.ItemsSource = Variablen
                    cb_middle.ItemsSource = Variablen
                    cb_upper.ItemsSource = Variablen
                    cb_alpha.ItemsSource = Variablen
                    cb_color.ItemsSource = Variablen
                    cb_fill.ItemsSource = Variablen
                    cb_scale.ItemsSource = Variablen
                    cb_rel_min_height.ItemsSource = Variablen
                    cb_min_height.ItemsSource = Variablen
                    cb_min_width.ItemsSource = Variablen
                    cb_shape.ItemsSource = Variablen
                    cb_size.ItemsSource = Variablen
                    cb_stroke.ItemsSource = Variablen
                    cb_lineheight.ItemsSource = Variablen
                    cb_linetype.ItemsSource = Variablen
                    cb_label.ItemsSource = Variablen
                    cb_family.ItemsSource = Variablen
                    cb_fontface.ItemsSource = Variablen
                    cb_hjust.ItemsSource = Variablen
                    cb_vjust.ItemsSource = Variablen
                    cb_angle.ItemsSource = Variablen
                    cb_weigth.ItemsSource = Variablen
                    cb_width.ItemsSource = Variablen
                    cb_heigth.ItemsSource = Variablen
                    cb_radius.ItemsSource = Variablen
                    cb_Text.ItemsSource = Variablen
                    cb_frame.ItemsSource = Variablen
                    cb_ids.ItemsSource = Variablen
                    cb_mapID.ItemsSource = Variablen
                    cb_conds.ItemsSource = Variablen
                    cb_x0.ItemsSource = Variablen
                    cb_y0.ItemsSource = Variablen
                    cb_r.ItemsSource = Variablen
                    cb_r0.ItemsSource = Variablen
                    cb_explode.ItemsSource = Variablen
                    cb_start.ItemsSource = Variablen
                    cb_end.ItemsSource = Variablen
                    cb_area.ItemsSource = Variablen
                    cb_subgroup.ItemsSource = Variablen
                    ' Stops after the first match so later datasets with the same name cannot
                    ' overwrite the sources.
                    Exit For
                End If
            Next
            ' Clearing the selection lets the same dataset be picked again to refresh the lists,
            ' for example after the stat has changed.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in the data box starts the plot, the same as clicking the run button, by
    ''' calling its click handler with Nothing for both sender and event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            ' DirectCast throws if the application's main window is not a MainWindow, so this
            ' control assumes it is hosted in that window.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies the text into m_geom.group on every keystroke or programmatic change; while FirstLoad
    ''' is True, setting the box's text does not reach the model.
    ''' </summary>
    Private Sub txt_group_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.group = txt_group.Text
        End If
    End Sub

    ''' <summary>
    ''' Puts the picked name into txt_group, appending it to the existing text when Right Shift is
    ''' held and replacing the text otherwise. Left Shift has no effect here. For example, text
    ''' "interaction(" plus a Right Shift pick of "cyl" gives "interaction(cyl". The model is
    ''' updated indirectly, through the TextChanged handler that this assignment raises.
    ''' </summary>
    Private Sub cb_group_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_group.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                ' SelectedItem is an Object, and the & operator turns it into its string form
                ' before joining.
                txt_group.Text = txt_group.Text & cb_group.SelectedItem
            Else
                txt_group.Text = cb_group.SelectedItem
            End If
            ' Resetting to -1 allows the same entry to be chosen again, and the index check above
            ' ignores the SelectionChanged this raises.
            cb_group.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Writes the raw text of the x mapping to m_geom.x, with no check that it names an existing
    ''' column; an empty box stores an empty string.
    ''' </summary>
    Private Sub txt_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.x = txt_x.Text
        End If
    End Sub

    ''' <summary>
    ''' This is the same pick-and-append pattern as the group box; held Right Shift lets several
    ''' names be built into one x expression.
    ''' </summary>
    Private Sub cb_x_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_x.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_x.Text = txt_x.Text & cb_x.SelectedItem
            Else
                txt_x.Text = cb_x.SelectedItem
            End If
            cb_x.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Stores the xend mapping, which segment-style geoms read together with x, y and yend.
    ''' </summary>
    Private Sub txt_xend_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.xend = txt_xend.Text
        End If
    End Sub

    ''' <summary>
    ''' A pick here updates txt_xend, and its TextChanged then sets m_geom.xend, so both handlers
    ''' are needed for a pick to reach the model.
    ''' </summary>
    Private Sub cb_xend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_xend.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_xend.Text = txt_xend.Text & cb_xend.SelectedItem
            Else
                txt_xend.Text = cb_xend.SelectedItem
            End If
            cb_xend.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' The xmax text goes straight to m_geom.xmax; clearing the box stores an empty string rather
    ''' than Nothing.
    ''' </summary>
    Private Sub txt_xmax_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.xmax = txt_xmax.Text
        End If
    End Sub

    ''' <summary>
    ''' The append mode reuses whatever text is already in txt_xmax, so a stray character left there
    ''' becomes part of the mapping.
    ''' </summary>
    Private Sub cb_xmax_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_xmax.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_xmax.Text = txt_xmax.Text & cb_xmax.SelectedItem
            Else
                txt_xmax.Text = cb_xmax.SelectedItem
            End If
            cb_xmax.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the xmax handler for the lower x bound.
    ''' </summary>
    Private Sub txt_xmin_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.xmin = txt_xmin.Text
        End If
    End Sub

    ''' <summary>
    ''' Picks for xmin follow the same replace-or-append rule and then reset the combo box for
    ''' reuse.
    ''' </summary>
    Private Sub cb_xmin_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_xmin.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_xmin.Text = txt_xmin.Text & cb_xmin.SelectedItem
            Else
                txt_xmin.Text = cb_xmin.SelectedItem
            End If
            cb_xmin.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Writes the y mapping to m_geom.y; like every text handler here it is gated only by
    ''' FirstLoad, not by whether a dataset is chosen.
    ''' </summary>
    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.y = txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' With a smooth stat, for example, the list contains ..y.. after the columns, and picking it
    ''' with Right Shift held appends it to an expression already typed.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_y.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_y.Text = txt_y.Text & cb_y.SelectedItem
            Else
                txt_y.Text = cb_y.SelectedItem
            End If
            cb_y.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Stores the yend mapping used with xend for segment ends.
    ''' </summary>
    Private Sub txt_yend_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.yend = txt_yend.Text
        End If
    End Sub

    ''' <summary>
    ''' The yend combo box follows the same pick pattern as xend; the model is updated through
    ''' txt_yend's TextChanged.
    ''' </summary>
    Private Sub cb_yend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_yend.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_yend.Text = txt_yend.Text & cb_yend.SelectedItem
            Else
                txt_yend.Text = cb_yend.SelectedItem
            End If
            cb_yend.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Stores the upper y bound; boxplot and smooth stats offer ..ymax.. in this box's list.
    ''' </summary>
    Private Sub txt_ymax_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.ymax = txt_ymax.Text
        End If
    End Sub

    ''' <summary>
    ''' Replaces or appends the picked name, then clears the selection so repeated picks of ..ymax..
    ''' still raise the event.
    ''' </summary>
    Private Sub cb_ymax_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_ymax.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_ymax.Text = txt_ymax.Text & cb_ymax.SelectedItem
            Else
                txt_ymax.Text = cb_ymax.SelectedItem
            End If
            cb_ymax.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Stores the lower y bound in m_geom.ymin.
    ''' </summary>
    Private Sub txt_ymin_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.ymin = txt_ymin.Text
        End If
    End Sub

    ''' <summary>
    ''' The ymin picker mirrors the ymax picker.
    ''' </summary>
    Private Sub cb_ymin_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_ymin.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_ymin.Text = txt_ymin.Text & cb_ymin.SelectedItem
            Else
                txt_ymin.Text = cb_ymin.SelectedItem
            End If
            cb_ymin.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Stores the z mapping; the contour-type stats above expose ..level.. rather than z itself.
    ''' </summary>
    Private Sub txt_z_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.z = txt_z.Text
        End If
    End Sub

    ''' <summary>
    ''' The z picker uses the same Right Shift append rule; the model changes only through txt_z's
    ''' TextChanged.
    ''' </summary>
    Private Sub cb_z_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False AndAlso cb_z.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) = True Then
                txt_z.Text = txt_z.Text & cb_z.SelectedItem
            Else
                txt_z.Text = cb_z.SelectedItem
            End If
            cb_z.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Writes the xintercept text to m_geom.xintercept, and does nothing while FirstLoad is True.
    ''' </summary>
    Private Sub txt_xintercept_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.xintercept = txt_xintercept.Text
        End If
    End Sub

End Class
