' Edits the settings of a date or datetime axis scale held in CurrentObject. The Loaded handler
' copies the object's values into the text boxes and the position combo box once, then clears
' firstLoad. After that, every TextChanged or SelectionChanged handler writes its control's value
' back to one property. Menu item handlers only put preset expressions into a text box, and that
' box's TextChanged handler carries the value to the object. CurrentObject must be assigned before
' the control loads, because all member access on it is late-bound and is resolved at run time.
Imports System.Windows
Imports System.Windows.Controls

Imports System.Windows.Threading


Imports System.Windows.Input


Public Class prop_scale_x_date
    ''' <summary>
    ''' Late-bound scale object; a property missing on the assigned type fails only at run time,
    ''' when Loaded or a handler first touches it.
    ''' </summary>
    Public CurrentObject As Object
    ''' <summary>
    ''' While True, the TextChanged and SelectionChanged handlers ignore events, so filling the
    ''' controls in Loaded does not write back to the object; it also stops a second Loaded event
    ''' from refilling the controls.
    ''' </summary>
    Dim firstLoad As Boolean = True
  
    Private Sub prop_scale_x_date_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_name.Text = CurrentObject.name
            txt_breaks.Text = CurrentObject.breaks
            txt_minorbreaks.Text = CurrentObject.minor_breaks
            txt_lbls.Text = CurrentObject.labels
            txt_labels.Text = CurrentObject.date_labels
            txt_limits.Text = CurrentObject.limits
            txt_expand.Text = CurrentObject.expand
            txt_date_breaks.Text = CurrentObject.date_breaks
            txt_minor_date_breaks.Text = CurrentObject.date_minor_breaks

            

            Dim s_list As New List(Of String)
            ' Only these exact types match, and a subclass would not. For any other type the combo
            ' box gets no items and its selection is left unset.
            If CurrentObject.GetType = GetType(Norvetix.DataClass.scale_x_date) Or CurrentObject.GetType = GetType(Norvetix.DataClass.scale_x_datetime) Then
                s_list.Add("top")
                s_list.Add("bottom")
                cb_position.ItemsSource = s_list
                ' Any stored value other than "top", including an empty one, selects "bottom".
                If CurrentObject.position = "top" Then
                    cb_position.SelectedIndex = 0
                Else
                    cb_position.SelectedIndex = 1
                End If

            ElseIf CurrentObject.GetType = GetType(Norvetix.DataClass.scale_y_date) Or CurrentObject.GetType = GetType(Norvetix.DataClass.scale_y_datetime) Then
                s_list.Add("left")
                s_list.Add("right")
                cb_position.ItemsSource = s_list
                ' Any stored value other than "right", including an empty one, selects "left".
                If CurrentObject.position = "right" Then
                    cb_position.SelectedIndex = 1
                Else
                    cb_position.SelectedIndex = 0
                End If
            End If

            'Hide the time zone option for plain date scales
            If (CurrentObject.GetType = GetType(Norvetix.DataClass.scale_x_date) Or _
                CurrentObject.GetType = GetType(Norvetix.DataClass.scale_y_date)) Then

                ' Only the plain date scales hide the time zone row, so only datetime scales read
                ' timezone from the object.
                img_timezone.Visibility = Windows.Visibility.Collapsed
                lbl_timezone.Visibility = Windows.Visibility.Collapsed
                txt_timezone.Visibility = Windows.Visibility.Collapsed
            Else
                txt_timezone.Text = CurrentObject.timezone
            End If

            ' This must come after the controls are filled, because the SelectedIndex assignments
            ' above raise SelectionChanged. Done earlier, a stored position of "" would be
            ' overwritten with "bottom" just by opening the panel.
            firstLoad = False
        End If

    End Sub

    ''' <summary>
    ''' Pressing Enter reruns the plot through the main window's plot definition, with Nothing
    ''' passed for sender and args. CType throws if the application's main window is not a
    ''' MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
#Region "txt"

    Private Sub txt_minorbreaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.minor_breaks = txt_minorbreaks.Text
        End If
    End Sub
    Private Sub txt_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.name = txt_name.Text
        End If
    End Sub
    Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.breaks = txt_breaks.Text
        End If
    End Sub
    ''' <summary>
    ''' txt_labels feeds date_labels, while txt_lbls further down feeds labels.
    ''' </summary>
    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.date_labels = txt_labels.Text
        End If
    End Sub
    Private Sub txt_limits_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.limits = txt_limits.Text
        End If
    End Sub
    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.expand = txt_expand.Text
        End If
    End Sub
    Private Sub txt_date_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.date_breaks = txt_date_breaks.Text
        End If
    End Sub
    Private Sub txt_minor_date_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.date_minor_breaks = txt_minor_date_breaks.Text
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Presets only set text; the matching TextChanged handler then writes it to CurrentObject,
    ''' just as typing would.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_expand.Text = "c(0.05, 0)"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' The format string is day/month/year, matching the literal dates such as '31/1/2011'.
        txt_limits.Text = "as.Date(c('31/1/2011', '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        ' NA leaves one end of the range open, here the upper limit; the next preset leaves the
        ' lower one open instead.
        txt_limits.Text = "as.Date(c('31/1/2011', NA), format=""%d/%m/%Y"")"
    End Sub
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "as.Date(c(NA, '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub
    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "NULL"
    End Sub
    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "waiver()"
    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        ' The doubled quotes keep literal quote characters in the text, so the box receives
        ' "%Y-%m" including its quotes, as a quoted string.
        txt_labels.Text = """%Y-%m"""
    End Sub
    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = """%Y-%m-%d"""
    End Sub
    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = """%m-%d"""
    End Sub

    Private Sub MenuItem_Click_10(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = """%W"""
    End Sub
    Private Sub MenuItem_Click_11(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = """%j"""
    End Sub
    Private Sub MenuItem_Click_12(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = """%Y-%m-%d %H:%M:%S"""
    End Sub
    Private Sub MenuItem_Click_13(sender As Object, e As RoutedEventArgs)
        ' Opened without a dialog result, so nothing from this window is copied back into the
        ' panel.
        Dim myWin_dateFormats As New win_dateFormats
        myWin_dateFormats.Show()
    End Sub

    Private Sub MenuItem_Click_14(sender As Object, e As RoutedEventArgs)

        ' Tag is read late-bound and compared as text. A tag that matches no case leaves
        ' txt_breaks unchanged.
        Select Case sender.Tag
            Case "NULL"
                txt_breaks.Text = "NULL"
            Case "Default"
                txt_breaks.Text = "waiver()"

            Case "Breaks at"
                ' These presets use year/month/day, unlike the day/month/year limit presets, so
                ' the format string must change along with the dates.
                txt_breaks.Text = "as.Date(c('2015/5/31', '2016/5/31'), format=""%Y/%m/%d"")"
            Case "From - To (step Day)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""day"")"
            Case "From - To (step Month)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""month"")"
            Case "From - To (step Week)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""week"")"
            Case "From - To (step Quarter)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""quarter"")"
            Case "From - To (step Year)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""year"")"
        End Select
    End Sub
    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)
        ' Same tag names and expressions as the major-break presets, applied to the minor-breaks
        ' box.
        Select Case sender.Tag
            Case "NULL"
                txt_minorbreaks.Text = "NULL"
            Case "Default"
                txt_minorbreaks.Text = "waiver()"

            Case "Breaks at"
                txt_minorbreaks.Text = "as.Date(c('2015/5/31', '2016/5/31'), format=""%Y/%m/%d"")"
            Case "From - To (step Day)"
                txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""day"")"
            Case "From - To (step Month)"
                txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""month"")"
            Case "From - To (step Week)"
                txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""week"")"
            Case "From - To (step Quarter)"
                txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""quarter"")"
            Case "From - To (step Year)"
                txt_minorbreaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""year"")"
        End Select
    End Sub
    Private Sub MenuItem_Click_16(sender As Object, e As RoutedEventArgs)
        ' The tag is wrapped in quotes, so a tag of 1 month gives "1 month" with its quotes. A
        ' Nothing tag gives just the two quote characters.
        txt_date_breaks.Text = """" & sender.Tag & """"
    End Sub
    Private Sub MenuItem_Click_17(sender As Object, e As RoutedEventArgs)
        ' Same quoting as above, for the minor date breaks box.
        txt_minor_date_breaks.Text = """" & sender.Tag & """"
    End Sub

    Private Sub txt_lbls_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.labels = txt_lbls.Text
        End If
    End Sub

    Private Sub MenuItem_Click_18(sender As Object, e As RoutedEventArgs)
        txt_lbls.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_19(sender As Object, e As RoutedEventArgs)
        txt_lbls.Text = "waiver()"
    End Sub

    Private Sub MenuItem_Click_20(sender As Object, e As RoutedEventArgs)
        ' Supplies a fixed three-label vector; its length has to match the number of breaks for
        ' the labels to line up.
        txt_lbls.Text = "c(""A"",""B"",""C"")"
    End Sub

 

    Private Sub txt_timezone_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not (firstLoad) Then
            CurrentObject.timezone = txt_timezone.Text
        End If
    End Sub

    Private Sub cb_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not (firstLoad) Then
            ' SelectedItem is one of the strings from s_list, such as "top" or "left", and is
            ' stored as it stands.
            CurrentObject.position = cb_position.SelectedItem
        End If
    End Sub

    Private Sub MenuItem_Click_21(sender As Object, e As RoutedEventArgs)
        Dim _ShowTimeZone As New win_TimeZone
        ' ShowDialog blocks until the window closes. Only when isApply is set is getCode copied
        ' into the box, and txt_timezone_TextChanged then stores it on the object.
        _ShowTimeZone.ShowDialog()
        If _ShowTimeZone.isApply Then
            txt_timezone.Text = _ShowTimeZone.getCode
        End If
    End Sub
End Class
