' Edits the settings of one continuous x or y scale object through text boxes and a position combo
' box. Loaded copies the object's values into the controls once, then TextChanged and
' SelectionChanged handlers write each edit back to the object. Context-menu handlers fill a text
' box with a preset R expression; because that raises TextChanged, the preset reaches the object
' through the same path. The shared firstLoad flag keeps the handlers from writing back while the
' controls are first filled in.
Imports System.Windows
Imports System.Windows.Controls

Class prop_scale_x_continuous_trans
    ''' <summary>
    ''' Late-bound, so each member such as name, breaks or position is resolved by name at run time.
    ''' It must be set before Loaded runs, or the first property read fails.
    ''' </summary>
    Public CurrentObject As Object
    ''' <summary>
    ''' Stays True until Loaded has filled every control, and then gates all write-back handlers.
    ''' </summary>
    Dim firstLoad As Boolean = True
    ''' <summary>
    ''' Loaded can fire more than once, for example when the page is shown again, but the flag makes
    ''' the controls fill only on the first time.
    ''' </summary>
    Private Sub prop_scale_x_continuous_trans_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then

            ' Each assignment raises the box's TextChanged, and the handler ignores it because
            ' firstLoad is still True. Otherwise a box filled early could write a value to the
            ' object before the later boxes are set.
            txt_name.Text = CurrentObject.name
            txt_breaks.Text = CurrentObject.breaks
            txt_minorbreaks.Text = CurrentObject.minor_breaks
            txt_labels.Text = CurrentObject.labels
            txt_limits.Text = CurrentObject.limits
            txt_expand.Text = CurrentObject.expand
            txt_na_value.Text = CurrentObject.na_value
            txt_oob.Text = CurrentObject.oob
            Dim al As New List(Of String)
            ' For the three x scale types the choices are top and bottom. Any stored position
            ' other than "top", such as "bottom" or an empty string, selects index 1, "bottom".
            If CurrentObject.GetType Is GetType(DataClass.scale_x_log10) Or CurrentObject.GetType Is GetType(DataClass.scale_x_reverse) Or CurrentObject.GetType Is GetType(DataClass.scale_x_sqrt) Then
                al.Add("top")
                al.Add("bottom")
                cb_position.ItemsSource = al
                If CurrentObject.position = "top" Then
                    cb_position.SelectedIndex = 0
                Else
                    cb_position.SelectedIndex = 1
                End If
            ElseIf CurrentObject.GetType Is GetType(DataClass.scale_y_log10) Or CurrentObject.GetType Is GetType(DataClass.scale_y_reverse) Or CurrentObject.GetType Is GetType(DataClass.scale_y_sqrt) Then
                al.Add("left")
                al.Add("right")
                cb_position.ItemsSource = al
                If CurrentObject.position = "right" Then
                    cb_position.SelectedIndex = 1
                Else
                    cb_position.SelectedIndex = 0
                End If
            End If

            txt_sec_axis.Text = CurrentObject.sec_axis
            ' This must be the last step. If the flag cleared earlier, the controls filled after
            ' it would push their values back to the object as new edits.
            firstLoad = False
        End If


    End Sub

    ''' <summary>
    ''' Pressing Enter in a box re-runs the plot through the main window's plot definition. Both
    ''' arguments are passed as Nothing, so the click handler gets no sender or event args.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = System.Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Each TextChanged handler copies the box's text to the matching object member as-is, so the
    ''' object holds the raw R expression text.
    ''' </summary>
    Private Sub txt_minorbreaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.minor_breaks = txt_minorbreaks.Text
        End If
    End Sub

    Private Sub txt_na_value_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.na_value = txt_na_value.Text
        End If
    End Sub

    Private Sub txt_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.name = txt_name.Text
        End If
    End Sub

    Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.breaks = txt_breaks.Text
        End If
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.labels = txt_labels.Text
        End If
    End Sub

    Private Sub txt_limits_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.limits = txt_limits.Text
        End If
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.expand = txt_expand.Text
        End If
    End Sub


    ''' <summary>
    ''' Preset handlers only set Text. The write to the object happens in the TextChanged handler,
    ''' so choosing this item after load stores "NULL" in breaks.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "waiver()"

    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "seq(from=0,to=100, by=10)"
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "seq(from=0,to=100, length.out=7)"

    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        ' The scales helper builds a breaks function, and the trailing (c(1, 100)) calls it on
        ' that range.
        txt_breaks.Text = "scales::trans_breaks(function(x) 1 / x, function(x) 1 / x)(c(1, 100))"

    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(12,22,55)"
    End Sub

    Private Sub txt_oob_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.oob = txt_oob.Text
        End If
    End Sub

    ''' <summary>
    ''' Same presets as for breaks, but these go into the minor breaks box.
    ''' </summary>
    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_minorbreaks.Text = "NULL"

    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        txt_minorbreaks.Text = "waiver()"

    End Sub

    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        txt_minorbreaks.Text = "c(12,22,55)"
    End Sub

    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        txt_minorbreaks.Text = "seq(from=0,to=100, by=10)"

    End Sub

    Private Sub MenuItem_Click_10(sender As Object, e As RoutedEventArgs)
        txt_minorbreaks.Text = "seq(from=0,to=100, length.out=7)"

    End Sub

    Private Sub MenuItem_Click_11(sender As Object, e As RoutedEventArgs)
        txt_minorbreaks.Text = "scales::trans_breaks(function(x) 1 / x, function(x) 1 / x)(c(1, 100))"

    End Sub

    Private Sub MenuItem_Click_12(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_13(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "waiver()"
    End Sub

    Private Sub MenuItem_Click_14(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "c(12,22,55)"
    End Sub

    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)
        ' Doubled quotes in the VB literal become single quotes, so the box shows c("A","B","C").
        txt_labels.Text = "c(""A"",""B"",""C"")"
    End Sub

    Private Sub MenuItem_Click_16(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "scales::comma_format()"

    End Sub

    Private Sub MenuItem_Click_17(sender As Object, e As RoutedEventArgs)
        ' Doubled quotes again, so the box text has prefix="$", suffix="" and big.mark = ",".
        txt_labels.Text = "scales::dollar_format(prefix=""$"", suffix="""", largest_with_cents = 1e+05, big.mark = "","", negative_parens = FALSE)"
    End Sub

    Private Sub MenuItem_Click_18(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "scales::math_format(expr=10^.x)"

    End Sub

    Private Sub MenuItem_Click_19(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "scales::ordinal_format()"
    End Sub

    Private Sub MenuItem_Click_20(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "scales::percent_format()"
    End Sub

    Private Sub MenuItem_Click_21(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "scales::scientific_format(digits=3)"
    End Sub

    Private Sub MenuItem_Click_22(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "scales::unit_format(unit = ""m"", scale = 1, sep = """")"

    End Sub

    ''' <summary>
    ''' NA in a limits vector leaves that end open. For example, c(0,NA) fixes only the lower limit
    ''' at 0.
    ''' </summary>
    Private Sub MenuItem_Click_23(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_24(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(0,100)"
    End Sub

    Private Sub MenuItem_Click_25(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(0,NA)"

    End Sub

    Private Sub MenuItem_Click_26(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(NA,100)"

    End Sub

    Private Sub MenuItem_Click_27(sender As Object, e As RoutedEventArgs)
        ' This is a two-number expand vector passed to R as typed.
        txt_expand.Text = "c(0.05, 0)"
    End Sub

    ''' <summary>
    ''' These are the scales out-of-bounds handlers for values outside the limits.
    ''' </summary>
    Private Sub MenuItem_Click_28(sender As Object, e As RoutedEventArgs)
        txt_oob.Text = "scales::squish"

    End Sub

    Private Sub MenuItem_Click_29(sender As Object, e As RoutedEventArgs)
        txt_oob.Text = "scales::rescale_none"

    End Sub

    Private Sub MenuItem_Click_30(sender As Object, e As RoutedEventArgs)
        txt_oob.Text = "scales::discard"
    End Sub


    ''' <summary>
    ''' This also fires when Loaded sets SelectedIndex, so the guard stops that from writing. After
    ''' load, the selected string ("top", "bottom", "left" or "right") is assigned to position.
    ''' </summary>
    Private Sub cb_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.position = cb_position.SelectedItem
        End If
    End Sub

    Private Sub txt_sec_axis_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.sec_axis = txt_sec_axis.Text
        End If
    End Sub

    ''' <summary>
    ''' dup_axis() mirrors the primary axis. The next preset builds a secondary axis shifted by the
    ''' formula ~.+10.
    ''' </summary>
    Private Sub MenuItem_Click_33(sender As Object, e As RoutedEventArgs)
        txt_sec_axis.Text = "dup_axis()"
    End Sub

    Private Sub MenuItem_Click_34(sender As Object, e As RoutedEventArgs)
        txt_sec_axis.Text = "sec_axis(trans= ~.+10, name=waiver(), breaks=waiver(), labels=waiver())"
    End Sub
End Class
