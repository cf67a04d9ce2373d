' Keeps the aesthetic controls of the c_geom_aes user control in step with the shared m_geom
' object. Each aesthetic uses one pattern. A check label turns a g_isAES_ flag on m_geom on or
' off, tints its text box and shows or hides a combo box of choices. Picking from a combo writes
' into the text box, replacing its text or, with Right Shift held, appending to it. Where a text
' box has a TextChanged handler, its text is then copied into the matching m_geom field. Every
' handler does nothing while FirstLoad is True, so filling the controls during loading does not
' write to m_geom.
Imports System.Windows
Imports System.Windows.Threading
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Partial Public Class c_geom_aes
    Inherits System.Windows.Controls.UserControl

    '#################### font aesthetics ###########################



    'family
    Private Sub cb_fontface_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        ' Skipped while FirstLoad is True. The -1 test filters out the second SelectionChanged
        ' event that this handler raises itself when it clears the selection at the end.
        If FirstLoad = False Then
            If cb_fontface.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                ' Only the right Shift key is tested, so holding left Shift replaces the text
                ' instead of appending. For example, with "a" in the box, Right Shift plus picking
                ' "b" gives "ab", while a plain pick gives "b".
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    ' The & operator converts the selected item to its string form and joins it
                    ' with no separator, so any comma or space between picks must be in the item
                    ' or typed by the user.
                    txt_fontface.txt_T.Text = txt_fontface.txt_T.Text & cb_fontface.SelectedItem

                Else
                    txt_fontface.txt_T.Text = (cb_fontface.SelectedItem)
                End If
                ' Clearing the selection lets the same entry be picked again. WPF raises
                ' SelectionChanged only when the selection really changes, so a combo that kept
                ' its last pick would ignore a second click on that item. Each combo therefore
                ' works as a one-shot picker, not a stored choice.
                cb_fontface.SelectedIndex = -1
            End If
        End If
    End Sub

    'hjust               
    Private Sub lbl_hjust_Checked(sender As Object, e As RoutedEventArgs)
        ' Marks hjust as an active aesthetic on m_geom and gives visual feedback. The Unchecked
        ' handler below must undo all three steps so that the flag, the tint and the combo
        ' visibility stay in step.
        If FirstLoad = False Then
            m_geom.g_isAES_hjust = True
            ' ColorConverter parses the ARGB string each time this runs, and every toggle creates
            ' a new brush. The tint is applied to the inner txt_T box of txt_hjust, not to the
            ' outer control.
            txt_hjust.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_hjust.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Reverses lbl_hjust_Checked: it clears the flag, sets a white background and hides the choice
    ''' list.
    ''' </summary>
    Private Sub lbl_hjust_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_hjust = False
            txt_hjust.txt_T.Background = New SolidColorBrush(Colors.White)
            ' Hidden, unlike Collapsed, keeps the combo's layout space, so nearby controls do not
            ' move when the label is toggled.
            cb_hjust.Visibility = Windows.Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Fills hjust from its combo. It follows the same reset-after-pick and Right Shift append
    ''' rules as the fontface picker.
    ''' </summary>
    Private Sub cb_hjust_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_hjust.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_hjust.txt_T.Text = txt_hjust.txt_T.Text & cb_hjust.SelectedItem

                Else
                    ' Without Right Shift, the pick replaces whatever the inner txt_T box held.
                    txt_hjust.txt_T.Text = (cb_hjust.SelectedItem)
                End If
                cb_hjust.SelectedIndex = -1
            End If
        End If


    End Sub

    'vjust
    Private Sub lbl_vjust_Checked(sender As Object, e As RoutedEventArgs)
        ' Same three steps as hjust, applied to the vjust flag, box and combo.
        If FirstLoad = False Then

            m_geom.g_isAES_vjust = True
            txt_vjust.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_vjust.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Undoes lbl_vjust_Checked; the flag, the white background and the hidden combo must change
    ''' together.
    ''' </summary>
    Private Sub lbl_vjust_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then

            m_geom.g_isAES_vjust = False
            txt_vjust.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_vjust.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Picker for vjust. Clearing SelectedIndex at the end lets the same value be chosen again, for
    ''' example when appending it twice with Right Shift.
    ''' </summary>
    Private Sub cb_vjust_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_vjust.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_vjust.txt_T.Text = txt_vjust.txt_T.Text & cb_vjust.SelectedItem

                Else
                    txt_vjust.txt_T.Text = (cb_vjust.SelectedItem)
                End If
                cb_vjust.SelectedIndex = -1
            End If
        End If

    End Sub

    'angle
    Private Sub lbl_angle_Checked(sender As Object, e As RoutedEventArgs)
        ' Unlike hjust and vjust, txt_angle is used directly rather than through an inner txt_T,
        ' so the tint goes on the box itself.
        If FirstLoad = False Then

            m_geom.g_isAES_angle = True
            txt_angle.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_angle.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Clears the angle flag. The text and m_geom.angle are left unchanged, so a later check brings
    ''' back the old value.
    ''' </summary>
    Private Sub lbl_angle_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_angle = False
            txt_angle.Background = New SolidColorBrush(Colors.White)
            cb_angle.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Runs on every edit, whether typed or set by cb_angle_SelectionChanged. Edits made while
    ''' FirstLoad is True are not copied, so m_geom.angle can differ from the box until the next
    ''' edit.
    ''' </summary>
    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)

        If FirstLoad = False Then
            m_geom.angle = txt_angle.Text
        End If

    End Sub

    ''' <summary>
    ''' Setting txt_angle.Text here raises txt_angle_TextChanged, which is how a combo pick reaches
    ''' m_geom.angle. For example, with "45" in the box, Right Shift plus picking "0" stores "450".
    ''' </summary>
    Private Sub cb_angle_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_angle.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_angle.Text = txt_angle.Text & cb_angle.SelectedItem

                Else
                    txt_angle.Text = (cb_angle.SelectedItem)
                End If
                cb_angle.SelectedIndex = -1
            End If
        End If

    End Sub


    'weigth
    Private Sub lbl_weigth_Checked(sender As Object, e As RoutedEventArgs)
        ' Turns on the weigth aesthetic; the flag name keeps the same spelling as the controls.
        If FirstLoad = False Then
            m_geom.g_isAES_weigth = True
            txt_weigth.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_weigth.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Undoes lbl_weigth_Checked.
    ''' </summary>
    Private Sub lbl_weigth_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_weigth = False
            txt_weigth.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_weigth.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    ''' <summary>
    ''' Picker for the weigth box; it writes into the inner txt_T, like the other composite boxes.
    ''' </summary>
    Private Sub cb_weigth_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_weigth.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_weigth.txt_T.Text = txt_weigth.txt_T.Text & cb_weigth.SelectedItem

                Else
                    txt_weigth.txt_T.Text = (cb_weigth.SelectedItem)
                End If
                cb_weigth.SelectedIndex = -1
            End If
        End If

    End Sub


    'width
    Private Sub lbl_width_Checked(sender As Object, e As RoutedEventArgs)
        ' Turns on the width aesthetic and shows its choice list.
        If FirstLoad = False Then
            m_geom.g_isAES_width = True
            txt_width.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_width.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Undoes lbl_width_Checked.
    ''' </summary>
    Private Sub lbl_width_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_width = False
            txt_width.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_width.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    ''' <summary>
    ''' Picker for width. Because of the &gt; -1 guard, the reset to -1 at the end does not write
    ''' anything.
    ''' </summary>
    Private Sub cb_width_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_width.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_width.txt_T.Text = txt_width.txt_T.Text & cb_width.SelectedItem

                Else
                    txt_width.txt_T.Text = (cb_width.SelectedItem)
                End If
                cb_width.SelectedIndex = -1
            End If
        End If

    End Sub


    'height
    Private Sub lbl_height_Checked(sender As Object, e As RoutedEventArgs)
        ' The flag and text box are named height, but the combo shown is cb_heigth; both belong to
        ' this one aesthetic.
        If FirstLoad = False Then
            m_geom.g_isAES_height = True
            txt_height.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_heigth.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Hides cb_heigth, the same combo that lbl_height_Checked shows.
    ''' </summary>
    Private Sub lbl_height_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_height = False
            txt_height.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_heigth.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    ''' <summary>
    ''' Writes into txt_height's inner box, even though the combo is spelled cb_heigth.
    ''' </summary>
    Private Sub cb_heigth_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_heigth.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_height.txt_T.Text = txt_height.txt_T.Text & cb_heigth.SelectedItem

                Else
                    txt_height.txt_T.Text = (cb_heigth.SelectedItem)
                End If
                cb_heigth.SelectedIndex = -1
            End If
        End If

    End Sub


    'radius
    Private Sub lbl_radius_Checked(sender As Object, e As RoutedEventArgs)
        ' txt_radius is used directly, like txt_angle, so the tint is set on the box itself.
        If FirstLoad = False Then
            m_geom.g_isAES_radius = True
            txt_radius.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_radius.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Clears the radius flag and leaves the typed value in place.
    ''' </summary>
    Private Sub lbl_radius_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_radius = False
            txt_radius.Background = New SolidColorBrush(Colors.White)
            cb_radius.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Copies the radius text to m_geom.radius after each change, including changes made by
    ''' cb_radius_SelectionChanged.
    ''' </summary>
    Private Sub txt_radius_TextChanged(sender As Object, e As TextChangedEventArgs)

        If FirstLoad = False Then
            m_geom.radius = txt_radius.Text
        End If

    End Sub

    ''' <summary>
    ''' Picker for radius. Each pick ends up in m_geom.radius through txt_radius_TextChanged.
    ''' </summary>
    Private Sub cb_radius_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_radius.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_radius.Text = txt_radius.Text & cb_radius.SelectedItem

                Else
                    txt_radius.Text = (cb_radius.SelectedItem)
                End If
                cb_radius.SelectedIndex = -1
            End If
        End If

    End Sub


    'size
    Private Sub lbl_size_Checked(sender As Object, e As RoutedEventArgs)
        ' Turns on the size aesthetic and tints txt_size's inner box.
        If FirstLoad = False Then
            m_geom.g_isAES_size = True
            txt_size.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_size.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Undoes lbl_size_Checked.
    ''' </summary>
    Private Sub lbl_size_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_size = False
            txt_size.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_size.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    ''' <summary>
    ''' Picker for size, with the same replace or Right Shift append behaviour.
    ''' </summary>
    Private Sub cb_size_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_size.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_size.txt_T.Text = txt_size.txt_T.Text & cb_size.SelectedItem

                Else
                    txt_size.txt_T.Text = (cb_size.SelectedItem)
                End If
                cb_size.SelectedIndex = -1
            End If
        End If

    End Sub


    'stroke
    Private Sub lbl_stroke_Checked(sender As Object, e As RoutedEventArgs)
        ' Turns on the stroke aesthetic.
        If FirstLoad = False Then
            m_geom.g_isAES_stroke = True
            txt_stroke.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_stroke.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Undoes lbl_stroke_Checked.
    ''' </summary>
    Private Sub lbl_stroke_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_stroke = False
            txt_stroke.txt_T.Background = New SolidColorBrush(Colors.White)
            cb_stroke.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    ''' <summary>
    ''' Picker for stroke; it writes into the inner txt_T box.
    ''' </summary>
    Private Sub cb_stroke_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_stroke.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_stroke.txt_T.Text = txt_stroke.txt_T.Text & cb_stroke.SelectedItem

                Else
                    txt_stroke.txt_T.Text = (cb_stroke.SelectedItem)
                End If
                cb_stroke.SelectedIndex = -1
            End If
        End If

    End Sub


    'iesirile text id frame

    'texte
    Private Sub lbl_Text_Checked(sender As Object, e As RoutedEventArgs)
        ' Text, frame and ids each have their own flag, and checking one does not change the
        ' others.
        If FirstLoad = False Then

            m_geom.g_isAES_text = True
            txt_Text.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_Text.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    Private Sub lbl_Text_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_text = False
            txt_Text.Background = New SolidColorBrush(Colors.White)
            cb_Text.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    'iframes
    Private Sub lbl_Frame_Checked(sender As Object, e As RoutedEventArgs)
        ' Turns on the frame flag and shows cb_frame.
        If FirstLoad = False Then

            m_geom.g_isAES_frame = True
            txt_frame.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_frame.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Undoes lbl_Frame_Checked.
    ''' </summary>
    Private Sub lbl_Frame_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            m_geom.g_isAES_frame = False
            txt_frame.Background = New SolidColorBrush(Colors.White)
            cb_frame.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    'ids 
    Private Sub lbl_ids_Checked(sender As Object, e As RoutedEventArgs)
        ' Turns on the ids flag and shows cb_ids.
        If FirstLoad = False Then

            m_geom.g_isAES_ids = True
            txt_ids.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            cb_ids.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Undoes lbl_ids_Checked.
    ''' </summary>
    Private Sub lbl_ids_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then

            m_geom.g_isAES_ids = False
            txt_ids.Background = New SolidColorBrush(Colors.White)
            cb_ids.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Stores the box's text in m_geom.itext, whether or not lbl_Text is checked.
    ''' </summary>
    Private Sub txt_Text_TextChanged(sender As Object, e As TextChangedEventArgs)

        If FirstLoad = False Then
            m_geom.itext = txt_Text.Text
        End If

    End Sub

    ''' <summary>
    ''' Stores the frame text in m_geom.iframe after loading, whatever the state of lbl_Frame.
    ''' </summary>
    Private Sub txt_frame_TextChanged(sender As Object, e As TextChangedEventArgs)

        If FirstLoad = False Then
            m_geom.iframe = txt_frame.Text
        End If

    End Sub

    ''' <summary>
    ''' Stores the ids text in m_geom.iids; combo picks arrive here through cb_ids_SelectionChanged.
    ''' </summary>
    Private Sub txt_ids_TextChanged(sender As Object, e As TextChangedEventArgs)

        If FirstLoad = False Then
            m_geom.iids = txt_ids.Text
        End If

    End Sub

    ''' <summary>
    ''' Picking here sets txt_Text, which raises txt_Text_TextChanged and so updates m_geom.itext.
    ''' </summary>
    Private Sub cb_Text_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_Text.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_Text.Text = txt_Text.Text & cb_Text.SelectedItem

                Else
                    txt_Text.Text = (cb_Text.SelectedItem)
                End If
                cb_Text.SelectedIndex = -1
            End If

        End If

    End Sub


    ''' <summary>
    ''' Picker for ids. It resets to -1 so the same id can be appended more than once.
    ''' </summary>
    Private Sub cb_ids_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_ids.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_ids.Text = txt_ids.Text & cb_ids.SelectedItem

                Else
                    txt_ids.Text = (cb_ids.SelectedItem)
                End If
                cb_ids.SelectedIndex = -1
            End If
        End If


    End Sub

    ''' <summary>
    ''' Picker for frame; its result reaches m_geom.iframe through txt_frame_TextChanged.
    ''' </summary>
    Private Sub cb_frame_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_frame.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_frame.Text = txt_frame.Text & cb_frame.SelectedItem

                Else
                    txt_frame.Text = (cb_frame.SelectedItem)
                End If
                cb_frame.SelectedIndex = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' No check label or g_isAES_ flag controls mapId, so the text is copied whenever it changes
    ''' after loading.
    ''' </summary>
    Private Sub txt_mapID_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.mapId = txt_mapID.Text
        End If
    End Sub

    ''' <summary>
    ''' Picker for the map id, with the same replace or Right Shift append rule.
    ''' </summary>
    Private Sub cb_mapID_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_mapID.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_mapID.Text = txt_mapID.Text & cb_mapID.SelectedItem

                Else
                    txt_mapID.Text = (cb_mapID.SelectedItem)
                End If
                cb_mapID.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the map text into m_geom.map after each edit.
    ''' </summary>
    Private Sub txt_map_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.map = txt_map.Text
        End If
    End Sub

    ''' <summary>
    ''' Picker for map; txt_map_TextChanged carries the result into m_geom.
    ''' </summary>
    Private Sub cb_map_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_map.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_map.Text = txt_map.Text & cb_map.SelectedItem

                Else
                    txt_map.Text = (cb_map.SelectedItem)
                End If
                cb_map.SelectedIndex = -1
            End If
        End If
    End Sub



    'in situez 

    'scale
    Private Sub txt_scale_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Copies the scale text into m_geom.scale; this value has no flag or check label.
        If FirstLoad = False Then
            m_geom.scale = txt_scale.Text
        End If

    End Sub

    ''' <summary>
    ''' Picker for scale; clearing the selection keeps the combo ready for the next pick.
    ''' </summary>
    Private Sub cb_scale_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_scale.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_scale.Text = txt_scale.Text & cb_scale.SelectedItem

                Else
                    txt_scale.Text = (cb_scale.SelectedItem)
                End If
                cb_scale.SelectedIndex = -1
            End If
        End If
    End Sub

    'rel_min_height
    Private Sub txt_rel_min_height_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Copies the text into m_geom.rel_min_height as it stands.
        If FirstLoad = False Then
            m_geom.rel_min_height = txt_rel_min_height.Text
        End If
    End Sub

    ''' <summary>
    ''' Picker for rel_min_height; its writes reach m_geom through the TextChanged handler above.
    ''' </summary>
    Private Sub cb_rel_min_height_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_rel_min_height.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_rel_min_height.Text = txt_rel_min_height.Text & cb_rel_min_height.SelectedItem

                Else
                    txt_rel_min_height.Text = (cb_rel_min_height.SelectedItem)
                End If
                cb_rel_min_height.SelectedIndex = -1
            End If
        End If

    End Sub

    'min_height
    Private Sub txt_min_height_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The text box is named min_height, but the m_geom field it writes is min_heigth.
        If FirstLoad = False Then
            m_geom.min_heigth = txt_min_height.Text
        End If

    End Sub

    ''' <summary>
    ''' Picker for min_height; its result lands in m_geom.min_heigth.
    ''' </summary>
    Private Sub cb_min_height_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_min_height.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_min_height.Text = txt_min_height.Text & cb_min_height.SelectedItem

                Else
                    txt_min_height.Text = (cb_min_height.SelectedItem)
                End If
                cb_min_height.SelectedIndex = -1
            End If
        End If

    End Sub

    'area
    Private Sub txt_area_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Copies the area text into m_geom.area after loading.
        If FirstLoad = False Then
            m_geom.area = txt_area.Text
        End If

    End Sub

    ''' <summary>
    ''' Picker for area, with the same replace or Right Shift append behaviour.
    ''' </summary>
    Private Sub cb_area_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_area.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_area.Text = txt_area.Text & cb_area.SelectedItem

                Else
                    txt_area.Text = (cb_area.SelectedItem)
                End If
                cb_area.SelectedIndex = -1
            End If
        End If


    End Sub

    'subgroup

    Private Sub txt_subgroup_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Copies the subgroup text into m_geom.subgroup.
        If FirstLoad = False Then
            m_geom.subgroup = txt_subgroup.Text
        End If
    End Sub

    ''' <summary>
    ''' Picker for subgroup; the reset to -1 lets the same entry be picked again.
    ''' </summary>
    Private Sub cb_subgroup_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_subgroup.SelectedIndex > -1 Then          'selected index -1 cu se reseteaza 
                If Keyboard.IsKeyDown(Key.RightShift) Then       'cu shift se concateneaza fiecare selectie (shift+click)
                    txt_subgroup.Text = txt_subgroup.Text & cb_subgroup.SelectedItem

                Else
                    txt_subgroup.Text = (cb_subgroup.SelectedItem)
                End If
                cb_subgroup.SelectedIndex = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' No handler here writes to txt_conds, so m_geom.conds changes only when the user edits that
    ''' box.
    ''' </summary>
    Private Sub txt_conds_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.conds = txt_conds.Text
        End If
    End Sub


End Class
