' Code-behind for a control that edits one geometry's settings: each text box copies its text into
' the matching field of m_geom, and each paired combo box feeds its chosen item into that text
' box, either replacing the text or, with Right Shift held, appending to it. Check-box handlers
' flip the matching g_isAES_ flag on m_geom and switch the text box between a highlight tint with
' its combo box shown and plain white with the combo box hidden. Every handler except the
' Enter-key one does nothing while FirstLoad is True, so control values set during loading never
' reach m_geom.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Only Enter reacts; any other key leaves the plot untouched. The plot is run the way a button
    ''' click would run it, but with Nothing for both sender and event arguments, so
    ''' btn_RunPlot_Click must not rely on either. Unlike every other handler here, this one ignores
    ''' FirstLoad.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            ' CType throws InvalidCastException if the application's main window is not a
            ' MainWindow, and myPlotDefinition must already be set when Enter is pressed.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

#Region "mapping"

    ''' <summary>
    ''' Copies the whole text into m_geom.group on every change, so the field always mirrors the
    ''' box. The combo box handler below reaches the model only through this handler, because it
    ''' works by setting txt_group.Text.
    ''' </summary>
    Private Sub txt_group_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.group = txt_group.Text
        End If
    End Sub
    ''' <summary>
    ''' Acts as a picker: choosing an item pushes it into txt_group, whose TextChanged then updates
    ''' m_geom.group. A SelectedIndex of -1 means nothing is chosen and is skipped.
    ''' </summary>
    Private Sub cb_group_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_group.SelectedIndex > -1 Then
                ' Only the right Shift key is tested; holding left Shift replaces the text just
                ' like a plain pick.
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    ' Example: with the box holding "a" and item "b" picked while Right Shift is
                    ' down, the text becomes "ab". The Object SelectedItem is turned into a string
                    ' by the & operator.
                    txt_group.Text = txt_group.Text & Me.cb_group.SelectedItem
                Else
                    txt_group.Text = Me.cb_group.SelectedItem
                End If
                ' Clearing the selection lets the same item be picked again, since choosing an
                ' already-selected item raises no SelectionChanged. The reset itself raises
                ' SelectionChanged once more, and the > -1 test above turns that nested call into
                ' a no-op.
                cb_group.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the raw text in m_geom.x without parsing or checking it; an empty box stores an empty
    ''' string.
    ''' </summary>
    Private Sub txt_x_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.x = txt_x.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_x with the same steps as the group picker: replace, or append under Right
    ''' Shift, then reset to -1 so the next pick fires again.
    ''' </summary>
    Private Sub cb_x_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_x.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_x.Text = txt_x.Text & Me.cb_x.SelectedItem
                Else
                    txt_x.Text = Me.cb_x.SelectedItem
                End If
                cb_x.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_xend into m_geom.xend; the paired combo box below writes here only indirectly,
    ''' by setting the text.
    ''' </summary>
    Private Sub txt_xend_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.xend = txt_xend.Text
        End If
    End Sub
    ''' <summary>
    ''' Example: with txt_xend holding "x" and "2" picked without Right Shift, the text becomes "2"
    ''' and m_geom.xend follows through the TextChanged handler above.
    ''' </summary>
    Private Sub cb_xend_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_xend.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_xend.Text = txt_xend.Text & Me.cb_xend.SelectedItem
                Else
                    txt_xend.Text = Me.cb_xend.SelectedItem
                End If
                cb_xend.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_xmax into m_geom.xmax, gated by FirstLoad like every mapping handler.
    ''' </summary>
    Private Sub txt_xmax_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.xmax = txt_xmax.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_xmax; after the -1 reset the combo box shows no selection, so it never
    ''' displays the value in use.
    ''' </summary>
    Private Sub cb_xmax_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_xmax.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_xmax.Text = txt_xmax.Text & Me.cb_xmax.SelectedItem
                Else
                    txt_xmax.Text = Me.cb_xmax.SelectedItem
                End If
                cb_xmax.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_xmin into m_geom.xmin as typed text.
    ''' </summary>
    Private Sub txt_xmin_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.xmin = txt_xmin.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_xmin following the same replace-or-append-then-reset steps.
    ''' </summary>
    Private Sub cb_xmin_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_xmin.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_xmin.Text = txt_xmin.Text & Me.cb_xmin.SelectedItem
                Else
                    txt_xmin.Text = Me.cb_xmin.SelectedItem
                End If
                cb_xmin.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_y into m_geom.y on each change while FirstLoad is False.
    ''' </summary>
    Private Sub txt_y_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.y = txt_y.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_y; each pick raises SelectionChanged twice, once for the choice and once for
    ''' the reset, and only the first changes the text.
    ''' </summary>
    Private Sub cb_y_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_y.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_y.Text = txt_y.Text & Me.cb_y.SelectedItem
                Else
                    txt_y.Text = Me.cb_y.SelectedItem
                End If
                cb_y.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_yend into m_geom.yend.
    ''' </summary>
    Private Sub txt_yend_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.yend = txt_yend.Text
        End If
    End Sub
    Private Sub cb_yend_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_yend.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_yend.Text = txt_yend.Text & Me.cb_yend.SelectedItem
                Else
                    txt_yend.Text = Me.cb_yend.SelectedItem
                End If
                cb_yend.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_ymax into m_geom.ymax.
    ''' </summary>
    Private Sub txt_ymax_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.ymax = txt_ymax.Text
        End If
    End Sub
    Private Sub cb_ymax_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_ymax.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_ymax.Text = txt_ymax.Text & Me.cb_ymax.SelectedItem
                Else
                    txt_ymax.Text = Me.cb_ymax.SelectedItem
                End If
                cb_ymax.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_ymin into m_geom.ymin.
    ''' </summary>
    Private Sub txt_ymin_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.ymin = txt_ymin.Text
        End If
    End Sub
    Private Sub cb_ymin_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_ymin.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_ymin.Text = txt_ymin.Text & Me.cb_ymin.SelectedItem
                Else
                    txt_ymin.Text = Me.cb_ymin.SelectedItem
                End If
                cb_ymin.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_z into m_geom.z.
    ''' </summary>
    Private Sub txt_z_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.z = txt_z.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_z; appending under Right Shift does not add a separator, so the pieces run
    ''' together.
    ''' </summary>
    Private Sub cb_z_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_z.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_z.Text = txt_z.Text & Me.cb_z.SelectedItem
                Else
                    txt_z.Text = Me.cb_z.SelectedItem
                End If
                cb_z.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors txt_xintercept into m_geom.xintercept whether or not the xintercept check box is
    ''' set; the check box controls only the flag and the look.
    ''' </summary>
    Private Sub txt_xintercept_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.xintercept = txt_xintercept.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_xintercept. Its combo box is hidden while the check box is cleared, so in
    ''' practice it is reached only when xintercept is marked as mapped.
    ''' </summary>
    Private Sub cb_xintercept_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_xintercept.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_xintercept.Text = txt_xintercept.Text & Me.cb_xintercept.SelectedItem
                Else
                    txt_xintercept.Text = Me.cb_xintercept.SelectedItem
                End If
                cb_xintercept.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marks xintercept as a mapped aesthetic on m_geom and shows it: the text box takes the
    ''' highlight tint and its combo box of choices appears. While FirstLoad is True nothing
    ''' changes, so flag, tint and combo visibility stay as loading left them.
    ''' </summary>
    Private Sub lbl_xintercept_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_xintercept = True
            ' A new brush is built on each check; ConvertFromString returns Object, hence the
            ' CType to Color before the brush is made.
            txt_xintercept.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_xintercept.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Reverses the Checked handler: flag off, white background, combo box hidden. The text is
    ''' kept, so m_geom.xintercept still holds whatever was typed.
    ''' </summary>
    Private Sub lbl_xintercept_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_xintercept = False
            txt_xintercept.Background = New SolidColorBrush(Colors.White)
            ' Hidden, unlike Collapsed, keeps the combo box's layout space, so the surrounding
            ' controls do not shift when it is toggled.
            cb_xintercept.Visibility = Windows.Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Same toggle for yintercept: flag on, highlight tint, combo box shown.
    ''' </summary>
    Private Sub lbl_yintercept_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_yintercept = True
            txt_yintercept.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_yintercept.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the yintercept flag, returns the box to white and hides its picker; m_geom.yintercept
    ''' keeps its text.
    ''' </summary>
    Private Sub lbl_yintercept_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_yintercept = False
            txt_yintercept.Background = New SolidColorBrush(Colors.White)
            cb_yintercept.Visibility = Windows.Visibility.Hidden
        End If

    End Sub
    ''' <summary>
    ''' Mirrors txt_yintercept into m_geom.yintercept independently of the check box state.
    ''' </summary>
    Private Sub txt_yintercept_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.yintercept = txt_yintercept.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_yintercept, usable only while its combo box is visible.
    ''' </summary>
    Private Sub cb_yintercept_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_yintercept.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_yintercept.Text = txt_yintercept.Text & Me.cb_yintercept.SelectedItem
                Else
                    txt_yintercept.Text = Me.cb_yintercept.SelectedItem
                End If
                cb_yintercept.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle for slope, setting m_geom.g_isAES_slope and showing cb_slope.
    ''' </summary>
    Private Sub lbl_slope_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_slope = True
            txt_slope.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_slope.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the slope flag and hides cb_slope; the typed slope stays in m_geom.slope.
    ''' </summary>
    Private Sub lbl_slope_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_slope = False
            txt_slope.Background = New SolidColorBrush(Colors.White)
            cb_slope.Visibility = Windows.Visibility.Hidden
        End If

    End Sub
    ''' <summary>
    ''' Mirrors txt_slope into m_geom.slope.
    ''' </summary>
    Private Sub txt_slope_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.slope = txt_slope.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_slope with the shared replace-or-append-then-reset steps.
    ''' </summary>
    Private Sub cb_slope_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_slope.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_slope.Text = txt_slope.Text & Me.cb_slope.SelectedItem
                Else
                    txt_slope.Text = Me.cb_slope.SelectedItem
                End If
                cb_slope.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same toggle for intercept, setting m_geom.g_isAES_intercept.
    ''' </summary>
    Private Sub lbl_intercept_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_intercept = True
            txt_intercept.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_intercept.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the intercept flag and hides cb_intercept without touching m_geom.intercept.
    ''' </summary>
    Private Sub lbl_intercept_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_intercept = False
            txt_intercept.Background = New SolidColorBrush(Colors.White)
            cb_intercept.Visibility = Windows.Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Mirrors txt_intercept into m_geom.intercept.
    ''' </summary>
    Private Sub txt_intercept_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.intercept = txt_intercept.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_intercept.
    ''' </summary>
    Private Sub cb_intercept_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_intercept.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_intercept.Text = txt_intercept.Text & Me.cb_intercept.SelectedItem
                Else
                    txt_intercept.Text = Me.cb_intercept.SelectedItem
                End If
                cb_intercept.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle for lower, setting m_geom.g_isAES_lower and showing cb_lower.
    ''' </summary>
    Private Sub lbl_lower_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_lower = True
            txt_lower.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_lower.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the lower flag, whitens txt_lower and hides cb_lower.
    ''' </summary>
    Private Sub lbl_lower_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_lower = False
            txt_lower.Background = New SolidColorBrush(Colors.White)
            cb_lower.Visibility = Windows.Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Mirrors txt_lower into m_geom.lower.
    ''' </summary>
    Private Sub txt_lower_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.lower = txt_lower.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_lower.
    ''' </summary>
    Private Sub cb_lower_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_lower.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_lower.Text = txt_lower.Text & Me.cb_lower.SelectedItem
                Else
                    txt_lower.Text = Me.cb_lower.SelectedItem
                End If
                cb_lower.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle for middle, setting m_geom.g_isAES_middle.
    ''' </summary>
    Private Sub lbl_middle_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_middle = True
            txt_middle.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_middle.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the middle flag and hides cb_middle; the text stays in m_geom.middle.
    ''' </summary>
    Private Sub lbl_middle_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_middle = False
            txt_middle.Background = New SolidColorBrush(Colors.White)
            cb_middle.Visibility = Windows.Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Mirrors txt_middle into m_geom.middle.
    ''' </summary>
    Private Sub txt_middle_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.middle = txt_middle.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_middle.
    ''' </summary>
    Private Sub cb_middle_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_middle.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_middle.Text = txt_middle.Text & Me.cb_middle.SelectedItem
                Else
                    txt_middle.Text = Me.cb_middle.SelectedItem
                End If
                cb_middle.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle for upper, setting m_geom.g_isAES_upper.
    ''' </summary>
    Private Sub lbl_upper_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_upper = True
            txt_upper.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_upper.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the upper flag and hides cb_upper.
    ''' </summary>
    Private Sub lbl_upper_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_upper = False
            txt_upper.Background = New SolidColorBrush(Colors.White)
            cb_upper.Visibility = Windows.Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Mirrors txt_upper into m_geom.upper.
    ''' </summary>
    Private Sub txt_upper_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.upper = txt_upper.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_upper; like every picker here, it gates on FirstLoad before checking the
    ''' selection.
    ''' </summary>
    Private Sub cb_upper_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_upper.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_upper.Text = txt_upper.Text & Me.cb_upper.SelectedItem
                Else
                    txt_upper.Text = Me.cb_upper.SelectedItem
                End If
                cb_upper.SelectedIndex = -1
            End If
        End If
    End Sub

#End Region

#Region "Aesthetics"

    ''' <summary>
    ''' Same toggle as the mapping check boxes, but txt_alpha is a composite control, so the tint
    ''' goes on its inner txt_T text box rather than on txt_alpha itself.
    ''' </summary>
    Private Sub lbl_alpha_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_alpha = True
            txt_alpha.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_alpha.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the alpha flag and resets the inner txt_T background to white before hiding cb_alpha.
    ''' </summary>
    Private Sub lbl_alpha_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_alpha = False
            txt_alpha.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_alpha.Visibility = Windows.Visibility.Hidden
        End If

    End Sub
    ''' <summary>
    ''' Writes into txt_alpha.txt_T, the same inner box the check handlers tint; replace, or append
    ''' under Right Shift, then reset to -1.
    ''' </summary>
    Private Sub cb_alpha_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_alpha.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_alpha.txt_T.Text = txt_alpha.txt_T.Text & Me.cb_alpha.SelectedItem
                Else
                    txt_alpha.txt_T.Text = Me.cb_alpha.SelectedItem
                End If
                cb_alpha.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same composite toggle for color, tinting txt_color.txt_T and setting m_geom.g_isAES_color.
    ''' </summary>
    Private Sub lbl_color_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_color = True
            txt_color.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_color.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the color flag, whitens the inner txt_T and hides cb_color.
    ''' </summary>
    Private Sub lbl_color_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_color = False
            txt_color.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_color.Visibility = Windows.Visibility.Hidden
        End If

    End Sub
    ''' <summary>
    ''' Picker for the inner txt_T of txt_color.
    ''' </summary>
    Private Sub cb_color_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_color.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_color.txt_T.Text = txt_color.txt_T.Text & Me.cb_color.SelectedItem
                Else
                    txt_color.txt_T.Text = Me.cb_color.SelectedItem
                End If
                cb_color.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same composite toggle for fill, tinting txt_fill.txt_T.
    ''' </summary>
    Private Sub lbl_fill_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_fill = True
            txt_fill.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_fill.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the fill flag, whitens the inner txt_T and hides cb_fill.
    ''' </summary>
    Private Sub lbl_fill_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_fill = False
            txt_fill.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_fill.Visibility = Windows.Visibility.Hidden
        End If

    End Sub
    ''' <summary>
    ''' Picker for the inner txt_T of txt_fill.
    ''' </summary>
    Private Sub cb_fill_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_fill.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Input.Key.RightShift) Then
                    txt_fill.txt_T.Text = txt_fill.txt_T.Text & Me.cb_fill.SelectedItem
                Else
                    txt_fill.txt_T.Text = Me.cb_fill.SelectedItem
                End If
                cb_fill.SelectedIndex = -1
            End If
        End If
    End Sub


    ''' <summary>
    ''' lineheight uses a plain text box, so unlike alpha, color and fill, the tint is set on
    ''' txt_lineheight directly.
    ''' </summary>
    Private Sub lbl_lineheight_Checked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        If Not FirstLoad Then

            m_geom.g_isAES_lineheight = True
            txt_lineheight.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_lineheight.Visibility = Windows.Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Clears the lineheight flag, whitens txt_lineheight and hides cb_lineheight.
    ''' </summary>
    Private Sub lbl_lineheight_Unchecked(ByVal sender As System.Object, ByVal e As RoutedEventArgs)
        If Not FirstLoad Then

            m_geom.g_isAES_lineheight = False
            txt_lineheight.Background = New SolidColorBrush(Colors.White)
            cb_lineheight.Visibility = Windows.Visibility.Hidden
        End If

    End Sub
    ''' <summary>
    ''' Mirrors txt_lineheight into m_geom.lineheight as raw text, whatever state the lineheight
    ''' check box is in.
    ''' </summary>
    Private Sub txt_lineheight_TextChanged(ByVal sender As System.Object, ByVal e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.lineheight = txt_lineheight.Text
        End If
    End Sub

#End Region

End Class
