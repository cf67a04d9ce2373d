''' <summary>
''' Edits the title, subtitle, caption and x and y labels of a labs object through text boxes and
''' "as character" check boxes. The Loaded handler copies CurrentObject into the controls once.
''' After that, each TextChanged handler writes its box back to the matching property. Each
''' Checked/Unchecked handler sets one AsChar flag and recolors its box: the highlight brush when
''' the flag is set, white when it is not. Pressing Enter reruns the plot, and the two menu handlers
''' build plot-math expressions for the x and y labels.
''' </summary>
Public Class prop_labs
    ''' <summary>
    ''' Must be assigned before the control loads, because the Loaded handler reads it with no null
    ''' check and every edit handler writes into it.
    ''' </summary>
    Public CurrentObject As DataClass.labs

    ''' <summary>
    ''' Stays True until the first Loaded run has filled the boxes; it blocks a second fill when
    ''' Loaded fires again and keeps the TextChanged handlers from writing back during the fill.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_labs_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        If firstLoad Then

            txt_title.Text = CurrentObject.title
            txt_subtitle.Text = CurrentObject.Subtitle
            txt_caption.Text = CurrentObject.Caption

            txt_x.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y

            chb_title.IsChecked = CurrentObject.AsCharTitle
            chb_subtitle.IsChecked = CurrentObject.AsCharSubtitle
            chb_caption.IsChecked = CurrentObject.AsCharCaption
            chb_x.IsChecked = CurrentObject.AsCharX
            chb_y.IsChecked = CurrentObject.AsCharY

            ' The background is set in both branches, so each box starts in the color that matches
            ' its flag whatever color it had before.
            If CurrentObject.AsCharTitle Then
                txt_title.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
            Else
                txt_title.Background = New SolidColorBrush(Colors.White)
            End If

            If CurrentObject.AsCharSubtitle Then
                txt_subtitle.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
            Else
                txt_subtitle.Background = New SolidColorBrush(Colors.White)
            End If

            If CurrentObject.AsCharCaption Then
                txt_caption.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
            Else
                txt_caption.Background = New SolidColorBrush(Colors.White)
            End If

            If CurrentObject.AsCharX Then
                txt_x.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
            Else
                txt_x.Background = New SolidColorBrush(Colors.White)
            End If

            If CurrentObject.AsCharY Then
                txt_y.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
            Else
                txt_y.Background = New SolidColorBrush(Colors.White)
            End If

            ' Cleared only after every box is filled; clearing it earlier would let the
            ' TextChanged handlers copy the loaded values straight back into CurrentObject.
            firstLoad = False

        End If

    End Sub

    ''' <summary>
    ''' Each Checked/Unchecked pair keeps one AsChar flag and its box's highlight in step; x, y,
    ''' subtitle and caption repeat this pattern.
    ''' </summary>
    Private Sub chb_title_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharTitle = True
        txt_title.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
    End Sub

    Private Sub chb_title_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharTitle = False
        txt_title.Background = New SolidColorBrush(Colors.White)
    End Sub

    Private Sub chb_x_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharX = True
        txt_x.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
    End Sub

    Private Sub chb_x_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharX = False
        txt_x.Background = New SolidColorBrush(Colors.White)
    End Sub

    Private Sub chb_y_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharY = True
        txt_y.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
    End Sub

    Private Sub chb_y_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharY = False
        txt_y.Background = New SolidColorBrush(Colors.White)
    End Sub


    Private Sub txt_title_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.title = txt_title.Text
        End If
    End Sub

    Private Sub txt_x_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.x = txt_x.Text
        End If
    End Sub

    Private Sub txt_y_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.y = txt_y.Text
        End If
    End Sub

    ''' <summary>
    ''' Enter in any box using this handler reruns the plot through the main window's plot
    ''' definition; the cast throws if the main window is not a Norvetix.MainWindow.
    ''' </summary>
    Private Sub txt_Data_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(Application.Current.MainWindow, Norvetix.MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The dialog is modal, so its result is read only after it closes, and nothing changes unless
    ''' it reports IsApply and its editor is not empty. For ReturnCode "x^2" the box becomes
    ''' "expression(x^2)", and txt_x_TextChanged then stores that in CurrentObject.x.
    ''' </summary>
    Private Sub MenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim win As New win_PlotMath
        win.ShowDialog()
        If win.IsApply And win.myeditor.Text <> "" Then
            txt_x.Text = "expression(" & win.ReturnCode & ")"
            ' An expression must not be quoted as text, so AsCharX and the highlight are cleared.
            ' The box is unchecked as well, so its shown state matches AsCharX.
            chb_x.IsChecked = False
            ' Called directly because setting IsChecked to False on a box that is already
            ' unchecked raises no Unchecked event.
            chb_x_Unchecked(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same as the x menu handler but for the y label: it wraps the dialog's code in
    ''' expression(...) and clears AsCharY.
    ''' </summary>
    Private Sub MenuItem_Click_2(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim win As New win_PlotMath
        win.ShowDialog()
        If win.IsApply And win.myeditor.Text <> "" Then
            txt_y.Text = "expression(" & win.ReturnCode & ")"
            chb_y.IsChecked = False
            chb_y_Unchecked(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_subtitle_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharSubtitle = True
        txt_subtitle.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
    End Sub

    Private Sub chb_subtitle_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharSubtitle = False
        txt_subtitle.Background = New SolidColorBrush(Colors.White)
    End Sub

    Private Sub txt_subtitle_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.Subtitle = txt_subtitle.Text
        End If
    End Sub

    Private Sub chb_caption_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharCaption = True
        txt_caption.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFBFBA0"))
    End Sub

    Private Sub chb_caption_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.AsCharCaption = False
        txt_caption.Background = New SolidColorBrush(Colors.White)
    End Sub

    ''' <summary>
    ''' Like the other TextChanged handlers, this ignores edits until the first load has finished
    ''' and then copies the box's whole text into the object.
    ''' </summary>
    Private Sub txt_caption_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.Caption = txt_caption.Text
        End If
    End Sub

End Class
