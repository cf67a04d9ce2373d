' Connects the editing controls of the c_geom user control to the m_geom object it edits. Checked
' and Unchecked handlers set a g_isAES_ flag on m_geom, tint the paired text box, and show or
' collapse the paired combo box. Each SelectionChanged handler treats its combo box as a one-shot
' picker: the chosen item replaces the paired text, or is appended while Right Shift is held, and
' then the selection is cleared. TextChanged handlers copy text into an m_geom field, so picks for
' angle, radius, scale, rel_min_height and min_height reach m_geom through the text box.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Xml.Serialization
Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Copies the picked line height into txt_lineheight. For example, with "1.2" in the box and
    ''' item "5" picked, Right Shift gives "1.25" and a plain click gives "5". No m_geom field is
    ''' written here, so the value stays in the text box.
    ''' </summary>
    Private Sub cb_lineheight_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' FirstLoad stops any reaction while the control is being filled. The SelectedIndex test
        ' skips the second event raised when the selection is cleared below, because that event
        ' has no item to copy.
        If (Me.FirstLoad = False) AndAlso (cb_lineheight.SelectedIndex > -1) Then
            ' Only the right Shift key turns on append mode; Left Shift acts like a plain click.
            ' SelectedItem is joined with & as an object, so the text comes from its string form.
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_lineheight.Text = txt_lineheight.Text & cb_lineheight.SelectedItem
            Else
                txt_lineheight.Text = cb_lineheight.SelectedItem
            End If
            ' Clearing the selection lets the same item be picked twice in a row, because picking
            ' an item that is already selected raises no SelectionChanged. The event raised by
            ' this reset is filtered out by the index check above.
            cb_lineheight.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' Sets the shape flag on m_geom and shows its picker. The handler is skipped during FirstLoad,
    ''' so a check state set while loading leaves both m_geom and the visuals unchanged.
    ''' </summary>
    Private Sub lbl_shape_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_shape = True
            ' The tint goes on txt_T, the inner text box of the composite txt_shape, not on
            ' txt_shape itself. Every Checked handler here uses the same #FFE5EDFD brush.
            txt_shape.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            ' The picker is visible only while the flag is set; lbl_shape_Unchecked collapses it
            ' again.
            cb_shape.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Uses the same picker pattern as cb_lineheight, but the text lands in txt_shape.txt_T, the
    ''' inner text box, and not in m_geom.
    ''' </summary>
    Private Sub cb_shape_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_shape.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_shape.txt_T.Text = txt_shape.txt_T.Text & cb_shape.SelectedItem
            Else
                txt_shape.txt_T.Text = cb_shape.SelectedItem
            End If
            ' Resetting to -1 raises this handler again, and the index check at its top ignores
            ' that call.
            cb_shape.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' Reverses lbl_shape_Checked: it clears the flag, restores a white background and collapses
    ''' the picker. It is also skipped during FirstLoad.
    ''' </summary>
    Private Sub lbl_shape_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_shape = False
            txt_shape.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_shape.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' linetype uses the same check, uncheck and picker trio as shape, with its own flag, text box
    ''' and combo box.
    ''' </summary>
    Private Sub lbl_linetype_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_linetype = True
            txt_linetype.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_linetype.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_linetype_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_linetype = False
            txt_linetype.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_linetype.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Right Shift appends the pick to txt_linetype.txt_T; otherwise the pick replaces the text.
    ''' </summary>
    Private Sub cb_linetype_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_linetype.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_linetype.txt_T.Text = txt_linetype.txt_T.Text & cb_linetype.SelectedItem
            Else
                txt_linetype.txt_T.Text = cb_linetype.SelectedItem
            End If
            cb_linetype.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' label follows the same trio; the flag only changes after loading has finished.
    ''' </summary>
    Private Sub lbl_label_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_label = True
            txt_label.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_label.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_label_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_label = False
            txt_label.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_label.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' A pick goes into txt_label.txt_T; with Right Shift held, text "a" and item "b" give "ab".
    ''' </summary>
    Private Sub cb_label_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_label.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_label.txt_T.Text = txt_label.txt_T.Text & cb_label.SelectedItem
            Else
                txt_label.txt_T.Text = cb_label.SelectedItem
            End If
            cb_label.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' family sets g_isAES_family and shows cb_family. The tint marks the text box while the flag
    ''' is on.
    ''' </summary>
    Private Sub lbl_family_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_family = True
            txt_family.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_family.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_family_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_family = False
            txt_family.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_family.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' After the copy, cb_family is cleared so it shows no selection and can offer the same item
    ''' again.
    ''' </summary>
    Private Sub cb_family_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_family.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_family.txt_T.Text = txt_family.txt_T.Text & cb_family.SelectedItem
            Else
                txt_family.txt_T.Text = cb_family.SelectedItem
            End If
            cb_family.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' fontface follows the same trio as shape.
    ''' </summary>
    Private Sub lbl_fontface_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_fontface = True
            txt_fontface.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_fontface.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_fontface_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_fontface = False
            txt_fontface.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_fontface.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Replaces or appends to txt_fontface.txt_T, depending on whether Right Shift is held.
    ''' </summary>
    Private Sub cb_fontface_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_fontface.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_fontface.txt_T.Text = txt_fontface.txt_T.Text & cb_fontface.SelectedItem
            Else
                txt_fontface.txt_T.Text = cb_fontface.SelectedItem
            End If
            cb_fontface.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' hjust uses the same flag, tint and picker toggle as the other composite text boxes.
    ''' </summary>
    Private Sub lbl_hjust_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_hjust = True
            txt_hjust.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_hjust.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_hjust_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_hjust = False
            txt_hjust.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_hjust.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Same picker pattern; the written text stays in txt_hjust.txt_T.
    ''' </summary>
    Private Sub cb_hjust_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_hjust.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_hjust.txt_T.Text = txt_hjust.txt_T.Text & cb_hjust.SelectedItem
            Else
                txt_hjust.txt_T.Text = cb_hjust.SelectedItem
            End If
            cb_hjust.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' vjust mirrors hjust with its own flag and controls.
    ''' </summary>
    Private Sub lbl_vjust_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_vjust = True
            txt_vjust.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_vjust.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_vjust_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_vjust = False
            txt_vjust.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_vjust.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Same picker pattern, writing to txt_vjust.txt_T.
    ''' </summary>
    Private Sub cb_vjust_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_vjust.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_vjust.txt_T.Text = txt_vjust.txt_T.Text & cb_vjust.SelectedItem
            Else
                txt_vjust.txt_T.Text = cb_vjust.SelectedItem
            End If
            cb_vjust.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' angle uses a plain text box, so Background is set on txt_angle itself rather than on an
    ''' inner txt_T as for shape or size.
    ''' </summary>
    Private Sub lbl_angle_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_angle = True
            txt_angle.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_angle.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Restores white on txt_angle and hides cb_angle. m_geom.angle keeps its last text.
    ''' </summary>
    Private Sub lbl_angle_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_angle = False
            txt_angle.Background = New SolidColorBrush(Colors.White)
            cb_angle.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' This is the path by which text reaches m_geom.angle. It fires for typing and for picks from
    ''' cb_angle, and each change overwrites the field with the whole current text.
    ''' </summary>
    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Me.FirstLoad = False) Then
            m_geom.angle = txt_angle.Text
        End If
    End Sub

    ''' <summary>
    ''' Setting txt_angle.Text raises txt_angle_TextChanged at once, so m_geom.angle is updated
    ''' inside this handler. With Right Shift, "45" plus item "0" stores "450".
    ''' </summary>
    Private Sub cb_angle_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_angle.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_angle.Text = txt_angle.Text & cb_angle.SelectedItem
            Else
                txt_angle.Text = cb_angle.SelectedItem
            End If
            ' Clearing the selection lets the same angle be picked again.
            cb_angle.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' The weigth names are kept as they are in m_geom and the controls; the trio follows shape.
    ''' </summary>
    Private Sub lbl_weigth_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_weigth = True
            txt_weigth.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_weigth.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_weigth_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_weigth = False
            txt_weigth.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_weigth.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Same picker pattern, writing to txt_weigth.txt_T.
    ''' </summary>
    Private Sub cb_weigth_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_weigth.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_weigth.txt_T.Text = txt_weigth.txt_T.Text & cb_weigth.SelectedItem
            Else
                txt_weigth.txt_T.Text = cb_weigth.SelectedItem
            End If
            cb_weigth.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' width uses the same trio, with its own flag on m_geom.
    ''' </summary>
    Private Sub lbl_width_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_width = True
            txt_width.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_width.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_width_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_width = False
            txt_width.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_width.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Same picker pattern, writing to txt_width.txt_T.
    ''' </summary>
    Private Sub cb_width_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_width.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_width.txt_T.Text = txt_width.txt_T.Text & cb_width.SelectedItem
            Else
                txt_width.txt_T.Text = cb_width.SelectedItem
            End If
            cb_width.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' heigth follows the same trio; the spelling matches g_isAES_heigth.
    ''' </summary>
    Private Sub lbl_heigth_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_heigth = True
            txt_heigth.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_heigth.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_heigth_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_heigth = False
            txt_heigth.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_heigth.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Same picker pattern, writing to txt_heigth.txt_T.
    ''' </summary>
    Private Sub cb_heigth_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_heigth.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_heigth.txt_T.Text = txt_heigth.txt_T.Text & cb_heigth.SelectedItem
            Else
                txt_heigth.txt_T.Text = cb_heigth.SelectedItem
            End If
            cb_heigth.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' radius uses a plain text box like angle, so the tint is set on txt_radius directly.
    ''' </summary>
    Private Sub lbl_radius_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_radius = True
            txt_radius.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_radius.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Unchecking leaves m_geom.radius as it is; only the flag, tint and picker change.
    ''' </summary>
    Private Sub lbl_radius_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_radius = False
            txt_radius.Background = New SolidColorBrush(Colors.White)
            cb_radius.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Each change to txt_radius, whether typed or picked, overwrites m_geom.radius with the full
    ''' text.
    ''' </summary>
    Private Sub txt_radius_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Me.FirstLoad = False) Then
            m_geom.radius = txt_radius.Text
        End If
    End Sub

    ''' <summary>
    ''' A pick sets txt_radius.Text, which runs txt_radius_TextChanged and updates m_geom.radius
    ''' before this handler resets the combo box.
    ''' </summary>
    Private Sub cb_radius_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_radius.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_radius.Text = txt_radius.Text & cb_radius.SelectedItem
            Else
                txt_radius.Text = cb_radius.SelectedItem
            End If
            cb_radius.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' size uses the composite text box, so the tint goes on txt_size.txt_T.
    ''' </summary>
    Private Sub lbl_size_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_size = True
            txt_size.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_size.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_size_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_size = False
            txt_size.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_size.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Same picker pattern, writing to txt_size.txt_T.
    ''' </summary>
    Private Sub cb_size_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_size.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_size.txt_T.Text = txt_size.txt_T.Text & cb_size.SelectedItem
            Else
                txt_size.txt_T.Text = cb_size.SelectedItem
            End If
            cb_size.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' stroke follows the same trio as size.
    ''' </summary>
    Private Sub lbl_stroke_Checked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_stroke = True
            txt_stroke.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_stroke.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_stroke_Unchecked(sender As Object, e As RoutedEventArgs)
        If Me.FirstLoad = False Then
            m_geom.g_isAES_stroke = False
            txt_stroke.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_stroke.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Same picker pattern, writing to txt_stroke.txt_T.
    ''' </summary>
    Private Sub cb_stroke_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_stroke.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_stroke.txt_T.Text = txt_stroke.txt_T.Text & cb_stroke.SelectedItem
            Else
                txt_stroke.txt_T.Text = cb_stroke.SelectedItem
            End If
            cb_stroke.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' scale is edited only through its text box and picker, and its text goes to m_geom.scale on
    ''' every change after loading.
    ''' </summary>
    Private Sub txt_scale_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Me.FirstLoad = False) Then
            m_geom.scale = txt_scale.Text
        End If
    End Sub

    ''' <summary>
    ''' A pick updates txt_scale.Text, which passes the value to m_geom.scale through
    ''' txt_scale_TextChanged.
    ''' </summary>
    Private Sub cb_scale_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_scale.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_scale.Text = txt_scale.Text & cb_scale.SelectedItem
            Else
                txt_scale.Text = cb_scale.SelectedItem
            End If
            cb_scale.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' Copies the raw text into m_geom.rel_min_height on every edit; no parsing or range check is
    ''' done here.
    ''' </summary>
    Private Sub txt_rel_min_height_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Me.FirstLoad = False) Then
            m_geom.rel_min_height = txt_rel_min_height.Text
        End If
    End Sub

    ''' <summary>
    ''' A pick flows into m_geom.rel_min_height through the text box's TextChanged handler.
    ''' </summary>
    Private Sub cb_rel_min_height_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_rel_min_height.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_rel_min_height.Text = txt_rel_min_height.Text & cb_rel_min_height.SelectedItem
            Else
                txt_rel_min_height.Text = cb_rel_min_height.SelectedItem
            End If
            cb_rel_min_height.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' Copies the raw text into m_geom.min_height on every edit after loading.
    ''' </summary>
    Private Sub txt_min_height_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Me.FirstLoad = False) Then
            m_geom.min_height = txt_min_height.Text
        End If
    End Sub

    ''' <summary>
    ''' A pick flows into m_geom.min_height through txt_min_height_TextChanged; Right Shift appends
    ''' instead of replacing.
    ''' </summary>
    Private Sub cb_min_height_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (Me.FirstLoad = False) AndAlso (cb_min_height.SelectedIndex > -1) Then
            If Input.Keyboard.IsKeyDown(Key.RightShift) Then
                txt_min_height.Text = txt_min_height.Text & cb_min_height.SelectedItem
            Else
                txt_min_height.Text = cb_min_height.SelectedItem
            End If
            cb_min_height.SelectedIndex = -1

        End If
    End Sub

    ''' <summary>
    ''' area has only a text handler here; each edit after loading overwrites m_geom.area with the
    ''' full text.
    ''' </summary>
    Private Sub txt_area_TextChanged(sender As Object, e As TextChangedEventArgs)
        If (Me.FirstLoad = False) Then
            m_geom.area = txt_area.Text
        End If
    End Sub
End Class
