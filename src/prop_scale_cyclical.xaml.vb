' Shows a property panel for a cyclical scale with a shared scale editor and only the one value
' editor that matches the scale's kind. On the first Loaded event it hands the object to
' scale_prop and hides all five label, text and image trios. It then compares CurrentObject.Text
' with five scale names, binds the matching text editor to the object in "values" mode and shows
' that trio. The firstLoad flag stops this setup from running again.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_scale_cyclical
    ''' <summary>
    ''' This field is untyped, so Text and values are resolved late, at run time. It must be
    ''' assigned before the control loads.
    ''' </summary>
    Public CurrentObject
    Dim firstLoad As Boolean = True
    Private Sub prop_scale_cyclical_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Loaded can fire again when the control is re-added to the visual tree, so the setup is
        ' limited to the first time.
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            ' Everything is hidden first so that at most one editor trio ends up visible. If Text
            ' matches none of the five names, all of them stay hidden.
            lbl_alpha.Visibility = Visibility.Collapsed
            lbl_color.Visibility = Visibility.Collapsed
            lbl_fill.Visibility = Visibility.Collapsed
            lbl_linetype.Visibility = Visibility.Collapsed
            lbl_size.Visibility = Visibility.Collapsed
            txt_alpha.Visibility = Visibility.Collapsed
            txt_color.Visibility = Visibility.Collapsed
            txt_fill.Visibility = Visibility.Collapsed
            txt_linetype.Visibility = Visibility.Collapsed
            txt_size.Visibility = Visibility.Collapsed
            img_alpha.Visibility = Visibility.Collapsed
            img_color.Visibility = Visibility.Collapsed
            img_fill.Visibility = Visibility.Collapsed
            img_linetype.Visibility = Visibility.Collapsed
            img_size.Visibility = Visibility.Collapsed
            ' For example, a Text of "scale_fill_cyclical" skips this branch and shows only the
            ' fill trio.
            If CurrentObject.Text = "scale_colour_cyclical" Then
                ' The object is assigned before Mode so the editor has a target when it is told
                ' that "values" is the property to edit.
                txt_color.Obj = CurrentObject
                txt_color.Mode = "values"
                txt_color.txt_T.Text = CurrentObject.values
                lbl_color.Visibility = Visibility.Visible
                txt_color.Visibility = Visibility.Visible
                img_color.Visibility = Visibility.Visible
            ElseIf CurrentObject.Text = "scale_fill_cyclical" Then
                txt_fill.Obj = CurrentObject
                txt_fill.Mode = "values"
                txt_fill.txt_T.Text = CurrentObject.values
                lbl_fill.Visibility = Visibility.Visible
                txt_fill.Visibility = Visibility.Visible
                img_fill.Visibility = Visibility.Visible
            ElseIf CurrentObject.Text = "scale_alpha_cyclical" Then
                txt_alpha.Obj = CurrentObject
                txt_alpha.Mode = "values"
                txt_alpha.txt_T.Text = CurrentObject.values
                lbl_alpha.Visibility = Visibility.Visible
                txt_alpha.Visibility = Visibility.Visible
                img_alpha.Visibility = Visibility.Visible
            ElseIf CurrentObject.Text = "scale_size_cyclical" Then
                txt_size.Obj = CurrentObject
                txt_size.Mode = "values"
                txt_size.txt_T.Text = CurrentObject.values
                lbl_size.Visibility = Visibility.Visible
                txt_size.Visibility = Visibility.Visible
                img_size.Visibility = Visibility.Visible
            ElseIf CurrentObject.Text = "scale_linetype_cyclical" Then
                txt_linetype.Obj = CurrentObject
                txt_linetype.mode = "values"
                txt_linetype.txt_T.Text = CurrentObject.values
                lbl_linetype.Visibility = Visibility.Visible
                txt_linetype.Visibility = Visibility.Visible
                img_linetype.Visibility = Visibility.Visible
            End If

            ' The flag is cleared only after a branch has run, so the first pass still counts as
            ' setup.
            firstLoad = False
        End If

    End Sub
End Class
