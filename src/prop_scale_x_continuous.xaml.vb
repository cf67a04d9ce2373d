' Edits the settings of a continuous x or y scale object in a WPF property panel. On the first
' Loaded event it copies the object's string properties into the text boxes and fills the position
' combo box with the pair that suits the object's runtime type, then clears firstLoad. From then
' on, each TextChanged or SelectionChanged handler writes its control's value straight back to the
' same-named member of CurrentObject. The menu item handlers only put a preset R expression into a
' text box, and that box's TextChanged handler then stores it. The Enter-key handler asks the main
' window's plot definition to run the plot again.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class prop_scale_x_continuous
    ''' <summary>
    ''' Must be set before the control loads. Its members are reached by late binding on Object, so
    ''' any name, breaks, position or other member that the object lacks fails only at run time.
    ''' </summary>
    Public CurrentObject As Object
    ''' <summary>
    ''' Stays True until the first Loaded pass has filled every control. While it is True, every
    ''' change handler skips its write-back, so loading values from the object never echoes them
    ''' back into it. Because it is never set back to True, a later Loaded event (for example when
    ''' the panel is re-added to the visual tree) does not reload the controls from the object.
    ''' </summary>
    Private firstLoad As Boolean = True


    Private Sub prop_scale_x_continuous_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If (firstLoad) Then

            txt_name.Text = CurrentObject.name
            txt_breaks.Text = CurrentObject.breaks
            txt_minorbreaks.Text = CurrentObject.minor_breaks
            txt_labels.Text = CurrentObject.labels
            txt_limits.Text = CurrentObject.limits
            txt_expand.Text = CurrentObject.expand
            txt_na_value.Text = CurrentObject.na_value
            txt_trans.Text = CurrentObject.trans
            txt_oob.Text = CurrentObject.oob

            Dim positions As New List(Of String)
            ' The runtime type is compared exactly, so a derived type matches neither branch. For
            ' any other type the combo box stays empty and position is left unread.
            If CurrentObject.GetType = GetType(DataClass.scale_x_continuous) Then
                positions.Add("top")
                positions.Add("bottom")
                cb_position.ItemsSource = positions
                ' Any value other than "top", including an empty one, selects "bottom" at index 1.
                If (CurrentObject.position = "top") Then
                    cb_position.SelectedIndex = 0
                Else
                    cb_position.SelectedIndex = 1
                End If

            ElseIf CurrentObject.GetType = GetType(DataClass.scale_y_continuous) Then
                positions.Add("left")
                positions.Add("right")
                cb_position.ItemsSource = positions
                ' Any value other than "right", including an empty one, selects "left".
                If (CurrentObject.position = "right") Then
                    cb_position.SelectedIndex = 1
                Else
                    cb_position.SelectedIndex = 0
                End If
            End If

            ' Set before the flag is cleared, so its own TextChanged handler does not write the
            ' value back.
            txt_sec_axis.Text = CurrentObject.sec_axis
            ' Must stay after every assignment above. If it were cleared earlier, each Text
            ' assignment and the SelectedIndex change would write the value back into the object
            ' as it is loaded.
            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on key release rather than key press. It passes Nothing for both the sender and the
    ''' event arguments of the plot button's click handler.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            Dim mainWin As MainWindow = CType(My.Application.MainWindow, MainWindow)
            mainWin.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Every TextChanged handler below follows this pattern: it copies the whole text, unchanged
    ''' and unvalidated, into the object member of the same meaning, but only after the first load.
    ''' </summary>
    Private Sub txt_minorbreaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.minor_breaks = txt_minorbreaks.Text
        End If
    End Sub

    Private Sub txt_na_value_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.na_value = txt_na_value.Text
        End If
    End Sub

    Private Sub txt_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.name = txt_name.Text
        End If
    End Sub

    Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.breaks = txt_breaks.Text
        End If
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.labels = txt_labels.Text
        End If
    End Sub

    Private Sub txt_limits_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.limits = txt_limits.Text
        End If
    End Sub


    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.expand = txt_expand.Text
        End If
    End Sub

    ''' <summary>
    ''' Each preset handler sets only the text box. The box's TextChanged handler then stores the
    ''' text, so the presets reach the object only after firstLoad is False.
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
        txt_breaks.Text = "scales::trans_breaks(function(x) 1 / x, function(x) 1 / x)(c(1, 100))"
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(12,22,55)"
    End Sub

    Private Sub txt_oob_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.oob = txt_oob.Text
        End If
    End Sub

    Private Sub txt_trans_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.trans = txt_trans.Text
        End If
    End Sub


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

    ''' <summary>
    ''' The label presets range from a literal vector to the scales formatter functions. The doubled
    ''' quotes in VB produce plain R quotes, for example c("A","B","C").
    ''' </summary>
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
        txt_labels.Text = "c(""A"",""B"",""C"")"
    End Sub

    Private Sub MenuItem_Click_16(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "scales::comma_format()"
    End Sub

    Private Sub MenuItem_Click_17(sender As Object, e As RoutedEventArgs)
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
    ''' In the limits presets, NA leaves one end of the range open, so c(0,NA) fixes only the lower
    ''' bound at 0.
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
        txt_expand.Text = "c(0.05, 0)"

    End Sub

    ''' <summary>
    ''' Out-of-bounds presets name scales functions without calling them, so the text is a function
    ''' reference.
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

    Private Sub MenuItem_Click_31(sender As Object, e As RoutedEventArgs)
        ' Wraps the menu item's Tag in double quotes to form an R string literal. A Tag of log10
        ' becomes the quoted text "log10". Tag is read by late binding on sender.
        txt_trans.Text = """" & sender.Tag & """"
    End Sub

    Private Sub MenuItem_Click_32(sender As Object, e As RoutedEventArgs)
        ' Unlike the handler above, uses the Tag text as it is, so it suits tags that already hold
        ' an R expression.
        txt_trans.Text = sender.Tag
    End Sub

    Private Sub cb_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not firstLoad Then
            ' SelectedItem is one of the two position strings from the list built at load. Changes
            ' caused by setting SelectedIndex during the first load are skipped by the flag.
            CurrentObject.position = cb_position.SelectedItem
        End If
    End Sub

    Private Sub txt_sec_axis_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.sec_axis = txt_sec_axis.Text
        End If
    End Sub

    ''' <summary>
    ''' Secondary axis presets: one duplicates the primary axis, and the other shifts it by 10
    ''' through a formula transform.
    ''' </summary>
    Private Sub MenuItem_Click_33(sender As Object, e As RoutedEventArgs)
        txt_sec_axis.Text = "dup_axis()"
    End Sub

    Private Sub MenuItem_Click_34(sender As Object, e As RoutedEventArgs)
        txt_sec_axis.Text = "sec_axis(trans= ~.+10, name=waiver(), breaks=waiver(), labels=waiver())"
    End Sub
End Class
