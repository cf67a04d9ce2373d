' A WPF property panel for editing a custom annotation whose grob expression and x/y bounds are
' kept as text. On its first load it copies CurrentObject's values into the text boxes. It also
' fills the add menu with the other Plot, Table, Image and Text entries of
' My.Application.lst_Plot. Each text box's change handler writes its text straight back to the
' matching CurrentObject field. Menu clicks only set text box contents, so picked values reach the
' object the same way typed ones do.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Imaging

Public Class prop_annotation_custom
    Property CurrentObject As DataClass.annotation_custom

    ''' <summary>
    ''' Loaded can fire again when the panel re-enters the visual tree, so this flag stops the menu
    ''' items from being added a second time.
    ''' </summary>
    Private firstLoad As Boolean = True

    Private Sub prop_annotation_custom_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If firstLoad = True Then
            Dim i As Integer

            ' CurrentObject must be assigned before the panel loads, because its fields and parent
            ' are read here.
            txt_grob.Text = CurrentObject.grob
            txt_xmin.Text = CurrentObject.xmin
            txt_xmax.Text = CurrentObject.xmax
            txt_ymin.Text = CurrentObject.ymin
            txt_ymax.Text = CurrentObject.ymax

            ' The annotation's own parent is skipped by Name, as are entries of any other kind.
            ' Each item is tagged with the entry's Name so VisualClick can find it again.
            For i = 0 To My.Application.lst_Plot.Count - 1
                If My.Application.lst_Plot(i).Name <> CurrentObject.parent.Name Then
                    If My.Application.lst_Plot(i).Text = "Plot" Or My.Application.lst_Plot(i).Text = "Table" Or My.Application.lst_Plot(i).Text = "Image" Or My.Application.lst_Plot(i).Text = "Text" Then
                        Dim mnu As New MenuItem
                        mnu.Header = My.Application.lst_Plot(i).Name
                        mnu.Tag = My.Application.lst_Plot(i).Name

                        Dim img As New Image

                        If My.Application.lst_Plot(i).Text = "Plot" Then
                            img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                            img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                            img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                            img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                        End If

                        mnu.Icon = img
                        AddHandler mnu.Click, AddressOf VisualClick

                        Me.mnuAdd.Items.Add(mnu)
                    End If
                End If
            Next

            firstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Finds the clicked name in lst_Plot. A Plot is wrapped so the R code turns the ggplot into a
    ''' grob: "p1" becomes "ggplotGrob(p1)". Other kinds use the name as is. With no match the text
    ''' is unchanged, and with duplicate names the last match wins.
    ''' </summary>
    Private Sub VisualClick(sender As Object, e As RoutedEventArgs)
        ' The tag is read through late binding on an Object sender.
        Dim Nam As String = sender.tag
        Dim i As Integer

        For i = 0 To My.Application.lst_Plot.Count - 1
            If My.Application.lst_Plot(i).Name = Nam Then
                If My.Application.lst_Plot(i).Text = "Plot" Then
                    txt_grob.Text = "ggplotGrob(" & Nam & ")"
                ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                    txt_grob.Text = Nam
                ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                    txt_grob.Text = Nam
                ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                    txt_grob.Text = Nam
                End If
            End If
        Next
    End Sub


    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Return Then
            ' Pressing Enter runs the main window's plot. This cast assumes the application's main
            ' window is a MainWindow.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_grob_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The text is stored exactly as typed, with no validation.
        CurrentObject.grob = txt_grob.Text
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Inserts a default rounded-rectangle grob from R's grid package.
        txt_grob.Text = "grid::roundrectGrob()"
    End Sub

    Private Sub txt_xmin_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.xmin = txt_xmin.Text
    End Sub

    Private Sub txt_xmax_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.xmax = txt_xmax.Text
    End Sub
    ''' <summary>
    ''' In ggplot2, -Inf and Inf place the annotation at the panel's edges.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_xmin.Text = "-Inf"
    End Sub
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_xmax.Text = "Inf"
    End Sub

    Private Sub txt_ymin_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ymin = txt_ymin.Text
    End Sub
    Private Sub txt_ymax_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.ymax = txt_ymax.Text
    End Sub
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_ymin.Text = "-Inf"
    End Sub
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_ymax.Text = "Inf"
    End Sub
End Class
