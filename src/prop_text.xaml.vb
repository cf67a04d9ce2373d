' Provides a property panel for editing a _Text object. When the panel first loads it copies the
' object's fields into plain text boxes and into editor controls; each editor control is given the
' object and a field name through Obj and mode. After that, change handlers write each edit back
' to currentText. currentText must be assigned before Loaded fires. The firstLoad flag makes that
' copy happen only once, even if Loaded fires again.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Norvetix.DataClass
Public Class prop_text
    Public currentText As _Text
    ''' <summary>
    ''' Stays True until the first load finishes, so a later Loaded event does not overwrite edits
    ''' with the object's values.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Private Sub prop_text_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            If firstLoad = True Then
                txt_label.Text = currentText.Label
                txt_x.Text = currentText.x
                txt_y.Text = currentText.y
                txt_hjust.txt_T.Text = currentText.hjust
                txt_hjust.Obj = currentText
                txt_hjust.mode = "hjust"
                ' Drops the last three context-menu entries of the hjust editor. The menu needs at
                ' least three items here, otherwise RemoveAt(-1) throws and the rest of the load
                ' is skipped by the Catch.
                Dim mycontext = txt_hjust.txt_T.ContextMenu
                mycontext.Items.RemoveAt(mycontext.Items.Count - 1)
                mycontext.Items.RemoveAt(mycontext.Items.Count - 1)
                mycontext.Items.RemoveAt(mycontext.Items.Count - 1)
                mycontext = txt_vjust.txt_T.ContextMenu
                txt_vjust.txt_T.Text = currentText.vjust
                txt_vjust.Obj = currentText
                txt_vjust.mode = "vjust"
                ' The vjust editor's menu is trimmed the same way, after its text, object and mode
                ' are set.
                mycontext = txt_vjust.txt_T.ContextMenu
                mycontext.Items.RemoveAt(mycontext.Items.Count - 1)
                mycontext.Items.RemoveAt(mycontext.Items.Count - 1)
                mycontext.Items.RemoveAt(mycontext.Items.Count - 1)
                txt_rot.Text = currentText.rot
                If currentText.check_overlap = True Then
                    cb_Check_overlap.IsChecked = True
                Else
                    cb_Check_overlap.IsChecked = False
                End If
                txt_colour.txt_T.Text = currentText.col
                txt_colour.Obj = currentText
                ' Mode names the field on _Text, so it must match that class's field spelling,
                ' such as "col" rather than "color".
                txt_colour.Mode = "col"
                txt_alpha.txt_T.Text = currentText.alpha
                txt_alpha.Obj = currentText
                txt_alpha.Mode = "alpha"

                txt_font_size.Text = currentText.fontsize
                txt_font_family.txt_T.Text = currentText.fontfamily
                txt_font_family.Obj = currentText
                txt_font_family.mode = "fontfamily"
                txt_fontface.txt_T.Text = currentText.fontface
                txt_fontface.Obj = currentText
                txt_fontface.mode = "fontface"
                txt_lineheight.Text = currentText.lineheight

                If firstLoad = True Then
                    firstLoad = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txt_label_TextChanged(sender As Object, e As TextChangedEventArgs)
        currentText.Label = txt_label.Text
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Doubled quotes become literal quotes, so the box holds the code text c("Sample text.")
        ' rather than bare words.
        txt_label.Text = "c(""Sample text."")"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Try
            ' ShowDialog blocks until the math editor closes, so IsApply and ReturnCode are read
            ' only after the user is done.
            Dim PlotMathWin As New win_PlotMath
            PlotMathWin.ShowDialog()
            If PlotMathWin.IsApply = True And PlotMathWin.myeditor.Text <> "" Then
                Dim result As String = "expression(" + PlotMathWin.ReturnCode + ")"
                ' The caret is saved before Text is reassigned, because replacing Text resets the
                ' selection.
                Dim position As Integer = txt_label.SelectionStart
                txt_label.Text = txt_label.Text.Remove(txt_label.SelectionStart, txt_label.SelectionLength)
                ' For "abcd" with "c" selected (start 2, length 1) and a result of
                ' "expression(x)", the removal gives "abd". The insert then gives
                ' "abexpression(x)d", and the caret lands at 2 + 13 = 15.
                txt_label.Text = txt_label.Text.Insert(position, result)
                txt_label.SelectionStart = position + result.Length
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txt_label_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Enter re-runs the plot by calling the main window's run handler directly. This needs
            ' Application.Current.MainWindow to be a MainWindow, or CType throws.
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The edit is copied into currentText on every text change, so the model always tracks the
    ''' box.
    ''' </summary>
    Private Sub txt_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        currentText.x = txt_x.Text
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        currentText.y = txt_y.Text
    End Sub

    Private Sub txt_font_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        currentText.fontsize = txt_font_size.Text
    End Sub

    Private Sub txt_lineheight_TextChanged(sender As Object, e As TextChangedEventArgs)
        currentText.lineheight = txt_lineheight.Text
    End Sub

    Private Sub txt_rot_TextChanged(sender As Object, e As TextChangedEventArgs)
        currentText.rot = txt_rot.Text
    End Sub

    ''' <summary>
    ''' The Checked and Unchecked handlers together keep check_overlap equal to the checkbox state.
    ''' </summary>
    Private Sub cb_Check_overlap_Checked(sender As Object, e As RoutedEventArgs)
        currentText.check_overlap = True
    End Sub

    Private Sub cb_Check_overlap_Unchecked(sender As Object, e As RoutedEventArgs)
        currentText.check_overlap = False
    End Sub
End Class
