' Handlers in this part of c_geom_aes keep the shared m_geom object in step with a set of
' per-aesthetic rows on the control, each made of a check box, a text field and a companion combo
' box. Checking a row sets m_geom's g_isAES_ flag for that aesthetic, tints the text field and
' shows the combo box, and unchecking reverses all three. Picking a combo item copies it into the
' text field, or appends it when Right Shift is held, then clears the selection. For plain text
' boxes, a TextChanged handler stores the text in the matching m_geom field. Every handler returns
' at once while FirstLoad is true.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media


Partial Public Class c_geom_aes
    Inherits System.Windows.Controls.UserControl

    ' #ISAES xintercept
    Private Sub cb_xintercept_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' While FirstLoad is true this handler does nothing, so selection events raised in that
        ' state neither change the text box nor reach m_geom; the same guard opens every handler
        ' below.
        If FirstLoad Then Return
        ' SelectedIndex is -1 when nothing is selected, including right after the reset at the end
        ' of this block, which raises SelectionChanged again; this test turns that second call
        ' into a no-op.
        If cb_xintercept.SelectedIndex > -1 Then
            ' Only the right Shift key is checked, so a pick with left Shift or no modifier falls
            ' through to the replace branch. For example, with "a" in the box and Right Shift
            ' held, picking "b" gives "ab".
            If Keyboard.IsKeyDown(Key.RightShift) Then
                ' SelectedItem is an Object, and the & operator converts it to text before joining
                ' it to the existing contents.
                txt_xintercept.Text = txt_xintercept.Text & cb_xintercept.SelectedItem
            Else
                ' Without Right Shift the pick replaces whatever was typed, so earlier text is
                ' lost.
                txt_xintercept.Text = cb_xintercept.SelectedItem
            End If
            ' Clearing the selection lets the same item be picked again later, because
            ' SelectionChanged fires only when the selection actually changes.
            cb_xintercept.SelectedIndex = -1
        End If
    End Sub
    ''' <summary>
    ''' Marks xintercept as an aesthetic in m_geom and gives visual feedback: the text box gets a
    ''' fixed highlight background and the combo box of choices appears.
    ''' </summary>
    Private Sub lbl_xintercept_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_xintercept = True
        ' A new brush is parsed and built on each check; ConvertFromString returns an Object,
        ' hence the CType to Color.
        txt_xintercept.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_xintercept.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Undoes the Checked handler: the flag goes to False, the background returns to white and the
    ''' combo is hidden. Hidden keeps the combo's layout space, unlike Collapsed, so the row does
    ''' not shift.
    ''' </summary>
    Private Sub lbl_xintercept_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_xintercept = False
        txt_xintercept.Background = New SolidColorBrush(Colors.White)
        cb_xintercept.Visibility = Windows.Visibility.Hidden
    End Sub
    ''' <summary>
    ''' Same pattern as xintercept, applied to the yintercept flag, text box and combo.
    ''' </summary>
    Private Sub lbl_yintercept_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_yintercept = True
        txt_yintercept.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_yintercept.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Reverses lbl_yintercept_Checked; the text already in txt_yintercept and m_geom.yintercept
    ''' are left as they are.
    ''' </summary>
    Private Sub lbl_yintercept_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_yintercept = False
        txt_yintercept.Background = New SolidColorBrush(Colors.White)
        cb_yintercept.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Copies the raw text into m_geom.yintercept on every change, with no trimming or validation,
    ''' so an empty box stores an empty string.
    ''' </summary>
    Private Sub txt_yintercept_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad Then Return
        ' This also runs when cb_yintercept_SelectionChanged writes the box, so combo picks reach
        ' m_geom through this line.
        m_geom.yintercept = txt_yintercept.Text
    End Sub

    ''' <summary>
    ''' Same copy-or-append pattern as cb_xintercept_SelectionChanged, feeding txt_yintercept and,
    ''' through its TextChanged handler, m_geom.yintercept.
    ''' </summary>
    Private Sub cb_yintercept_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_yintercept.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_yintercept.Text = txt_yintercept.Text & cb_yintercept.SelectedItem
            Else
                txt_yintercept.Text = cb_yintercept.SelectedItem
            End If
            cb_yintercept.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES slope
    Private Sub lbl_slope_Checked(sender As Object, e As RoutedEventArgs)
        ' Sets the slope aesthetic flag in m_geom and highlights the slope row the same way as the
        ' intercept rows.
        If FirstLoad Then Return
        m_geom.g_isAES_slope = True
        txt_slope.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_slope.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the slope flag and restores the plain look; the typed value survives in both the box
    ''' and m_geom.slope.
    ''' </summary>
    Private Sub lbl_slope_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_slope = False
        txt_slope.Background = New SolidColorBrush(Colors.White)
        cb_slope.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Every keystroke, and each combo pick below, overwrites m_geom.slope with the full current
    ''' text.
    ''' </summary>
    Private Sub txt_slope_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad Then Return
        m_geom.slope = txt_slope.Text
    End Sub

    ''' <summary>
    ''' A Right Shift pick extends the current slope text; a plain pick replaces it. Either way
    ''' txt_slope_TextChanged then updates m_geom.slope.
    ''' </summary>
    Private Sub cb_slope_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_slope.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_slope.Text = txt_slope.Text & cb_slope.SelectedItem
            Else
                txt_slope.Text = cb_slope.SelectedItem
            End If
            cb_slope.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES intercept
    Private Sub lbl_intercept_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags intercept as an aesthetic; the flag and the text value are stored separately, so
        ' toggling the check box never alters m_geom.intercept.
        If FirstLoad Then Return
        m_geom.g_isAES_intercept = True
        txt_intercept.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_intercept.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Returns the intercept row to its unflagged state; the combo is hidden but keeps its items.
    ''' </summary>
    Private Sub lbl_intercept_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_intercept = False
        txt_intercept.Background = New SolidColorBrush(Colors.White)
        cb_intercept.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Stores the intercept text as typed; any meaning given to it is left to the code that reads
    ''' m_geom.intercept.
    ''' </summary>
    Private Sub txt_intercept_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad Then Return
        m_geom.intercept = txt_intercept.Text
    End Sub

    ''' <summary>
    ''' Copy-or-append pick for intercept; the trailing reset to -1 re-enters this handler, and the
    ''' index test makes that call return without effect.
    ''' </summary>
    Private Sub cb_intercept_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_intercept.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_intercept.Text = txt_intercept.Text & cb_intercept.SelectedItem
            Else
                txt_intercept.Text = cb_intercept.SelectedItem
            End If
            cb_intercept.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES lower
    Private Sub lbl_lower_Checked(sender As Object, e As RoutedEventArgs)
        ' The lower, middle and upper rows below repeat the same four-handler pattern, each with
        ' its own flag, text box and m_geom field.
        If FirstLoad Then Return
        m_geom.g_isAES_lower = True
        txt_lower.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_lower.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears g_isAES_lower and restores the white background.
    ''' </summary>
    Private Sub lbl_lower_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_lower = False
        txt_lower.Background = New SolidColorBrush(Colors.White)
        cb_lower.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Mirrors txt_lower into m_geom.lower on every change.
    ''' </summary>
    Private Sub txt_lower_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad Then Return
        m_geom.lower = txt_lower.Text
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_lower; the assignment triggers txt_lower_TextChanged, which
    ''' updates m_geom.lower.
    ''' </summary>
    Private Sub cb_lower_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_lower.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_lower.Text = txt_lower.Text & cb_lower.SelectedItem
            Else
                txt_lower.Text = cb_lower.SelectedItem
            End If
            cb_lower.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES middle
    Private Sub lbl_middle_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags middle as an aesthetic and shows its combo.
        If FirstLoad Then Return
        m_geom.g_isAES_middle = True
        txt_middle.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_middle.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the middle flag; the value in m_geom.middle is kept.
    ''' </summary>
    Private Sub lbl_middle_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_middle = False
        txt_middle.Background = New SolidColorBrush(Colors.White)
        cb_middle.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Mirrors txt_middle into m_geom.middle.
    ''' </summary>
    Private Sub txt_middle_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad Then Return
        m_geom.middle = txt_middle.Text
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_middle, followed by the selection reset.
    ''' </summary>
    Private Sub cb_middle_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_middle.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_middle.Text = txt_middle.Text & cb_middle.SelectedItem
            Else
                txt_middle.Text = cb_middle.SelectedItem
            End If
            cb_middle.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES upper
    Private Sub lbl_upper_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags upper as an aesthetic and highlights its row.
        If FirstLoad Then Return
        m_geom.g_isAES_upper = True
        txt_upper.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_upper.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the upper flag and hides its combo.
    ''' </summary>
    Private Sub lbl_upper_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_upper = False
        txt_upper.Background = New SolidColorBrush(Colors.White)
        cb_upper.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Mirrors txt_upper into m_geom.upper.
    ''' </summary>
    Private Sub txt_upper_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad Then Return
        m_geom.upper = txt_upper.Text
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_upper, followed by the selection reset.
    ''' </summary>
    Private Sub cb_upper_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_upper.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_upper.Text = txt_upper.Text & cb_upper.SelectedItem
            Else
                txt_upper.Text = cb_upper.SelectedItem
            End If
            cb_upper.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES alpha
    Private Sub lbl_alpha_Checked(sender As Object, e As RoutedEventArgs)
        ' txt_alpha is a composite control, so the highlight is applied to its inner txt_T text
        ' box rather than to txt_alpha itself.
        If FirstLoad Then Return
        m_geom.g_isAES_alpha = True
        txt_alpha.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_alpha.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the alpha flag and restores the white background on the inner txt_T box.
    ''' </summary>
    Private Sub lbl_alpha_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_alpha = False
        txt_alpha.txt_T.Background = New SolidColorBrush(Colors.White)
        cb_alpha.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Picks are written to txt_alpha.txt_T.Text. This file has no TextChanged handler for alpha,
    ''' so any copy into m_geom happens outside this file.
    ''' </summary>
    Private Sub cb_alpha_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_alpha.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_alpha.txt_T.Text = txt_alpha.txt_T.Text & cb_alpha.SelectedItem
            Else
                txt_alpha.txt_T.Text = cb_alpha.SelectedItem
            End If
            cb_alpha.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES color
    Private Sub lbl_color_Checked(sender As Object, e As RoutedEventArgs)
        ' Color uses the same composite-field arrangement as alpha: the flag goes to m_geom and
        ' styling goes to txt_color.txt_T.
        If FirstLoad Then Return
        m_geom.g_isAES_color = True
        txt_color.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_color.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the color flag and resets the inner box to white.
    ''' </summary>
    Private Sub lbl_color_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_color = False
        txt_color.txt_T.Background = New SolidColorBrush(Colors.White)
        cb_color.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_color.txt_T; Right Shift appends to the current text instead of
    ''' replacing it.
    ''' </summary>
    Private Sub cb_color_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_color.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_color.txt_T.Text = txt_color.txt_T.Text & cb_color.SelectedItem
            Else
                txt_color.txt_T.Text = cb_color.SelectedItem
            End If
            cb_color.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES fill
    Private Sub lbl_fill_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags fill as an aesthetic and highlights txt_fill's inner box.
        If FirstLoad Then Return
        m_geom.g_isAES_fill = True
        txt_fill.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_fill.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the fill flag and hides cb_fill.
    ''' </summary>
    Private Sub lbl_fill_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_fill = False
        txt_fill.txt_T.Background = New SolidColorBrush(Colors.White)
        cb_fill.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_fill.txt_T, then the selection is cleared so the same item can
    ''' be picked again.
    ''' </summary>
    Private Sub cb_fill_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_fill.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_fill.txt_T.Text = txt_fill.txt_T.Text & cb_fill.SelectedItem
            Else
                txt_fill.txt_T.Text = cb_fill.SelectedItem
            End If
            cb_fill.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES lineheight
    Private Sub lbl_lineheight_Checked(sender As Object, e As RoutedEventArgs)
        ' lineheight uses a plain TextBox, like the intercept rows, so its background is set
        ' directly and it has its own TextChanged handler below.
        If FirstLoad Then Return
        m_geom.g_isAES_lineheight = True
        txt_lineheight.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_lineheight.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the lineheight flag and restores the white background.
    ''' </summary>
    Private Sub lbl_lineheight_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_lineheight = False
        txt_lineheight.Background = New SolidColorBrush(Colors.White)
        cb_lineheight.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Mirrors txt_lineheight into m_geom.lineheight on every change, with no numeric check.
    ''' </summary>
    Private Sub txt_lineheight_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad Then Return
        m_geom.lineheight = txt_lineheight.Text
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_lineheight; the resulting TextChanged event updates
    ''' m_geom.lineheight.
    ''' </summary>
    Private Sub cb_lineheight_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_lineheight.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_lineheight.Text = txt_lineheight.Text & cb_lineheight.SelectedItem
            Else
                txt_lineheight.Text = cb_lineheight.SelectedItem
            End If
            cb_lineheight.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES shape
    Private Sub lbl_shape_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags shape as an aesthetic and highlights txt_shape's inner txt_T box.
        If FirstLoad Then Return
        m_geom.g_isAES_shape = True
        txt_shape.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_shape.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_shape.txt_T. Handlers are wired by name, so placing this one
    ''' before lbl_shape_Unchecked has no effect on behaviour.
    ''' </summary>
    Private Sub cb_shape_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_shape.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_shape.txt_T.Text = txt_shape.txt_T.Text & cb_shape.SelectedItem
            Else
                txt_shape.txt_T.Text = cb_shape.SelectedItem
            End If
            cb_shape.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Clears the shape flag, whitens the inner box and hides cb_shape.
    ''' </summary>
    Private Sub lbl_shape_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_shape = False
        txt_shape.txt_T.Background = New SolidColorBrush(Colors.White)
        cb_shape.Visibility = Windows.Visibility.Hidden
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES linetype
    Private Sub lbl_linetype_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags linetype as an aesthetic on the composite txt_linetype field.
        If FirstLoad Then Return
        m_geom.g_isAES_linetype = True
        txt_linetype.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_linetype.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the linetype flag and restores the plain look.
    ''' </summary>
    Private Sub lbl_linetype_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_linetype = False
        txt_linetype.txt_T.Background = New SolidColorBrush(Colors.White)
        cb_linetype.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_linetype.txt_T, followed by the selection reset.
    ''' </summary>
    Private Sub cb_linetype_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_linetype.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_linetype.txt_T.Text = txt_linetype.txt_T.Text & cb_linetype.SelectedItem
            Else
                txt_linetype.txt_T.Text = cb_linetype.SelectedItem
            End If
            cb_linetype.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES label
    Private Sub lbl_label_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags label as an aesthetic and shows cb_label.
        If FirstLoad Then Return
        m_geom.g_isAES_label = True
        txt_label.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_label.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the label flag and hides cb_label; the text in txt_label.txt_T stays.
    ''' </summary>
    Private Sub lbl_label_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_label = False
        txt_label.txt_T.Background = New SolidColorBrush(Colors.White)
        cb_label.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_label.txt_T; with Right Shift held, repeated picks build up a
    ''' longer expression.
    ''' </summary>
    Private Sub cb_label_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_label.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_label.txt_T.Text = txt_label.txt_T.Text & cb_label.SelectedItem
            Else
                txt_label.txt_T.Text = cb_label.SelectedItem
            End If
            cb_label.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES family
    Private Sub lbl_family_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags family as an aesthetic on the composite txt_family field.
        If FirstLoad Then Return
        m_geom.g_isAES_family = True
        txt_family.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_family.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the family flag and restores the white background.
    ''' </summary>
    Private Sub lbl_family_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_family = False
        txt_family.txt_T.Background = New SolidColorBrush(Colors.White)
        cb_family.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Copy-or-append pick into txt_family.txt_T, then the selection is cleared.
    ''' </summary>
    Private Sub cb_family_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad Then Return
        If cb_family.SelectedIndex > -1 Then
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_family.txt_T.Text = txt_family.txt_T.Text & cb_family.SelectedItem
            Else
                txt_family.txt_T.Text = cb_family.SelectedItem
            End If
            cb_family.SelectedIndex = -1
        End If
    End Sub

    ' ***************************************************************************************************************
    ' #ISAES fontface
    Private Sub lbl_fontface_Checked(sender As Object, e As RoutedEventArgs)
        ' Flags fontface as an aesthetic, highlights txt_fontface's inner box and shows
        ' cb_fontface.
        If FirstLoad Then Return
        m_geom.g_isAES_fontface = True
        txt_fontface.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
        cb_fontface.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Clears the fontface flag, whitens the inner box and hides cb_fontface; as with the other
    ''' rows, the typed value is not touched.
    ''' </summary>
    Private Sub lbl_fontface_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad Then Return
        m_geom.g_isAES_fontface = False
        txt_fontface.txt_T.Background = New SolidColorBrush(Colors.White)
        cb_fontface.Visibility = Windows.Visibility.Hidden
    End Sub


End Class
