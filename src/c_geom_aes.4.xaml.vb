' Keeps a set of geometry text fields in step with m_geom and lets combo boxes fill those fields.
' Each field has a text box whose TextChanged handler copies its text into the matching m_geom
' member. It also has a combo box whose SelectionChanged handler writes the chosen item into that
' text box, either replacing its text or, while right Shift is held, appending to it. Setting the
' text box raises TextChanged, so a combo pick flows on into m_geom in the same call chain. Every
' handler here does nothing while FirstLoad is True.
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class c_geom_aes
    Inherits System.Windows.Controls.UserControl

#Region "aesthetic mapping"

    ''' <summary>
    ''' Fills txt_conds from cb_conds by the same replace-or-append rule; this handler itself only
    ''' writes the text box, not m_geom.
    ''' </summary>
    Private Sub cb_conds_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If FirstLoad = False Then
            If cb_conds.SelectedIndex > -1 Then
                ' Right Shift held means append: with txt_conds holding "a > 1" and the item " &
                ' b" chosen, the result is "a > 1 & b"; otherwise the item replaces the text, and
                ' left Shift does not count.
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_conds.Text = txt_conds.Text & cb_conds.SelectedItem
                Else
                    txt_conds.Text = cb_conds.SelectedItem
                End If

                ' Clearing the selection lets the same item be picked again, and it raises
                ' SelectionChanged a second time, which the SelectedIndex > -1 test above turns
                ' into a no-op.
                cb_conds.SelectedIndex = -1
            End If
        End If


    End Sub

    ''' <summary>
    ''' Every edit, whether typed or coming from cb_x0, is copied at once into m_geom.x0 as raw
    ''' text, with no parsing or checking here.
    ''' </summary>
    Private Sub txt_x0_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.x0 = txt_x0.Text
        End If
    End Sub

    Private Sub cb_x0_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_x0.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    ' Setting Text here raises txt_x0_TextChanged, which stores the new value in
                    ' m_geom.x0.
                    txt_x0.Text = txt_x0.Text & cb_x0.SelectedItem
                Else
                    txt_x0.Text = cb_x0.SelectedItem
                End If

                ' Resetting to -1 leaves the combo box showing no selection, so it acts as a
                ' picker rather than holding a value; the nested call this raises stops at the
                ' index test.
                cb_x0.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_y0_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.y0 = txt_y0.Text
        End If
    End Sub


    Private Sub cb_y0_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_y0.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_y0.Text = txt_y0.Text & cb_y0.SelectedItem
                Else
                    txt_y0.Text = cb_y0.SelectedItem
                End If

                cb_y0.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as x0 and y0: txt_r feeds m_geom.r, and cb_r feeds txt_r.
    ''' </summary>
    Private Sub txt_r_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.r = txt_r.Text
        End If
    End Sub

    Private Sub cb_r_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_r.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_r.Text = txt_r.Text & cb_r.SelectedItem
                Else
                    txt_r.Text = cb_r.SelectedItem
                End If

                cb_r.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_start_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.start = txt_start.Text
        End If
    End Sub

    Private Sub cb_start_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_start.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_start.Text = txt_start.Text & cb_start.SelectedItem
                Else
                    txt_start.Text = cb_start.SelectedItem
                End If

                cb_start.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_end_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            ' The target member is _end; a plain end would clash with the Visual Basic keyword
            ' End.
            m_geom._end = txt_end.Text
        End If
    End Sub

    Private Sub cb_end_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_end.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_end.Text = txt_end.Text & cb_end.SelectedItem
                Else
                    txt_end.Text = cb_end.SelectedItem
                End If

                cb_end.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_r0_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.r0 = txt_r0.Text
        End If
    End Sub

    Private Sub cb_r0_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_r0.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_r0.Text = txt_r0.Text & cb_r0.SelectedItem
                Else
                    txt_r0.Text = cb_r0.SelectedItem
                End If

                cb_r0.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' As with the other fields, the text goes to m_geom.explode unchanged, so clearing the box
    ''' clears the stored text too.
    ''' </summary>
    Private Sub txt_explode_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.explode = txt_explode.Text
        End If
    End Sub

    Private Sub cb_explode_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_explode.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_explode.Text = txt_explode.Text & cb_explode.SelectedItem
                Else
                    txt_explode.Text = cb_explode.SelectedItem
                End If

                cb_explode.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub txt_min_width_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            m_geom.min_width = txt_min_width.Text
        End If
    End Sub

    ''' <summary>
    ''' Last pair of the region; cb_min_width appends while right Shift is held and then resets to
    ''' -1, like the others.
    ''' </summary>
    Private Sub cb_min_width_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_min_width.SelectedIndex > -1 Then
                If Keyboard.IsKeyDown(Key.RightShift) = True Then
                    txt_min_width.Text = txt_min_width.Text & cb_min_width.SelectedItem
                Else
                    txt_min_width.Text = cb_min_width.SelectedItem
                End If

                cb_min_width.SelectedIndex = -1
            End If
        End If
    End Sub

#End Region

End Class
