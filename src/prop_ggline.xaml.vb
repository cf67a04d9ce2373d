' A WPF property panel that edits one DataClass.ggLine held in CurrentObject. Load copies the
' object's colour, linetype, lineend, size, inherit_blank and arrow values into the controls, then
' shows or collapses them according to IsBlank. The change handlers write edits straight back to
' the same object. CurrentObject must be set before Load or any handler runs, because every member
' dereferences it. Toggling the blank checkbox updates IsBlank and calls Load again to refresh
' visibility.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_ggline

    Property CurrentObject As DataClass.ggLine

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter reruns the plot by calling the main window's plot button handler with null sender
        ' and args. The cast assumes the application's main window is a MainWindow.
        If e.Key = Key.Enter Then CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
    End Sub

    Public Sub Load()
        txt_color.txt_T.Text = CurrentObject.colour
        txt_linetype.txt_T.Text = CurrentObject.linetype

        ' Combo indexes 0, 1 and 2 mean round, butt and square, the same mapping used in
        ' cb_lineend_SelectionChanged. Any other lineend value leaves the previous selection in
        ' place.
        Select Case CurrentObject.lineend
            Case "round"
                cb_lineend.SelectedIndex = 0
            Case "butt"
                cb_lineend.SelectedIndex = 1
            Case "square"
                cb_lineend.SelectedIndex = 2
        End Select

        txt_size.txt_T.Text = CurrentObject.size

        txt_color.Obj = CurrentObject
        txt_linetype.Obj = CurrentObject
        txt_size.Obj = CurrentObject

        ' inherit_blank is kept as the string "TRUE" or "FALSE". The comparison is case-sensitive,
        ' so any other text unchecks the box.
        If CurrentObject.inherit_blank = "TRUE" Then
            lbl_inherit_blank.IsChecked = True
        Else
            lbl_inherit_blank.IsChecked = False
        End If

        txt_arrow.Text = CurrentObject.arrow

        ' The two branches toggle the same set of value controls, images and labels. A field added
        ' to one branch must also be added to the other.
        If CurrentObject.IsBlank = False Then
            chb_IsBlank.IsChecked = False
            txt_color.Visibility = Visibility.Visible
            txt_linetype.Visibility = Visibility.Visible
            cb_lineend.Visibility = Visibility.Visible
            txt_size.Visibility = Visibility.Visible

            img_color.Visibility = Visibility.Visible
            img_linetype.Visibility = Visibility.Visible
            img_lineend.Visibility = Visibility.Visible
            img_size.Visibility = Visibility.Visible

            lbl_color.Visibility = Visibility.Visible
            lbl_linetype.Visibility = Visibility.Visible
            lbl_lineend.Visibility = Visibility.Visible
            lbl_size.Visibility = Visibility.Visible

            lbl_inherit_blank.Visibility = Visibility.Visible
            img_inherit_blank.Visibility = Visibility.Visible


            lbl_arrow.Visibility = Visibility.Visible
            txt_arrow.Visibility = Visibility.Visible
            img_arrow.Visibility = Visibility.Visible

        Else
            chb_IsBlank.IsChecked = True
            txt_color.Visibility = Visibility.Collapsed
            txt_linetype.Visibility = Visibility.Collapsed
            cb_lineend.Visibility = Visibility.Collapsed
            txt_size.Visibility = Visibility.Collapsed

            img_color.Visibility = Visibility.Collapsed
            img_linetype.Visibility = Visibility.Collapsed
            img_lineend.Visibility = Visibility.Collapsed
            img_size.Visibility = Visibility.Collapsed



            lbl_color.Visibility = Visibility.Collapsed
            lbl_linetype.Visibility = Visibility.Collapsed
            lbl_lineend.Visibility = Visibility.Collapsed
            lbl_size.Visibility = Visibility.Collapsed
            lbl_inherit_blank.Visibility = Visibility.Collapsed
            img_inherit_blank.Visibility = Visibility.Collapsed


            lbl_arrow.Visibility = Visibility.Collapsed
            txt_arrow.Visibility = Visibility.Collapsed
            img_arrow.Visibility = Visibility.Collapsed

        End If
    End Sub


    ''' <summary>
    ''' With no selection (index -1), none of the branches match, so lineend stays unchanged.
    ''' </summary>
    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = "round"
        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = "butt"
        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = "square"
        End If
    End Sub

    ''' <summary>
    ''' Load sets IsChecked to the value it already has. WPF raises Checked only on a change, so
    ''' this does not loop.
    ''' </summary>
    Private Sub chb_IsBlank_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.IsBlank = True
        Load()
    End Sub

    Private Sub chb_IsBlank_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.IsBlank = False
        Load()
    End Sub

    ''' <summary>
    ''' Both this handler and the Unchecked one read IsChecked, so either one writes the string that
    ''' matches the box.
    ''' </summary>
    Private Sub lbl_inherit_blank_Checked(sender As Object, e As RoutedEventArgs)
        If lbl_inherit_blank.IsChecked Then
            CurrentObject.inherit_blank = "TRUE"
        Else
            CurrentObject.inherit_blank = "FALSE"
        End If
    End Sub

    Private Sub lbl_inherit_blank_Unchecked(sender As Object, e As RoutedEventArgs)
        If lbl_inherit_blank.IsChecked Then
            CurrentObject.inherit_blank = "TRUE"
        Else
            CurrentObject.inherit_blank = "FALSE"
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim myWin As New win_Arrow
        myWin.ShowDialog()
        ' The code is applied only when the dialog reports IsApply. Setting txt_arrow.Text then
        ' reaches txt_arrow_TextChanged, which stores it on the object.
        If myWin.IsApply Then txt_arrow.Text = myWin.GetCode
    End Sub

    Private Sub txt_arrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Every text change, including each keystroke, is written to arrow immediately.
        CurrentObject.arrow = txt_arrow.Text
    End Sub
End Class
