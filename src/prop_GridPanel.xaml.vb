' Loads a grid-layout object into an editor panel and writes each edit back to it. On the first
' Loaded event it copies the layout's fields into text boxes, two combo boxes and a check box, and
' fills a menu with every other visual in the application's plot list. Clicking one of those menu
' items appends its name to the visuals text. Each change handler writes its control's value to
' the same layout fields, but only once firstLoad is False, so filling the controls during load
' does not echo back. CurrentGridPanel has to be set before the panel loads.
Imports System.Windows.Markup
Imports System.Xml.XPath
Partial Public Class prop_GridPanel

    ''' <summary>
    ''' Layout being edited; every handler reads from or writes to this one instance.
    ''' </summary>
    Public CurrentGridPanel As DataClass._grid_layout

    ''' <summary>
    ''' Blocks write-back while Loaded fills the controls. It is cleared only at the end of the
    ''' first Loaded run, and later Loaded events then skip the whole setup, so the menu is not
    ''' built twice.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_GridPanel_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            If firstLoad = True Then


                txt_visuals.Text = CurrentGridPanel.Plots

                ' Skips the entry whose Name equals this layout's Name, so a grid panel is never
                ' offered as its own member. The name is stored as both Header and Tag because
                ' VisualClick reads the Tag.
                For y = 0 To My.Application.lst_Plot.Count - 1
                    If My.Application.lst_Plot(y).Name <> CurrentGridPanel.Name Then
                        Dim item As New MenuItem
                        item.Header = My.Application.lst_Plot(y).Name
                        item.Tag = My.Application.lst_Plot(y).Name
                        Dim icone As New Image

                        ' Picks the icon from the visual's kind held in Text. A kind not listed
                        ' here still gets an Image, but with no Source.
                        If My.Application.lst_Plot(y).Text = "Plot" Then
                            icone.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(y).Text = "Table" Then
                            icone.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(y).Text = "Image" Then
                            icone.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(y).Text = "Text" Then
                            icone.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(y).Text = "Pairs" Then
                            icone.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(y).Text = "TextParagraph" Then
                            icone.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(y).Text = "GridPanel" Then
                            icone.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                        ElseIf My.Application.lst_Plot(y).Text = "Annotation" Then
                            icone.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                        End If

                        item.Icon = icone

                        AddHandler item.Click, AddressOf VisualClick

                        mnu_VisualSelect.Items.Add(item)
                    End If
                Next

                txt_ncol.Text = CurrentGridPanel.ncol
                txt_nrow.Text = CurrentGridPanel.nrow
                txt_labels.Text = CurrentGridPanel.labels

                ' This index order must match cb_align_SelectionChanged, so "v" loads as 2 and
                ' writes back as "v". Any other value leaves the selection unchanged.
                If CurrentGridPanel.align = "none" Then
                    cb_align.SelectedIndex = 0
                ElseIf CurrentGridPanel.align = "h" Then
                    cb_align.SelectedIndex = 1
                ElseIf CurrentGridPanel.align = "v" Then
                    cb_align.SelectedIndex = 2
                ElseIf CurrentGridPanel.align = "hv" Then
                    cb_align.SelectedIndex = 3
                End If

                txt_widths.Text = CurrentGridPanel.widths
                txt_heights.Text = CurrentGridPanel.heights

                ' Uses the same order as the array in cb_legend_SelectionChanged. For example,
                ' "bottom" loads as index 2 and index 2 maps back to "bottom".
                If CurrentGridPanel.legend = "none" Then
                    cb_legend.SelectedIndex = 0
                ElseIf CurrentGridPanel.legend = "top" Then
                    cb_legend.SelectedIndex = 1
                ElseIf CurrentGridPanel.legend = "bottom" Then
                    cb_legend.SelectedIndex = 2
                ElseIf CurrentGridPanel.legend = "left" Then
                    cb_legend.SelectedIndex = 3
                ElseIf CurrentGridPanel.legend = "right" Then
                    cb_legend.SelectedIndex = 4
                End If

                ' Setting IsChecked raises Checked or Unchecked. Those handlers ignore it here
                ' because firstLoad is still True.
                If CurrentGridPanel.common_legend = True Then
                    cb_common_legend.IsChecked = True
                Else
                    cb_common_legend.IsChecked = False
                End If

                If firstLoad = True Then
                    firstLoad = False
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_visuals_KeyUp(sender As Object, e As KeyEventArgs)

        Try

            ' Only Enter triggers the run. The main window's plot handler is called with Nothing
            ' for both arguments, and any error it raises is swallowed.
            If e.Key = Key.Enter Then

                Dim x As MainWindow = My.Application.MainWindow
                x.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' All the TextChanged handlers follow this pattern: after load they copy the box's full text
    ''' straight into the matching field on each keystroke.
    ''' </summary>
    Private Sub txt_visuals_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentGridPanel.Plots = txt_visuals.Text
        End If
    End Sub

    Private Sub txt_nrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentGridPanel.nrow = txt_nrow.Text
        End If
    End Sub

    Private Sub txt_ncol_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentGridPanel.ncol = txt_ncol.Text
        End If
    End Sub


    ''' <summary>
    ''' Appends the clicked visual's name as a comma-separated entry. Starting from "" and clicking
    ''' Plot2 gives "Plot2"; clicking Plot3 next gives "Plot2, Plot3". The change reaches Plots
    ''' through txt_visuals_TextChanged.
    ''' </summary>
    Private Sub VisualClick(sender As Object, e As RoutedEventArgs)
        Try

            ' The sender is late-bound, so this relies on the sender having a Tag, as the
            ' MenuItems built in Loaded do.
            Dim valor As String = sender.tag
            If txt_visuals.Text = "" Then
                txt_visuals.Text = valor
            Else
                txt_visuals.Text = txt_visuals.Text & ", " & valor
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Replaces whatever is typed with the sample text "Plot1, Plot2", but only after load.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            txt_visuals.Text = "Plot1, Plot2"
        End If
    End Sub

    ''' <summary>
    ''' The label presets change only the text box; txt_labels_TextChanged then stores the value.
    ''' The doubled quotes make the stored text include literal quotation marks around AUTO.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = """AUTO"""
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = """auto"""
    End Sub
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "NULL"
    End Sub
    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "c(""A1"", ""B1"")"
    End Sub

    Private Sub txt_widths_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentGridPanel.widths = txt_widths.Text
        End If
    End Sub

    Private Sub txt_heigths_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentGridPanel.heights = txt_heights.Text
        End If
    End Sub
    ''' <summary>
    ''' The width and height presets put either the expression c(2,1) or 1 into the box, and the
    ''' TextChanged handlers store it.
    ''' </summary>
    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_widths.Text = "c(2,1)"
    End Sub
    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        txt_widths.Text = "1"
    End Sub
    Private Sub MenuItem_Click_8(sender As Object, e As RoutedEventArgs)
        txt_heights.Text = "c(2,1)"
    End Sub
    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        txt_heights.Text = "1"
    End Sub

    ''' <summary>
    ''' Checked and Unchecked together keep common_legend equal to the box's state after load.
    ''' </summary>
    Private Sub cb_common_legend_Checked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentGridPanel.common_legend = True
        End If

    End Sub

    Private Sub cb_common_legend_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not firstLoad Then
            CurrentGridPanel.common_legend = False
        End If
    End Sub

    Private Sub cb_align_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If Not firstLoad Then
                ' With no selection (index -1), no branch matches and align keeps its previous
                ' value.
                If cb_align.SelectedIndex = 0 Then
                    CurrentGridPanel.align = "none"
                ElseIf cb_align.SelectedIndex = 1 Then
                    CurrentGridPanel.align = "h"
                ElseIf cb_align.SelectedIndex = 2 Then
                    CurrentGridPanel.align = "v"
                ElseIf cb_align.SelectedIndex = 3 Then
                    CurrentGridPanel.align = "hv"
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the legend position back in the index order used when the panel loaded.
    ''' </summary>
    Private Sub cb_legend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The index selects the position name from the literal array, so index 4 stores "right".
        If Not firstLoad Then
            CurrentGridPanel.legend = {"none", "top", "bottom", "left", "right"}(cb_legend.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Stores label text exactly as typed or chosen from the presets.
    ''' </summary>
    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentGridPanel.labels = txt_labels.Text
        End If
    End Sub
End Class
