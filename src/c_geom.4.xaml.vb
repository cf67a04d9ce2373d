' Keeps the geometry settings in m_geom in step with this control's text boxes and combo boxes.
' For each parameter, the text box's TextChanged handler copies the raw text into the matching
' m_geom member. The combo box next to it acts as a one-shot picker that writes into that text
' box, which in turn raises TextChanged, so picked values reach m_geom by that path. For x0, y0,
' r, start, end, r0 and expand, a Checked/Unchecked pair also sets a g_isAES_ flag on m_geom,
' tints the text box and shows or hides the picker. Every handler returns early while FirstLoad is
' true, so filling the controls during loading does not write back into m_geom.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class c_geom
    Inherits System.Windows.Controls.UserControl


#Region "HORIZONTALES: x0 y0 r r0 start end expand - scale"
    ''' <summary>
    ''' Picker for txt_area: the chosen entry is copied into the text box, then the selection is
    ''' cleared, so the combo never keeps a selected value of its own.
    ''' </summary>
    Private Sub cb_area_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            ' Resetting SelectedIndex at the end raises SelectionChanged again with index -1, and
            ' this check turns that second call into a no-op.
            If cb_area.SelectedIndex > -1 Then

                ' Only the right Shift key appends, while left Shift or no key replaces. Example:
                ' with text "a*" and choice "b", right Shift gives "a*b" and otherwise the text
                ' becomes "b".
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    ' The & operator converts the selected item to text before joining it to the
                    ' existing text.
                    Me.txt_area.Text &= Me.cb_area.SelectedItem
                Else
                    Me.txt_area.Text = Me.cb_area.SelectedItem
                End If
                ' Clearing the selection re-arms the picker, because choosing the item that is
                ' already selected would raise no SelectionChanged.
                cb_area.SelectedIndex = -1

            End If
        End If
    End Sub
#End Region

#Region "Text objetos vectoriales"
    ''' <summary>
    ''' Stores the text in m_geom.subgroup exactly as typed, with no parsing or checks. An empty box
    ''' stores an empty string.
    ''' </summary>
    Private Sub txt_subgroup_TextChanged(sender As Object, e As TextChangedEventArgs)


        If Not FirstLoad Then
            Me.m_geom.subgroup = Me.txt_subgroup.Text
        End If

    End Sub
#End Region
#Region "separable"
    ''' <summary>
    ''' Same picker rule as cb_area. Setting txt_subgroup.Text here fires txt_subgroup_TextChanged,
    ''' and that handler is what updates m_geom.subgroup.
    ''' </summary>
    Private Sub cb_subgroup_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_subgroup.SelectedIndex > -1 Then


                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_subgroup.Text &= Me.cb_subgroup.SelectedItem
                Else
                    Me.txt_subgroup.Text = Me.cb_subgroup.SelectedItem
                End If
                cb_subgroup.SelectedIndex = -1


            End If
        End If
    End Sub

#End Region

#Region "Text objetos vectoriales"

    ''' <summary>
    ''' The conds text is kept verbatim in m_geom.conds. Any interpretation of it happens outside
    ''' this handler.
    ''' </summary>
    Private Sub txt_conds_TextChanged(sender As Object, e As TextChangedEventArgs)

        If Not FirstLoad Then
            m_geom.conds = txt_conds.Text
        End If

    End Sub

    ''' <summary>
    ''' Picker for txt_conds. Its value reaches m_geom.conds only through txt_conds_TextChanged.
    ''' </summary>
    Private Sub cb_conds_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_conds.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_conds.Text &= Me.cb_conds.SelectedItem
                Else
                    Me.txt_conds.Text = Me.cb_conds.SelectedItem
                End If
                cb_conds.SelectedIndex = -1

            End If
        End If
    End Sub

#End Region

#Region "CANTIDAD PURA A TOMAR EN CUENTA"
    ''' <summary>
    ''' Switching x0's toggle on makes three changes: it sets g_isAES_x0, tints the text box to mark
    ''' that mode, and reveals cb_x0, so the picker is offered only while the flag is set.
    ''' </summary>
    Private Sub lbl_x0_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_x0 = True
            ' A new brush is built from an ARGB hex string on every check. ConvertFromString
            ' returns Object, which VB converts implicitly to the Color the brush needs.
            txt_x0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_x0.Visibility = Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Switching off reverses all three changes but leaves txt_x0's text and m_geom.x0 untouched,
    ''' so a value entered in either mode stays in place.
    ''' </summary>
    Private Sub lbl_x0_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_x0 = False
            txt_x0.Background = New SolidColorBrush(Colors.White)
            cb_x0.Visibility = Visibility.Collapsed
        End If
    End Sub
    ''' <summary>
    ''' The same text box serves both modes, and only g_isAES_x0 tells m_geom how to read this text.
    ''' </summary>
    Private Sub txt_x0_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.x0 = txt_x0.Text
        End If
    End Sub

    ''' <summary>
    ''' cb_x0 is collapsed unless the toggle is on, so in practice this picker only fills txt_x0
    ''' while g_isAES_x0 is true.
    ''' </summary>
    Private Sub cb_x0_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_x0.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_x0.Text &= Me.cb_x0.SelectedItem
                Else
                    Me.txt_x0.Text = Me.cb_x0.SelectedItem
                End If
                cb_x0.SelectedIndex = -1

            End If
        End If
    End Sub
#End Region

#Region "CANTIDAD PURA A TOMAR EN CUENTA"
    ''' <summary>
    ''' Toggle for y0, paired with g_isAES_y0. It mirrors x0's checked handler.
    ''' </summary>
    Private Sub lbl_y0_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_y0 = True
            txt_y0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_y0.Visibility = Visibility.Visible
        End If

    End Sub
    ''' <summary>
    ''' Restores the white background and hides cb_y0. The y0 text is kept.
    ''' </summary>
    Private Sub lbl_y0_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_y0 = False
            txt_y0.Background = New SolidColorBrush(Colors.White)
            cb_y0.Visibility = Visibility.Collapsed
        End If
    End Sub
    Private Sub txt_y0_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.y0 = txt_y0.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_y0. Appending needs the right Shift key.
    ''' </summary>
    Private Sub cb_y0_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_y0.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_y0.Text &= Me.cb_y0.SelectedItem
                Else
                    Me.txt_y0.Text = Me.cb_y0.SelectedItem
                End If
                cb_y0.SelectedIndex = -1

            End If
        End If
    End Sub
#End Region

#Region "CANTIDAD PURA A TOMAR EN CUENTA"
    ''' <summary>
    ''' Toggle for r. It sets g_isAES_r and shows cb_r.
    ''' </summary>
    Private Sub lbl_r_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_r = True
            txt_r.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_r.Visibility = Visibility.Visible
        End If
    End Sub
    Private Sub lbl_r_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_r = False
            txt_r.Background = New SolidColorBrush(Colors.White)
            cb_r.Visibility = Visibility.Collapsed
        End If
    End Sub
    ''' <summary>
    ''' The radius text goes to m_geom.r unparsed.
    ''' </summary>
    Private Sub txt_r_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.r = txt_r.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_r, which is visible only while r's toggle is on.
    ''' </summary>
    Private Sub cb_r_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_r.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_r.Text &= Me.cb_r.SelectedItem
                Else
                    Me.txt_r.Text = Me.cb_r.SelectedItem
                End If
                cb_r.SelectedIndex = -1

            End If
        End If
    End Sub

#End Region


#Region "CANTIDAD PURA A TOMAR EN CUENTA"
    ''' <summary>
    ''' Toggle for start, paired with g_isAES_start.
    ''' </summary>
    Private Sub lbl_start_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_start = True
            txt_start.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_start.Visibility = Visibility.Visible
        End If
    End Sub
    Private Sub lbl_start_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_start = False
            txt_start.Background = New SolidColorBrush(Colors.White)
            cb_start.Visibility = Visibility.Collapsed
        End If
    End Sub
    ''' <summary>
    ''' The start text is copied into m_geom.start as typed.
    ''' </summary>
    Private Sub txt_start_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.start = txt_start.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_start. Each pick either replaces or extends the text.
    ''' </summary>
    Private Sub cb_start_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_start.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_start.Text &= Me.cb_start.SelectedItem
                Else
                    Me.txt_start.Text = Me.cb_start.SelectedItem
                End If
                cb_start.SelectedIndex = -1

            End If
        End If
    End Sub
#End Region

#Region "CANTIDAD PURA A TOMAR EN CUENTA"
    ''' <summary>
    ''' Toggle for end, paired with g_isAES_end.
    ''' </summary>
    Private Sub lbl_end_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_end = True
            txt_end.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_end.Visibility = Visibility.Visible
        End If
    End Sub
    Private Sub lbl_end_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_end = False
            txt_end.Background = New SolidColorBrush(Colors.White)
            cb_end.Visibility = Visibility.Collapsed
        End If
    End Sub
    Private Sub txt_end_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            ' The member is named _end, since End is a reserved word in Visual Basic.
            m_geom._end = txt_end.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_end. Its selection is cleared after each use.
    ''' </summary>
    Private Sub cb_end_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_end.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_end.Text &= Me.cb_end.SelectedItem
                Else
                    Me.txt_end.Text = Me.cb_end.SelectedItem
                End If
                cb_end.SelectedIndex = -1

            End If
        End If
    End Sub
#End Region

#Region "CANTIDAD PURA A TOMAR EN CUENTA"
    ''' <summary>
    ''' Toggle for r0, paired with g_isAES_r0.
    ''' </summary>
    Private Sub lbl_r0_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_r0 = True
            txt_r0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_r0.Visibility = Visibility.Visible
        End If
    End Sub
    Private Sub lbl_r0_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_r0 = False
            txt_r0.Background = New SolidColorBrush(Colors.White)
            cb_r0.Visibility = Visibility.Collapsed
        End If
    End Sub
    Private Sub txt_r0_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            ' The r0 text goes to m_geom.r0 unparsed.
            m_geom.r0 = txt_r0.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_r0, shown only while its toggle is on.
    ''' </summary>
    Private Sub cb_r0_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_r0.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_r0.Text &= Me.cb_r0.SelectedItem
                Else
                    Me.txt_r0.Text = Me.cb_r0.SelectedItem
                End If
                cb_r0.SelectedIndex = -1

            End If
        End If
    End Sub
#End Region
#Region "CANTIDAD PURA A TOMAR EN CUENTA"
    ''' <summary>
    ''' The expand toggle drives g_isAES_explode. No m_geom flag carries the expand name.
    ''' </summary>
    Private Sub lbl_expand_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_explode = True
            txt_expand.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
            cb_expand.Visibility = Visibility.Visible
        End If
    End Sub
    Private Sub lbl_expand_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            m_geom.g_isAES_explode = False
            txt_expand.Background = New SolidColorBrush(Colors.White)
            cb_expand.Visibility = Visibility.Collapsed
        End If
    End Sub
    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            ' Text from txt_expand is stored in m_geom.explode, so a search for "expand" will not
            ' find where the value ends up.
            m_geom.explode = txt_expand.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_expand, following the same append-or-replace rule.
    ''' </summary>
    Private Sub cb_expand_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then
            If cb_expand.SelectedIndex > -1 Then

                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_expand.Text &= Me.cb_expand.SelectedItem
                Else
                    Me.txt_expand.Text = Me.cb_expand.SelectedItem
                End If
                cb_expand.SelectedIndex = -1

            End If
        End If
    End Sub
#End Region

#Region "FUERA DE GEOMETRIAS"
    ''' <summary>
    ''' min_width has no mode toggle, so its text is always stored as typed and its picker is never
    ''' hidden by code in this class.
    ''' </summary>
    Private Sub txt_min_width_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not FirstLoad Then
            m_geom.min_width = txt_min_width.Text
        End If
    End Sub
    ''' <summary>
    ''' Picker for txt_min_width. Holding right Shift appends, and anything else replaces.
    ''' </summary>
    Private Sub cb_min_width_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not FirstLoad Then

            If cb_min_width.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    Me.txt_min_width.Text &= Me.cb_min_width.SelectedItem
                Else
                    Me.txt_min_width.Text = Me.cb_min_width.SelectedItem
                End If
                ' The reset runs only after a real pick, and the -1 check above absorbs the extra
                ' event it raises.
                cb_min_width.SelectedIndex = -1
            End If

        End If

    End Sub
#End Region

End Class
