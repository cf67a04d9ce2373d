' Edits the stat and position settings of a late-bound object held in objs, with one combo box for
' the stat and one for the position adjustment plus its parameter fields. On first Loaded the
' control fills the stat list, maps the stored position name to a combo index and calls
' RefreshGUI. RefreshGUI rebuilds the list of computed-variable names, shows only the fields that
' belong to the current position, and copies the stored values into them. After that, each
' TextChanged, Checked, Unchecked and SelectionChanged handler writes its edit straight back into
' objs or objs.position as a string. The firstLoad flag keeps both combo handlers from writing
' while the control is still being filled, and a stat change also refreshes calculatedValues and
' raises StatChanged.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The host must assign objs before the control's Loaded event fires, because the Loaded handler
''' and every other handler dereference it without a null check. Members are reached by late
''' binding, so a missing member such as position or Text fails only at run time, when the call is
''' made.
''' </summary>
Public Class c_Stat_Pos
    ''' <summary>
    ''' Read only in RefreshGUI, after the per-position Select. When it is False, the position combo
    ''' and every position field are collapsed whatever the position is. A change takes effect on
    ''' the next RefreshGUI call, not at once.
    ''' </summary>
    Public IsPositionVisible As Boolean = True
    ''' <summary>
    ''' Declared as Object, so stat, position, Text and the Pos_ string properties are resolved at
    ''' run time. The stat property is optional and is probed by reflection before use. The position
    ''' object is required by RefreshGUI and is tested for Nothing by the edit handlers.
    ''' </summary>
    Public objs As Object
    ''' <summary>
    ''' The same list instance is cleared and refilled by GetCalculatedStatValues rather than
    ''' replaced, so a caller holding this reference sees each update. It keeps its old contents
    ''' when objs has no stat property.
    ''' </summary>
    Public calculatedValues As New Generic.List(Of String)


    ''' <summary>
    ''' Raised only from cb_Stat_SelectionChanged once the first load has finished, and only after
    ''' calculatedValues already holds the names for the new stat. It passes the
    ''' SelectionChangedEventArgs on as the EventArgs.
    ''' </summary>
    Public Event StatChanged As EventHandler


    ''' <summary>
    ''' Maps the current stat name to the computed-variable names it offers, written with double
    ''' dots, in a fixed order. The names are built in a local list, and calculatedValues receives
    ''' them only when objs has a stat property. A stat with no Case here (identity, ellipse,
    ''' summary, unique and others offered in the combo) leaves the list empty. For example, stat
    ''' "count" gives the two names ..count.. and ..prop.., while "boxplot" gives eight.
    ''' </summary>
    Public Sub GetCalculatedStatValues()
        Dim MyStatValues As New Generic.List(Of String)

        ' Type.GetProperty finds a public property by exact name on the runtime type. The test is
        ' needed because reading objs.stat late-bound on a type without that member would throw
        ' instead of returning a value.
        If IsNothing(objs.GetType().GetProperty("stat")) = False Then

            ' There is no Case Else, so an unknown name, or a stat listed in the combo but missing
            ' here, reaches the Clear below with an empty local list.
            Select Case objs.stat

                ' The names are added as count, density, ncount, ndensity. Callers receive them in
                ' this order, not in the order given in the note above.
                Case "bin"
                    'stat_bin {.count. .density. .ncount. .ndensity.}
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..ncount..")
                    MyStatValues.Add("..ndensity..")

                ' Gives the same four names in the same order as "bin".
                Case "bin2d"
                    'stat_bin2d {.count. .ncount. .density. .ndensity.}
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..ncount..")
                    MyStatValues.Add("..ndensity..")

                ' Adds seven names: three for position and bin width, then the four count and
                ' density variants. The density pair comes after the ncount name here, unlike in
                ' "bin".
                Case "bindot"
                    'stat_bindot({..x.. (bin center)},{..y.. " stacked value",..count(bin count)}, {..binwidth}, {..count..},{..ncount..},{..density..},{..ndensity..} )
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..binwidth..")

                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..ncount..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..ndensity..")

                ' Gives the same four names in the same order as "bin" and "bin2d".
                Case "binhex"
                    'stat_binhex({.count. .ncount. .density. .ndensity.}) 
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..ncount..")
                    MyStatValues.Add("..ndensity..")

                ' ..width.. is added first, then seven names ordered from minimum to maximum, with
                ' the notch bounds placed around the median, so this stat yields eight entries.
                Case "boxplot"
                    'stat_boxplot() {.width. identity, ?
                    MyStatValues.Add("..width..")
                    'Name Value Description
                    '..ymin.. minimum
                    '..lower.. lower hinge, 25% quantile
                    '..middle.. median, 50% quantile
                    '..upper.. upper hinge, 75% quantile
                    '..ymax.. maximum
                    '..width.. width of the box
                    '..notchupper.. upper edge of the notch
                    '..notchlower.. lower edge of the notch
                    '..outliers.. outlier points (a list columns)

                    MyStatValues.Add("..ymin..")
                    MyStatValues.Add("..lower..")
                    MyStatValues.Add("..notchlower..")
                    MyStatValues.Add("..middle..")
                    MyStatValues.Add("..notchupper..")
                    MyStatValues.Add("..upper..")
                    MyStatValues.Add("..ymax..")

                ' Gives a single name, the same one as "density_2d".
                Case "contour"
                    'stat_contour(..level.. There is one additional computed variable: ..level.. – height of contour)
                    MyStatValues.Add("..level..")

                ' Two names; "sum" is the other case that pairs a count-like name with ..prop...
                Case "count"
                    '..count.. number of points at this location
                    '..prop.. groupwise proportion
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..prop..")

                ' Three names: the estimate, its count-scaled form and its form scaled to a
                ' maximum of 1.
                Case "density"
                    '..density.. density estimate
                    '..count.. density * number of points - useful for stacked density plots
                    '..scaled.. density estimate, scaled to maximum of 1
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..scaled..")

                ' Same single ..level.. entry as "contour".
                Case "density_2d"
                    'stat_density_2d(...level..)
                    MyStatValues.Add("..level..")

                ' Two names, x then y, the same pair that "chull" and "mean" give.
                Case "ecdf"
                    'stat_ecdf(Name Value Description
                    '..x.. x data values
                    '..y.. y data values (quantile)
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")

                ' Two names with the sample first; "pp_point" and "qq_point" give the same two
                ' names in the reverse order.
                Case "qq"
                    'stat_qq(..sample.. sample quantiles
                    '..theoretical.. theoretical quantiles
                    MyStatValues.Add("..sample..")
                    MyStatValues.Add("..theoretical..")

                ' One name only.
                Case "quantile"
                    'stat_quantile(..quantile.. Quantile, as proportion)
                    MyStatValues.Add("..quantile..")

                ' Four names: the predicted value, its lower and upper bounds, then the standard
                ' error.
                Case "smooth"
                    'stat_smooth(..y.. predicted value 
                    '..ymin.. lower pointwise confidence interval around the mean
                    '..ymax.. upper pointwise confidence interval around the mean
                    '..se.. standard error 
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..ymin..")
                    MyStatValues.Add("..ymax..")
                    MyStatValues.Add("..se..")

                ' This case holds only notes and adds nothing, so "spoke" gives an empty list, the
                ' same as a stat with no case.
                Case "spoke"
                    '..x.. x position of end 
                    '..y.. y position of end 
                    '..angle.. angle from x axis 
                    '..radius.. distance from (0, 0) 
                    '..x.. x position 
                    '..y.. y position
                Case "sum"
                    'stat_sum(..n.. count of points in window)
                    '..prop.. proportion of points in window
                    MyStatValues.Add("..n..")
                    MyStatValues.Add("..prop..")

                ' Gives the same three names as "summary2d".
                Case "summary_hex"

                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..value..")

                Case "summary2d"
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..value..")

                ' Six names; the density, scaled and count names come in a different order than in
                ' "density".
                Case "ydensity"
                    '..density.. density estimate 
                    '..count.. density * number of points – useful for stacked density plots 
                    '..scaled.. density estimate, scaled to maximum of 1 
                    '..violinwidth.. density estimate, scaled by the maximum density in any group 
                    '..n.. number of observations in each group 
                    '..width.. width of groups
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..scaled..")
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..violinwidth..")
                    MyStatValues.Add("..n..")
                    MyStatValues.Add("..width..")

                ' Four names, including ..method.., which "compare_means" also adds.
                Case "cor"
                    '..estimate.. correlation 
                    '..p.value.. p-value 
                    '..method.. method used 
                    '..label.. item label, for facetting 
                    MyStatValues.Add("..estimate..")
                    MyStatValues.Add("..p.value..")
                    MyStatValues.Add("..method..")
                    MyStatValues.Add("..label..")

                ' Same x and y pair as "ecdf" and "mean".
                Case "chull"
                    'stat_chull({..x.. x value of point},{..y.. y value of point})
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")

                ' Five names: four forms of the p-value, then the method.
                Case "compare_means"
                    '..p.. p-value 
                    '..p.adj.. adjusted p-value 
                    '..p.signif.. significance level 
                    '..p.format.. formatted p-value 
                    '...method.. comparaison method 
                    MyStatValues.Add("..p..")
                    MyStatValues.Add("..p.adj..")
                    MyStatValues.Add("..p.signif..")
                    MyStatValues.Add("..p.format..")
                    MyStatValues.Add("..method..")

                ' Only the x and y pair.
                Case "mean"
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                ' Four names: a start point followed by an end point.
                Case "stars"
                    '..x.. origin x-position 
                    '..y.. origin y-position 
                    '..xend.. x-position of ray end 
                    '..yend.. y-position of ray end
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..xend..")
                    MyStatValues.Add("..yend..")

                ' Five names; this is the only case that offers ..ecdf...
                Case "density_ridges"
                    'stat_density_ridges(..x.. Value of variable
                    '..y.. Data ID
                    '..density.. Density values
                    '..ecdf.. Estimated cummulative probability
                    '..quantile.. Quantiles
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..ecdf..")
                    MyStatValues.Add("..quantile..")

                ' Six names: x and y first, then the same four count and density names in the same
                ' order as "bin".
                Case "binline"
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..ncount..")
                    MyStatValues.Add("..ndensity..")

                ' Four names, the same set and order as "ash".
                Case "bkde"
                    'stat_bkde(..x.. grid of points where density is estimated
                    '..count.. density * number of points. Useful for stacked density plots
                    '..density.. density estimate
                    '..scaled.. density estimate, scaled to maximum of 1
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..scaled..")

                ' Identical list to "bkde".
                Case "ash"
                    '..x.. grid of points where density is estimated 
                    '..count.. density * number of points. Useful for stacked density plots
                    '..density.. density estimate 
                    '..scaled.. density estimate, scaled to maximum of 1
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..scaled..")

                ' Five names: the "bkde" set with ..y.. inserted after ..x...
                Case "bkde2d"
                    '..x.. Location of grid point 
                    '..y.. Location of grid point 
                    '..count.. Density times number of data points 
                    '..density.. Density estimate 
                    '..scaled.. Density estimate scaled to 1
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..count..")
                    MyStatValues.Add("..density..")
                    MyStatValues.Add("..scaled..")

                ' Three names: one position plus the lower and upper range.
                Case "stepribbon"
                    '..x.. position along the axis that the data isn't varying along
                    '..ymin.. minimum of range that the data is varying along
                    '..ymax.. maximum of range that the data is varying along
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..ymin..")
                    MyStatValues.Add("..ymax..")

                ' Four names, identical to "peaks".
                Case "valleys"
                    'stat_valleys(..x..  = x coordinate of valleys
                    '..y.. = y coordinate of valleys
                    '..x.label.. depends on label.x and label.x.npc
                    '..y.label.. depends on label.y and label.y.npc
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..x.label..")
                    MyStatValues.Add("..y.label..")

                ' Same four names as "valleys", so both cases give identical lists.
                Case "peaks"
                    'stat_peaks(..x.. = x coordinate of peaks
                    '..y.. = y coordinate of peaks
                    '..x.label.. = depends on label.x and label.x.npc
                    '..y.label.. = depends on label.y and label.y.npc
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..x.label..")
                    MyStatValues.Add("..y.label..")

                ' Eight names: the two coordinates, then five parsable label names, then
                ' ..hjust...
                Case "poly_eq"
                    'stat_poly_eq(..eq.label.. Parsable version of fitted equation
                    '..rr.label.. Parsable version of r-squared value
                    '..adj.rr.label.. Parsable version of adjusted r-squared value
                    '..AIC.label.. Parsable version of AIC value
                    '..BIC.label.. Parsable version of BIC value
                    '..hjust.. Computed horizontal adjustment to keep equations within plot panel

                    'Variables computed for internal use
                    '..x.. Coordinates used to draw label
                    '..y.. Coordinates used to draw label
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..eq.label..")
                    MyStatValues.Add("..rr.label..")
                    MyStatValues.Add("..adj.rr.label..")
                    MyStatValues.Add("..AIC.label..")
                    MyStatValues.Add("..BIC.label..")
                    MyStatValues.Add("..hjust..")

                ' Three names, identical to "dens2d_filter_g".
                Case "dens2d_filter"
                    'stat_(..x.. Coordinates used to draw label
                    '..y.. Coordinates used to draw label
                    '..labels.. Point labels
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..labels..")

                ' Same three names as "dens2d_filter".
                Case "dens2d_filter_g"

                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..labels..")

                ' Four names: each observation's x and y, followed by the fitted x and y.
                Case "fit_deviations"
                    'stat_fit_deviations(..x.. x position in line coordinates
                    '..y.. y position of observations
                    '..x.fitted.. x position of predicted value in line coordinates
                    '..y.fitted.. y position of predicted value in line coordinates
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..x.fitted..")
                    MyStatValues.Add("..y.fitted..")

                ' Three names, the same set and order as "qq_band".
                Case "pp_band"
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..lower..")
                    MyStatValues.Add("..upper..")

                ' Two names, identical to "qq_line".
                Case "pp_line"
                    MyStatValues.Add("..xline..")
                    MyStatValues.Add("..yline..")

                ' Two names with theoretical first, identical to "qq_point" and reversed from
                ' "qq".
                Case "pp_point"
                    MyStatValues.Add("..theoretical..")
                    MyStatValues.Add("..sample..")

                ' Same three names as "pp_band".
                Case "qq_band"
                    'variables computed for internal use
                    '..x.. The values on the x axis
                    '..lower.. The lower limits of the bands
                    '..upper.. The upper limits of the bands
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..lower..")
                    MyStatValues.Add("..upper..")
                ' Same two names as "pp_line".
                Case "qq_line"
                    'Variables computed for internal use
                    '..xline.. The x values of the data
                    '..yline.. The y values of the data
                    MyStatValues.Add("..xline..")
                    MyStatValues.Add("..yline..")

                ' Same two names as "pp_point".
                Case "qq_point"
                    'Variables computed for internal use
                    '..theoretical.. Theoretical quantiles
                    '..sample.. The sample quantiles
                    MyStatValues.Add("..theoretical..")
                    MyStatValues.Add("..sample..")

                ' Three names; ..band.. appears only in this case.
                Case "horizon"
                    '..x.. Horizontal position
                    '..y.. Vertical position
                    '..band.. Ribbon id
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..band..")

                ' Adds five names: two points and a curvature. The angle described in the note is
                ' not added.
                Case "arc"
                    '..x.. x position
                    '..y.. y position
                    '..xend.. x position of end
                    '..yend.. y position of end
                    '..curvature.. Curvature of 0 represents a straight line. A value greater than 0 is a counter-clockwise arc as standard.
                    '..angle.. Angle of the arc, in degrees relative to the vertical axis
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..xend..")
                    MyStatValues.Add("..yend..")
                    MyStatValues.Add("..curvature..")

                ' Only the x and y pair.
                Case "arc_bar"


                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")

                ' Three names, shared with "bspline" and "bspline_closed".
                Case "bezier"

                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..index..")

                ' Same three names as "bezier".
                Case "bspline"

                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..index..")

                ' Same three names as "bezier" and "bspline".
                Case "bspline_closed"
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..index..")

                ' Only the x and y pair, like "arc_bar".
                Case "circle"
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")

                ' Two names: the bin counts, then the scaled estimate.
                Case "sina"
                    'sta_sina(..bin_counts.. Number of items in each x bin
                    '..scaled.. Density estimate, scaled to maximum of 1
                    MyStatValues.Add("..bin_counts..")
                    MyStatValues.Add("..scaled..")

                ' Thirteen names, the longest list here: positions, then triangle figures, then
                ' tile figures.
                Case "delvor_summary"
                    MyStatValues.Add("..x..")
                    MyStatValues.Add("..y..")
                    MyStatValues.Add("..xcent..")
                    MyStatValues.Add("..ycent..")
                    MyStatValues.Add("..xorig..")
                    MyStatValues.Add("..yorig..")
                    MyStatValues.Add("..ntri..")
                    MyStatValues.Add("..triarea..")
                    MyStatValues.Add("..triprop..")
                    MyStatValues.Add("..nsides..")
                    MyStatValues.Add("..nedges..")
                    MyStatValues.Add("..vorarea..")
                    MyStatValues.Add("..vorprop..")

                ' Five names, the "boxplot" list without ..width.. and the notch bounds.
                Case "fivenumber"
                    MyStatValues.Add("..ymin..")
                    MyStatValues.Add("..lower..")
                    MyStatValues.Add("..middle..")
                    MyStatValues.Add("..upper..")
                    MyStatValues.Add("..ymax..")

            End Select


            ' Clear and AddRange run after the Select for every stat, known or not, so the
            ' previous stat's names never remain. Keeping the list instance lets outside holders
            ' see the change.
            calculatedValues.Clear()
            calculatedValues.AddRange(MyStatValues)

        End If


    End Sub

    ''' <summary>
    ''' Menu preset: puts the literal text NULL into the dodge width box, not a null reference. The
    ''' box's TextChanged handler below copies it into objs.position.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_pos_Dodge_Width.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Menu preset for dodge width. The value 0.9 travels as text and reaches objs.position through
    ''' the box's TextChanged handler.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_pos_Dodge_Width.Text = "0.9"
    End Sub

    ''' <summary>
    ''' Menu preset that writes the text 0 into the nudge x box, to be stored by that box's
    ''' TextChanged handler.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)

        txt_pos_Nudge_x.Text = "0"
    End Sub

    ''' <summary>
    ''' Menu preset for nudge x, stored as the string 0.1.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)

        txt_pos_Nudge_x.Text = "0.1"
    End Sub

    ''' <summary>
    ''' Menu preset for nudge y. The box is named txt_posnudge_y and has no underscore after "pos",
    ''' unlike its x partner.
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)

        txt_posnudge_y.Text = "0"
    End Sub

    ''' <summary>
    ''' Menu preset for nudge y, stored as the string 0.1.
    ''' </summary>
    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)

        txt_posnudge_y.Text = "0.1"
    End Sub

    ''' <summary>
    ''' Menu preset that writes the literal text NULL into the jitter width box.
    ''' </summary>
    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)

        txt_pos_jitter_width.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Menu preset for jitter width, stored as the string 0.1.
    ''' </summary>
    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)

        txt_pos_jitter_width.Text = "0.1"
    End Sub

    ''' <summary>
    ''' Menu preset that writes the literal text NULL into the jitter height box.
    ''' </summary>
    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)

        txt_pos_jitter_height.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Menu preset for jitter height, stored as the string 0.1.
    ''' </summary>
    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)

        txt_pos_jitter_height.Text = "0.1"
    End Sub

    ''' <summary>
    ''' Menu preset that writes the literal text NULL into the jitter-dodge jitter width box.
    ''' </summary>
    Private Sub MenuItem_Click_10(sender As Object, e As RoutedEventArgs)

        txt_pos_jitterDodge_JitterWidth.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Menu preset for jitter-dodge jitter width, stored as the string 0.4.
    ''' </summary>
    Private Sub MenuItem_Click_11(sender As Object, e As RoutedEventArgs)

        txt_pos_jitterDodge_JitterWidth.Text = "0.4"
    End Sub

    ''' <summary>
    ''' Menu preset that writes the literal text NULL into the jitter-dodge jitter height box, whose
    ''' name keeps the spelling Heigth.
    ''' </summary>
    Private Sub MenuItem_Click_12(sender As Object, e As RoutedEventArgs)

        txt_pos_jitterDodge_JitterHeigth.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Menu preset for jitter-dodge jitter height, stored as the string 0.
    ''' </summary>
    Private Sub MenuItem_Click_13(sender As Object, e As RoutedEventArgs)

        txt_pos_jitterDodge_JitterHeigth.Text = "0"
    End Sub

    ''' <summary>
    ''' Menu preset that writes the literal text NULL into the jitter-dodge dodge width box.
    ''' </summary>
    Private Sub MenuItem_Click_14(sender As Object, e As RoutedEventArgs)

        txt_pos_jitterDodge_DodgeWidth.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Menu preset for jitter-dodge dodge width, stored as the string 0.75.
    ''' </summary>
    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)

        txt_pos_jitterDodge_DodgeWidth.Text = "0.75"
    End Sub

    ''' <summary>
    ''' Stores the chosen position name and redraws the fields. It is skipped while firstLoad is
    ''' True, because the Loaded handler sets SelectedIndex to show the stored position, and that
    ''' must not be written back before loading ends. It also assumes objs.position is not Nothing.
    ''' </summary>
    Private Sub cb_pos_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If firstLoad = False Then
            ' The items are ComboBoxItem objects, and one whose Content is empty means no
            ' position. Clearing the name makes RefreshGUI take its "" case and collapse every
            ' position field.
            If CType(sender.SelectedItem, ComboBoxItem).Content = "" Then
                objs.position.position = ""
                RefreshGUI()
            Else

                ' ComboBoxItem.ToString returns the type name, a colon, a space and the content.
                ' For the item "dodge" the text is "System.Windows.Controls.ComboBoxItem: dodge",
                ' element 1 after the split is " dodge", and Trim gives "dodge". Content that
                ' itself holds a colon would be cut at that colon.
                objs.position.position = cb_pos.SelectedItem.ToString.Split(":")(1).Trim

                RefreshGUI()
            End If

        End If
    End Sub

    ''' <summary>
    ''' True until the first Loaded pass ends. Loaded can fire again when the control re-enters a
    ''' visual tree, so this flag keeps the list building and the initial selection to a single run.
    ''' It also mutes both combo handlers during that run.
    ''' </summary>
    Private firstLoad As Boolean = True
    ''' <summary>
    ''' Fills the stat combo, then reflects the stored position and values into the controls. This
    ''' order matters: cb_Stat must already hold its items when RefreshGUI selects objs.stat at its
    ''' end.
    ''' </summary>
    Private Sub c_Stat_Pos_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            ' The empty first entry lets the user clear the stat. After Sort it stays first,
            ' because the empty string sorts before any non-empty one.
            Dim myStats As New Generic.List(Of String)
            myStats.Add("")
            myStats.Add("identity")
            myStats.Add("bin")
            myStats.Add("bin2d")
            myStats.Add("bindot")
            myStats.Add("binhex")
            myStats.Add("boxplot")
            myStats.Add("contour")
            myStats.Add("count")
            myStats.Add("density")
            myStats.Add("density_2d")
            myStats.Add("ecdf")
            myStats.Add("ellipse")
            myStats.Add("qq")
            myStats.Add("quantile")
            myStats.Add("smooth")
            myStats.Add("spoke")
            myStats.Add("sum")
            myStats.Add("summary")
            myStats.Add("summary_bin")
            myStats.Add("summary_hex")
            myStats.Add("summary2d")
            myStats.Add("unique")
            myStats.Add("ydensity")
            myStats.Add("cor")
            myStats.Add("chull")
            myStats.Add("compare_means")
            myStats.Add("mean")
            myStats.Add("stars")
            myStats.Add("density_ridges")
            myStats.Add("binline")
            myStats.Add("mosaic")
            myStats.Add("xspline")
            myStats.Add("bkde")
            myStats.Add("bkde2d")
            myStats.Add("ash")
            myStats.Add("stepribbon")
            myStats.Add("valleys")
            myStats.Add("peaks")
            myStats.Add("poly_eq")
            myStats.Add("dens2d_filter")
            myStats.Add("dens2d_filter_g")
            myStats.Add("fit_deviations")

            myStats.Add("horizon")

            myStats.Add("pp_band")
            myStats.Add("pp_line")
            myStats.Add("pp_point")

            myStats.Add("qq_band")
            myStats.Add("qq_line")
            myStats.Add("qq_point")

            myStats.Add("arc")
            myStats.Add("arc_bar")
            myStats.Add("bezier")
            myStats.Add("bspline")
            myStats.Add("bspline_closed")
            myStats.Add("circle")

            myStats.Add("sina")
            myStats.Add("delaunay_tile")
            myStats.Add("voronoi_tile")
            myStats.Add("delvor_summary")
            myStats.Add("fivenumber")

            ' Sorting puts the names in order in the combo. The matching in
            ' GetCalculatedStatValues is by name, so the order here has no effect on which names
            ' are offered.
            myStats.Sort()
            ' The items are plain strings, so SelectedItem is a String. That is why the stat
            ' handlers compare and assign SelectedItem directly, while cb_pos has to parse
            ' ComboBoxItem text.
            cb_Stat.ItemsSource = myStats

            ' With no position object, RefreshGUI is not called here, so the fields keep their
            ' XAML visibility and the stat combo gets no selection from objs.
            If IsNothing(objs.position) = False Then

                ' An empty stored position leaves cb_pos at its default index, and RefreshGUI then
                ' uses its "" case.
                If objs.position.position <> "" Then


                    ' The indices assume cb_pos lists the empty item at 0, then identity, dodge,
                    ' stack, fill, nudge, jitter and jitterdodge at 1 through 7. A stored name not
                    ' listed here leaves the selection unchanged, while the reverse direction in
                    ' cb_pos_SelectionChanged reads the item text instead.
                    Select Case objs.position.position
                        Case "identity"
                            cb_pos.SelectedIndex = 1
                        Case "dodge"
                            cb_pos.SelectedIndex = 2
                        Case "stack"
                            cb_pos.SelectedIndex = 3
                        Case "fill"
                            cb_pos.SelectedIndex = 4
                        Case "nudge"
                            cb_pos.SelectedIndex = 5
                        Case "jitter"
                            cb_pos.SelectedIndex = 6
                        Case "jitterdodge"
                            cb_pos.SelectedIndex = 7

                    End Select

                End If

                ' This runs while firstLoad is still True, so the stat selection made inside
                ' RefreshGUI neither writes objs.stat nor raises StatChanged. The text boxes it
                ' fills do fire their TextChanged handlers, which store the same strings back into
                ' objs.position.
                RefreshGUI()

            End If

            ' Cleared only after everything above has run, so the combo handlers begin writing
            ' user edits from here on.
            firstLoad = False


        End If

    End Sub

    ''' <summary>
    ''' Public so the host can call it again after changing objs or IsPositionVisible. The steps run
    ''' in this order: rebuild the stat names, hide the stat controls for geom_col, set the position
    ''' field visibility, apply the IsPositionVisible override, copy the stored strings into the
    ''' boxes, and select the stored stat. It needs objs.position to be non-null, since the Select
    ''' below dereferences it without a check.
    ''' </summary>
    Public Sub RefreshGUI()


        ' Called first so calculatedValues matches objs.stat before any handler that fires during
        ' the refresh reads it.
        GetCalculatedStatValues()

        ' Requires objs to expose a Text member. The stat controls are collapsed here, and nothing
        ' in this control sets them back to Visible, so once hidden they stay hidden for this
        ' instance.
        If objs.Text = "geom_col" Then
            'stat is bugged in geom_col
            img_stat.Visibility = Windows.Visibility.Collapsed
            cb_Stat.Visibility = Windows.Visibility.Collapsed
            lbl_stat.Visibility = Windows.Visibility.Collapsed
        End If


        ' Every case assigns the same group of label, text box and image controls, so the result
        ' does not depend on what was shown before. A position name not listed here changes no
        ' visibility and keeps the previous layout. The stack and fill reverse controls have no
        ' text box, because each label is itself the check box.
        Select Case objs.position.position

            ' Identity takes no parameters, so every position field is collapsed, the same as the
            ' "" case at the end.
            Case "identity"
                'positional adjustments


                'If identity, just leave the points
                lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                txt_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                img_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                img_pos_Jitter_height.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                img_pos_jitter_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                txt_pos_Nudge_x.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_y.Visibility = Windows.Visibility.Collapsed
                txt_posnudge_y.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_y.Visibility = Windows.Visibility.Collapsed

                lbl_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed


                lbl_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed

            ' Only the three dodge width controls are shown.
            Case "dodge"
                'shift the points side by side

                lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Visible
                txt_pos_Dodge_Width.Visibility = Windows.Visibility.Visible
                img_pos_Dodge_Width.Visibility = Windows.Visibility.Visible
                lbl_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                img_pos_Jitter_height.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                img_pos_jitter_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                txt_pos_Nudge_x.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_y.Visibility = Windows.Visibility.Collapsed
                txt_posnudge_y.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_y.Visibility = Windows.Visibility.Collapsed

                lbl_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed


                lbl_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed

            ' Shows the stack vjust label, image and box, plus the stack reverse check box and its
            ' image.
            Case "stack"

                lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                txt_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                img_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                img_pos_Jitter_height.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                img_pos_jitter_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                txt_pos_Nudge_x.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_y.Visibility = Windows.Visibility.Collapsed
                txt_posnudge_y.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_y.Visibility = Windows.Visibility.Collapsed

                lbl_pos_stack_vjust.Visibility = Windows.Visibility.Visible
                img_pos_stack_vjust.Visibility = Windows.Visibility.Visible
                txt_pos_stack_vjust.Visibility = Windows.Visibility.Visible
                lbl_pos_stack_reverse.Visibility = Windows.Visibility.Visible
                img_pos_stack_reverse.Visibility = Windows.Visibility.Visible


                lbl_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed

            ' Same layout as stack, but for the separate fill vjust and fill reverse controls.
            Case "fill"

                lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                txt_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                img_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                img_pos_Jitter_height.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                img_pos_jitter_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                txt_pos_Nudge_x.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_y.Visibility = Windows.Visibility.Collapsed
                txt_posnudge_y.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_y.Visibility = Windows.Visibility.Collapsed

                lbl_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed


                lbl_pos_fill_vjust.Visibility = Windows.Visibility.Visible
                img_pos_fill_vjust.Visibility = Windows.Visibility.Visible
                txt_pos_fill_vjust.Visibility = Windows.Visibility.Visible
                lbl_pos_fill_reverse.Visibility = Windows.Visibility.Visible
                img_pos_fill_reverse.Visibility = Windows.Visibility.Visible

            ' Shows both the nudge x and nudge y controls.
            Case "nudge"

                lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                txt_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                img_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                img_pos_Jitter_height.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                img_pos_jitter_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_x.Visibility = Windows.Visibility.Visible
                txt_pos_Nudge_x.Visibility = Windows.Visibility.Visible
                img_pos_nudge_x.Visibility = Windows.Visibility.Visible
                lbl_pos_nudge_y.Visibility = Windows.Visibility.Visible
                txt_posnudge_y.Visibility = Windows.Visibility.Visible
                img_pos_nudge_y.Visibility = Windows.Visibility.Visible

                lbl_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed


                lbl_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed

            ' Shows the jitter height and jitter width controls. These are separate from the
            ' jitter-dodge fields, which keep their own values.
            Case "jitter"

                lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                txt_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                img_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_height.Visibility = Windows.Visibility.Visible
                txt_pos_jitter_height.Visibility = Windows.Visibility.Visible
                img_pos_Jitter_height.Visibility = Windows.Visibility.Visible
                lbl_pos_jitter_width.Visibility = Windows.Visibility.Visible
                txt_pos_jitter_width.Visibility = Windows.Visibility.Visible
                img_pos_jitter_Width.Visibility = Windows.Visibility.Visible
                lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                txt_pos_Nudge_x.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_y.Visibility = Windows.Visibility.Collapsed
                txt_posnudge_y.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_y.Visibility = Windows.Visibility.Collapsed

                lbl_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed


                lbl_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed

            ' Shows the three jitter-dodge fields and keeps the plain dodge width and jitter
            ' fields hidden.
            Case "jitterdodge"

                lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                txt_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                img_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                img_pos_Jitter_height.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                img_pos_jitter_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Visible
                txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Visible
                img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Visible
                lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Visible
                txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Visible
                img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Visible
                lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Visible
                txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Visible
                img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Visible
                lbl_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                txt_pos_Nudge_x.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_y.Visibility = Windows.Visibility.Collapsed
                txt_posnudge_y.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_y.Visibility = Windows.Visibility.Collapsed

                lbl_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed


                lbl_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed


            ' No position is set, so every parameter control is collapsed.
            Case ""


                lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                txt_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                img_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
                img_pos_Jitter_height.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
                img_pos_jitter_Width.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                txt_pos_Nudge_x.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
                lbl_pos_nudge_y.Visibility = Windows.Visibility.Collapsed
                txt_posnudge_y.Visibility = Windows.Visibility.Collapsed
                img_pos_nudge_y.Visibility = Windows.Visibility.Collapsed

                lbl_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed


                lbl_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                txt_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
                lbl_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed
                img_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed

        End Select

        ' Runs after the Select, so it overrides whatever that case showed. It also hides the
        ' position combo itself, its label and its image.
        If IsPositionVisible = False Then
            cb_pos.Visibility = Windows.Visibility.Collapsed
            lbl_pos.Visibility = Windows.Visibility.Collapsed
            img_pos.Visibility = Windows.Visibility.Collapsed

            lbl_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
            txt_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
            img_pos_Dodge_Width.Visibility = Windows.Visibility.Collapsed
            lbl_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
            txt_pos_jitter_height.Visibility = Windows.Visibility.Collapsed
            img_pos_Jitter_height.Visibility = Windows.Visibility.Collapsed
            lbl_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
            txt_pos_jitter_width.Visibility = Windows.Visibility.Collapsed
            img_pos_jitter_Width.Visibility = Windows.Visibility.Collapsed
            lbl_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
            txt_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
            img_pos_jitterDodge_DodgeWidth.Visibility = Windows.Visibility.Collapsed
            lbl_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
            txt_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
            img_pos_jitterDodge_JitterHeigth.Visibility = Windows.Visibility.Collapsed
            lbl_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
            txt_pos_jitterDodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
            img_pos_jitterdodge_JitterWidth.Visibility = Windows.Visibility.Collapsed
            lbl_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
            txt_pos_Nudge_x.Visibility = Windows.Visibility.Collapsed
            img_pos_nudge_x.Visibility = Windows.Visibility.Collapsed
            lbl_pos_nudge_y.Visibility = Windows.Visibility.Collapsed
            txt_posnudge_y.Visibility = Windows.Visibility.Collapsed
            img_pos_nudge_y.Visibility = Windows.Visibility.Collapsed

            lbl_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
            img_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
            txt_pos_stack_vjust.Visibility = Windows.Visibility.Collapsed
            lbl_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed
            img_pos_stack_reverse.Visibility = Windows.Visibility.Collapsed


            lbl_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
            img_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
            txt_pos_fill_vjust.Visibility = Windows.Visibility.Collapsed
            lbl_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed
            img_pos_fill_reverse.Visibility = Windows.Visibility.Collapsed

        End If


        ' Each assignment raises that box's TextChanged handler, which stores the same string back
        ' into objs.position. The boxes keep their values even while collapsed, so switching
        ' positions does not lose them.
        txt_pos_Dodge_Width.Text = objs.position.Pos_Dodge_Width
        txt_pos_jitter_height.Text = objs.position.Pos_Jitter_Heigth
        txt_pos_jitter_width.Text = objs.position.Pos_Jitter_Width
        txt_pos_jitterDodge_DodgeWidth.Text = objs.position.Pos_JitterDodge_DodgeWidth
        txt_pos_jitterDodge_JitterHeigth.Text = objs.position.Pos_JitterDodge_JitterHeigth
        txt_pos_jitterDodge_JitterWidth.Text = objs.position.Pos_JitterDodge_JitterWidth
        txt_pos_Nudge_x.Text = objs.position.Pos_Nudge_x
        txt_posnudge_y.Text = objs.position.Pos_Nudge_y

        txt_pos_stack_vjust.Text = objs.position.Pos_stack_vjust
        txt_pos_fill_vjust.Text = objs.position.Pos_fill_vjust

        ' Only the exact string TRUE checks the box. Setting IsChecked raises Checked or Unchecked
        ' only on a real change, and those handlers then write TRUE or FALSE back. For example, a
        ' stored empty string with the box already checked ends up stored as FALSE.
        If objs.position.Pos_stack_reverse = "TRUE" Then

            lbl_pos_stack_reverse.IsChecked = True
        Else
            lbl_pos_stack_reverse.IsChecked = False
        End If

        ' Same rule as stack reverse, applied to the fill reverse check box and Pos_fill_reverse.
        If objs.position.Pos_fill_reverse = "TRUE" Then

            lbl_pos_fill_reverse.IsChecked = True
        Else
            lbl_pos_fill_reverse.IsChecked = False
        End If


        ' Objects without a stat property get their stat controls hidden, and nothing here shows
        ' them again. Selecting the stored name raises cb_Stat_SelectionChanged only when the
        ' selection actually changes, and that handler writes back only after the first load.
        If objs.GetType().GetProperty("stat") IsNot Nothing Then
            cb_Stat.SelectedItem = objs.stat
        Else
            lbl_stat.Visibility = Windows.Visibility.Collapsed
            cb_Stat.Visibility = Windows.Visibility.Collapsed
            img_stat.Visibility = Windows.Visibility.Collapsed
        End If


    End Sub

    ''' <summary>
    ''' Writes the picked stat into objs.stat, rebuilds calculatedValues, then raises StatChanged,
    ''' so subscribers read names that already match the new stat. It is skipped during the first
    ''' load and for objects without a stat property.
    ''' </summary>
    Private Sub cb_Stat_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then

            If objs.GetType().GetProperty("stat") IsNot Nothing Then

                ' The empty combo entry clears the stat. GetCalculatedStatValues then finds no
                ' case and empties calculatedValues.
                If cb_Stat.SelectedItem = "" Then
                    objs.stat = ""
                Else
                    objs.stat = cb_Stat.SelectedItem
                End If
                GetCalculatedStatValues()
                RaiseEvent StatChanged(Me, e)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the raw text with no parsing, so any string, including NULL or a non-number, is
    ''' stored as typed. It fires on every keystroke and also when RefreshGUI or a menu preset sets
    ''' the text.
    ''' </summary>
    Private Sub txt_pos_Dodge_Width_TextChanged(sender As Object, e As TextChangedEventArgs)

        If Not IsNothing(objs.position) Then

            objs.position.Pos_Dodge_Width = txt_pos_Dodge_Width.Text
        End If

    End Sub

    ''' <summary>
    ''' Stores the nudge x text as typed. The Nothing check lets this run safely before a position
    ''' object exists.
    ''' </summary>
    Private Sub txt_pos_Nudge_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(objs.position) Then
            objs.position.Pos_Nudge_x = txt_pos_Nudge_x.Text
        End If

    End Sub

    ''' <summary>
    ''' Stores the nudge y text as typed into Pos_Nudge_y.
    ''' </summary>
    Private Sub txt_posnudge_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(objs.position) Then

            objs.position.Pos_Nudge_y = txt_posnudge_y.Text
        End If

    End Sub

    ''' <summary>
    ''' Stores the plain jitter width. The jitter-dodge jitter width is a separate property with its
    ''' own box.
    ''' </summary>
    Private Sub txt_pos_jitter_width_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(objs.position) Then
            objs.position.Pos_Jitter_Width = txt_pos_jitter_width.Text
        End If

    End Sub

    ''' <summary>
    ''' Stores into Pos_Jitter_Heigth, spelled that way on objs.position, so a rename on either side
    ''' breaks only at run time.
    ''' </summary>
    Private Sub txt_pos_jitter_height_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(objs.position) Then
            objs.position.Pos_Jitter_Heigth = txt_pos_jitter_height.Text
        End If

    End Sub

    ''' <summary>
    ''' Stores the jitter-dodge jitter width text as typed.
    ''' </summary>
    Private Sub txt_pos_jitterDodge_JitterWidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(objs.position) Then
            objs.position.Pos_JitterDodge_JitterWidth = txt_pos_jitterDodge_JitterWidth.Text
        End If
    End Sub

    ''' <summary>
    ''' Stores into Pos_JitterDodge_JitterHeigth, which uses the same Heigth spelling as the box
    ''' name.
    ''' </summary>
    Private Sub txt_pos_jitterDodge_JitterHeigth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(objs.position) Then
            objs.position.Pos_JitterDodge_JitterHeigth = txt_pos_jitterDodge_JitterHeigth.Text
        End If
    End Sub

    ''' <summary>
    ''' Stores the jitter-dodge dodge width, which is kept apart from the plain dodge width.
    ''' </summary>
    Private Sub txt_pos_jitterDodge_DodgeWidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(objs.position) Then
            objs.position.Pos_JitterDodge_DodgeWidth = txt_pos_jitterDodge_DodgeWidth.Text
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter in a box this handler is attached to runs the plot through the main window's
    ''' plot definition, passing Nothing for both arguments. It requires My.Application.MainWindow
    ''' to be of type MainWindow, or the cast throws. Because it fires on key release, the text
    ''' edits have already been stored by then.
    ''' </summary>
    Private Sub txt_pos_Dodge_Width_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Stores the stack vjust text as typed into Pos_stack_vjust.
    ''' </summary>
    Private Sub txt_pos_stack_vjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not IsNothing(objs.position) Then
            objs.position.Pos_stack_vjust = txt_pos_stack_vjust.Text
        End If
    End Sub

    ''' <summary>
    ''' Unlike the fixed presets above, the value comes from the clicked menu item's Tag, read
    ''' late-bound, so each menu item carries its own vjust text.
    ''' </summary>
    Private Sub MenuItem_Click_16(sender As Object, e As RoutedEventArgs)
        txt_pos_stack_vjust.Text = sender.Tag
    End Sub

    ''' <summary>
    ''' Stores the string TRUE, the only value that RefreshGUI treats as checked.
    ''' </summary>
    Private Sub lbl_pos_stack_reverse_Checked(sender As Object, e As RoutedEventArgs)
        If IsNothing(objs.position) = False Then
            objs.position.Pos_stack_reverse = "TRUE"
        End If

    End Sub

    ''' <summary>
    ''' Stores the string FALSE, not an empty value, when the box is cleared.
    ''' </summary>
    Private Sub lbl_pos_stack_reverse_Unchecked(sender As Object, e As RoutedEventArgs)
        If IsNothing(objs.position) = False Then
            objs.position.Pos_stack_reverse = "FALSE"
        End If

    End Sub

    ''' <summary>
    ''' Fill counterpart of MenuItem_Click_16: the clicked item's Tag becomes the fill vjust text.
    ''' </summary>
    Private Sub MenuItem_Click_17(sender As Object, e As RoutedEventArgs)
        txt_pos_fill_vjust.Text = sender.Tag
    End Sub

    ''' <summary>
    ''' Stores the string TRUE for fill reverse, matching the test in RefreshGUI.
    ''' </summary>
    Private Sub lbl_pos_fill_reverse_Checked(sender As Object, e As RoutedEventArgs)
        If IsNothing(objs.position) = False Then
            objs.position.Pos_fill_reverse = "TRUE"
        End If
    End Sub

    ''' <summary>
    ''' Stores the string FALSE for fill reverse when the box is cleared.
    ''' </summary>
    Private Sub lbl_pos_fill_reverse_Unchecked(sender As Object, e As RoutedEventArgs)
        If IsNothing(objs.position) = False Then
            objs.position.Pos_fill_reverse = "FALSE"
        End If
    End Sub

    ''' <summary>
    ''' Stores the fill vjust text as typed. It is kept apart from the stack vjust, so each position
    ''' keeps its own value.
    ''' </summary>
    Private Sub txt_pos_fill_vjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If IsNothing(objs.position) = False Then
            objs.position.Pos_fill_vjust = txt_pos_fill_vjust.Text
        End If
    End Sub
End Class
