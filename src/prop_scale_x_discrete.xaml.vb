' A WPF property panel that edits a discrete-axis scale object, held late-bound in CurrentObject,
' which may be an x or a y discrete scale. On its first Loaded event the panel copies the object's
' fields into the text boxes, the position combo and the check boxes, then clears firstLoad. After
' that, each TextChanged, Checked, Unchecked and SelectionChanged handler writes its control's
' value straight back to the object. The menu handlers only put preset text into a box, so the
' value reaches the object through that box's TextChanged handler. CurrentObject has to be
' assigned before the panel loads, because Loaded reads it at once.
Imports System.Windows
Imports System.Windows.Controls

Class prop_scale_x_discrete
    Public CurrentObject As Object
    ''' <summary>
    ''' Stays True until the first Loaded has filled every control. While it is True the change
    ''' handlers do nothing, so filling the controls does not echo values back to the object. A
    ''' later Loaded event, for example after the panel is re-added, skips the refill and keeps the
    ''' user's edits.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_x_discrete_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_name.Text = CurrentObject.name
            txt_breaks.Text = CurrentObject.breaks
            txt_labels.Text = CurrentObject.labels
            txt_limits.Text = CurrentObject.limits
            txt_expand.Text = CurrentObject.expand

            Dim s As New List(Of String)
            ' The check compares exact types, so a subclass of either scale matches neither branch
            ' and the combo gets no items.
            If CurrentObject.GetType Is GetType(DataClass.scale_x_discrete) Then
                s.Add("top")
                s.Add("bottom")
                cb_position.ItemsSource = s
                ' Any position other than "top", including an empty one, selects index 1, which is
                ' bottom.
                If CurrentObject.position = "top" Then
                    cb_position.SelectedIndex = 0
                Else
                    cb_position.SelectedIndex = 1
                End If
            ElseIf CurrentObject.GetType Is GetType(DataClass.scale_y_discrete) Then
                s.Add("left")
                s.Add("right")
                cb_position.ItemsSource = s
                ' Only "right" selects index 1; any other value falls back to index 0, which is
                ' left.
                If CurrentObject.position = "right" Then
                    cb_position.SelectedIndex = 1
                Else
                    cb_position.SelectedIndex = 0
                End If
            End If

            ' A value not equal to True leaves the box unchecked.
            If (CurrentObject.na_translate = True) Then
                cb_na_translate.IsChecked = True
            Else
                cb_na_translate.IsChecked = False
            End If
            If (CurrentObject.drop = True) Then
                cb_drop.IsChecked = True
            Else
                cb_drop.IsChecked = False
            End If
            txt_na_value.Text = CurrentObject.na_value
            ' This is cleared last so that none of the assignments above trigger a write-back.
            firstLoad = False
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
    ''' <summary>
    ''' Pressing Enter runs the plot by calling the main window's button handler with Nothing
    ''' arguments, which assumes the application's main window is a MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The presets are R expressions stored as plain text; the object receives them as strings
        ' through txt_breaks_TextChanged.
        txt_breaks.Text = "NULL"
    End Sub
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(""A"",""B"",""C"")"
    End Sub
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "waiver()"
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.labels = txt_labels.Text
        End If
    End Sub
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "NULL"
    End Sub
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "waiver()"
    End Sub
    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "c(""A"",""B"",""C"")"
    End Sub
    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        ' A named vector maps each break to its own label, for example "A" to "Case A".
        txt_labels.Text = "c(""A""=""Case A"", ""B""=""Case B"")"
    End Sub

    Private Sub txt_limits_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.limits = txt_limits.Text
        End If
    End Sub
    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(""A"",""C"")"
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.expand = txt_expand.Text
        End If
    End Sub
    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        txt_expand.Text = "c(0,0.6)"
    End Sub

    Private Sub cb_na_translate_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.na_translate = True
        End If
    End Sub
    Private Sub cb_na_translate_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.na_translate = False
        End If
    End Sub
    Private Sub cb_drop_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = True
        End If
    End Sub
    Private Sub cb_drop_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentObject.drop = False
        End If
    End Sub

    Private Sub txt_na_value_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.na_value = txt_na_value.Text
        End If
    End Sub
    Private Sub cb_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            ' SelectedItem is one of the strings from the list built in Loaded, so the position
            ' receives "top", "bottom", "left" or "right".
            CurrentObject.position = cb_position.SelectedItem
        End If
    End Sub
End Class
