''' <summary>
''' Edits the settings of a time scale object for a plot: the name, breaks, minor breaks, labels,
''' limits, expand, oob, NA value and axis position. CurrentObject is read and written through late
''' binding, so it must be assigned before the control loads. The Loaded handler fills every field
''' from the object once, and then the change handlers copy each edit straight back to the object.
''' Menu handlers only put R expression templates into the text boxes, so their values reach the
''' object through those same change handlers. Pressing Enter asks the main window's plot definition
''' to run the plot again.
''' </summary>
Class prop_scale_x_time

    ''' <summary>
    ''' Late-bound scale object that is being edited. Its type decides which positions the combo box
    ''' offers: top/bottom for scale_x_time, left/right for scale_y_time.
    ''' </summary>
    Public CurrentObject As Object

    ''' <summary>
    ''' Stays True until the Loaded handler has filled the controls. Setting Text there raises the
    ''' TextChanged handlers, and this flag keeps them from writing those values back to
    ''' CurrentObject. It also stops a second Loaded event from filling the fields again.
    ''' </summary>
    Private firstLoad As Boolean = True

    Private Sub prop_scale_x_time_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then

            txt_name.Text = CurrentObject.name
            txt_breaks.Text = CurrentObject.breaks
            txt_minorbreaks.Text = CurrentObject.minor_breaks
            txt_labels.Text = CurrentObject.labels
            txt_limits.Text = CurrentObject.limits
            txt_expand.Text = CurrentObject.expand
            txt_oob.Text = CurrentObject.oob
            txt_na_value.Text = CurrentObject.na_value


            Dim cblist As New List(Of String)

            ' Selects the x position pair. The SelectedIndex set below is chosen before firstLoad
            ' becomes False, so cb_position_SelectionChanged does not write it back.
            If CurrentObject.GetType = GetType(DataClass.scale_x_time) Or _
                CurrentObject.GetType = GetType(DataClass.scale_x_time) Then

                cblist.Add("top")
                cblist.Add("bottom")
                cb_position.ItemsSource = cblist

                ' Any position other than "top", including an empty one, selects "bottom".
                If CurrentObject.position = "top" Then
                    cb_position.SelectedIndex = 0
                Else
                    cb_position.SelectedIndex = 1
                End If

            ElseIf CurrentObject.GetType = GetType(DataClass.scale_y_time) Or _
                CurrentObject.GetType = GetType(DataClass.scale_y_time) Then

                cblist.Add("left")
                cblist.Add("right")
                cb_position.ItemsSource = cblist

                ' Any value other than "right", including an empty one, selects "left". If the type
                ' matches neither branch, the combo box stays empty.
                If CurrentObject.position = "right" Then
                    cb_position.SelectedIndex = 1
                Else
                    cb_position.SelectedIndex = 0
                End If

            End If

            ' Cleared only after every control holds its starting value, so from now on edits are
            ' copied to CurrentObject.
            firstLoad = False
        End If

    End Sub


    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        ' Enter in a data box reruns the plot. Nothing is passed as sender and event args, so
        ' btn_RunPlot_Click has to work without them.
        If e.Key = System.Windows.Input.Key.Enter Then
            Dim mw As MainWindow
            mw = My.Application.MainWindow
            mw.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Each TextChanged handler below copies its box's text unchanged onto the matching property of
    ''' CurrentObject once loading is over. No check is made that the text is a valid R expression.
    ''' </summary>
    Private Sub txt_minorbreaks_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.minor_breaks = txt_minorbreaks.Text
        End If
    End Sub

    Private Sub txt_name_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.name = txt_name.Text
        End If
    End Sub

    Private Sub txt_breaks_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.breaks = txt_breaks.Text
        End If
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.labels = txt_labels.Text
        End If
    End Sub

    Private Sub txt_limits_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.limits = txt_limits.Text
        End If
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.expand = txt_expand.Text
        End If
    End Sub

    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Setting Text raises the box's TextChanged event, so the object is updated just as it is
        ' when the user types.
        txt_expand.Text = "c(0.05, 0)"
    End Sub

    Private Sub MenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_limits.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_2(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The format string reads the dates day first, so '31/1/2011' is taken as 31 January 2011.
        txt_limits.Text = "as.Date(c('31/1/2011', '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_3(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' NA leaves that end of the limits open, and the next handler does the same for the other
        ' end.
        txt_limits.Text = "as.Date(c('31/1/2011', NA), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_4(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_limits.Text = "as.Date(c(NA, '31/1/2013'), format=""%d/%m/%Y"")"

    End Sub

    Private Sub MenuItem_Click_13(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Opens the date formats window without blocking, so the user can keep editing here while
        ' it is open.
        Dim WDF As New win_dateFormats
        WDF.Show()
    End Sub

    Private Sub MenuItem_Click_14(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim mnuItem
        ' The choice comes from the clicked item's Tag, read through late binding. A Tag that
        ' matches none of the strings leaves txt_breaks unchanged.
        mnuItem = sender.Tag
        If mnuItem = "NULL" Then
            txt_breaks.Text = "NULL"
        ElseIf mnuItem = "Default" Then
            txt_breaks.Text = "waiver()"
        ElseIf mnuItem = "Breaks at" Then
            txt_breaks.Text = "as.Date(c('2015/5/31', '2016/5/31'), format=""%Y/%m/%d"")"
        ElseIf mnuItem = "From - To (step Day)" Then
            ' The seq templates differ only in their last argument. For example, the Tag "From -
            ' To (step Month)" gives a sequence running from 2015/5/31 to 2016/5/31 in steps of
            ' "month".
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""day"")"
        ElseIf mnuItem = "From - To (step Month)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""month"")"
        ElseIf mnuItem = "From - To (step Week)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""week"")"
        ElseIf mnuItem = "From - To (step Quarter)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""quarter"")"
        ElseIf mnuItem = "From - To (step Year)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""year"")"
        End If
    End Sub


    Private Sub MenuItem_Click_15(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim mnuItem
        ' Same Tag mapping as MenuItem_Click_14, but the template goes into txt_minorbreaks, so
        ' the minor breaks get the same set of templates as the main breaks.
        mnuItem = sender.Tag
        If mnuItem = "NULL" Then
            txt_minorbreaks.Text = "NULL"
        ElseIf mnuItem = "Default" Then
            txt_minorbreaks.Text = "waiver()"
        ElseIf mnuItem = "Breaks at" Then
            txt_minorbreaks.Text = "as.Date(c('2015/5/31', '2016/5/31'), format=""%Y/%m/%d"")"
        ElseIf mnuItem = "From - To (step Day)" Then
            txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""day"")"
        ElseIf mnuItem = "From - To (step Month)" Then
            txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""month"")"
        ElseIf mnuItem = "From - To (step Week)" Then
            txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""week"")"
        ElseIf mnuItem = "From - To (step Quarter)" Then
            txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""quarter"")"
        ElseIf mnuItem = "From - To (step Year)" Then
            txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""year"")"
        End If
    End Sub

    ''' <summary>
    ''' Writes the labels property just as txt_labels_TextChanged does, so either handler can be
    ''' attached to the labels box.
    ''' </summary>
    Private Sub txt_lbls_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.labels = txt_labels.Text
        End If
    End Sub


    Private Sub MenuItem_Click_18(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_labels.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_19(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_labels.Text = "waiver()"
    End Sub

    Private Sub MenuItem_Click_20(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Fixed example of three literal labels in R's c() form.
        txt_labels.Text = "c(""A"",""B"",""C"")"
    End Sub

    Private Sub cb_position_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If firstLoad = False Then
            ' SelectedItem is one of the strings placed in cblist during load, so position always
            ' receives one of the two names offered for that axis.
            CurrentObject.position = cb_position.SelectedItem
        End If
    End Sub

    Private Sub txt_oob_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.oob = txt_oob.Text
        End If
    End Sub

    Private Sub txt_na_value_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.na_value = txt_na_value.Text
        End If
    End Sub
End Class
