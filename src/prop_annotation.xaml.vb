''' <summary>
''' Property panel that edits one annotation object, CurrentAnnotation, through text boxes, a
''' position combo box and pick-lists of other named items. On the first Loaded event it copies the
''' annotation's values into the controls and builds context menus from My.Application.lst_Plot.
''' After that, each TextChanged or SelectionChanged handler writes its control's value straight
''' back into the matching field of CurrentAnnotation. Menu clicks only set a text box, so their
''' effect reaches the annotation through that box's TextChanged handler. CurrentAnnotation must be
''' assigned before the panel loads, and the firstLoad flag decides whether the load block and the
''' Visual write-back run.
''' </summary>
Public Class prop_annotation
    ''' <summary>
    ''' Must be set by the caller before Loaded fires, because every handler reads or writes it
    ''' without a null check.
    ''' </summary>
    Public CurrentAnnotation As DataClass._Annotation
    ''' <summary>
    ''' Stays True until the first Loaded pass finishes; it keeps the menus from being built twice
    ''' and holds back the Visual write-back during that pass.
    ''' </summary>
    Public firstLoad As Boolean = True

    Private Sub prop_annotation_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad = True Then
            ' While firstLoad is still True, txt_visual_TextChanged skips its write-back, so this
            ' assignment does not feed back into CurrentAnnotation.Visual.
            txt_visual.Text = CurrentAnnotation.Visual


            ' Builds the Visual box's context menu from every listed item except the one whose
            ' Name equals this annotation's Name, so an annotation cannot pick itself. Each item's
            ' Tag carries that Name, which VisualClick copies into txt_visual.
            For i = 0 To My.Application.lst_Plot.Count - 1
                If My.Application.lst_Plot(i).Name <> CurrentAnnotation.Name Then

                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    ' Picks an icon from the item's Text kind. A kind outside these eight leaves
                    ' the Image without a Source, so that menu entry shows no icon.
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf VisualClick
                    cnt_menu.Items.Add(item)
                End If
            Next
            ' This second pass keeps only entries whose Text is "Text" and adds each one to all
            ' four side menus (top, bottom, left, right). Each MenuItem is wired to the handler
            ' that fills the matching box. Because of this filter, the icon chain below always
            ' lands on the label_16 branch.
            For i = 0 To My.Application.lst_Plot.Count - 1
                If My.Application.lst_Plot(i).text = "Text" Then

                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim item2 As New MenuItem
                    item2.Header = My.Application.lst_Plot(i).Name
                    item2.Tag = My.Application.lst_Plot(i).Name
                    Dim item3 As New MenuItem
                    item3.Header = My.Application.lst_Plot(i).Name
                    item3.Tag = My.Application.lst_Plot(i).Name
                    Dim item4 As New MenuItem
                    item4.Header = My.Application.lst_Plot(i).Name
                    item4.Tag = My.Application.lst_Plot(i).Name


                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf VisualClick2
                    mnu_Add_1.Items.Add(item)
                    ' In WPF an Image element can be the visual child of only one element, so each
                    ' further menu item gets its own Image that shares the same bitmap source.
                    item2.Icon = New Image With {.Source = img.Source}
                    AddHandler item2.Click, AddressOf VisualClick3
                    mnu_Add_2.Items.Add(item2)
                    item3.Icon = New Image With {.Source = img.Source}
                    AddHandler item3.Click, AddressOf VisualClick4
                    mnu_Add_3.Items.Add(item3)
                    item4.Icon = New Image With {.Source = img.Source}
                    AddHandler item4.Click, AddressOf VisualClick5
                    mnu_Add_4.Items.Add(item4)
                End If
            Next

            ' Each assignment below raises that box's TextChanged handler, which writes the same
            ' value straight back into CurrentAnnotation.
            txt_fig_lab.Text = CurrentAnnotation.fig_lab

            ' Maps the stored position string to a combo index in the order top.left, top,
            ' top.right, bottom.left, bottom, bottom.right; any other string leaves the selection
            ' unchanged. Setting the index raises cb_fig_lab_pos_SelectionChanged, which stores
            ' the same string back.
            If CurrentAnnotation.fig_lab_pos = "top.left" Then
                cb_fig_lab_pos.SelectedIndex = 0
            ElseIf CurrentAnnotation.fig_lab_pos = "top" Then
                cb_fig_lab_pos.SelectedIndex = 1
            ElseIf CurrentAnnotation.fig_lab_pos = "top.right" Then
                cb_fig_lab_pos.SelectedIndex = 2
            ElseIf CurrentAnnotation.fig_lab_pos = "bottom.left" Then
                cb_fig_lab_pos.SelectedIndex = 3
            ElseIf CurrentAnnotation.fig_lab_pos = "bottom" Then
                cb_fig_lab_pos.SelectedIndex = 4
            ElseIf CurrentAnnotation.fig_lab_pos = "bottom.right" Then
                cb_fig_lab_pos.SelectedIndex = 5
            End If
            txt_fig_size.Text = CurrentAnnotation.fig_lab_size


            txt_bottom.Text = CurrentAnnotation.bottom
            txt_left.Text = CurrentAnnotation.left
            txt_top.Text = CurrentAnnotation.top
            txt_right.Text = CurrentAnnotation.right
            ' The face control receives the initial text, the annotation object itself and the
            ' mode string "fig.lab.face".
            txt_fig_lab_face.txt_T.Text = CurrentAnnotation.fig_lab_face
            txt_fig_lab_face.Obj = CurrentAnnotation
            txt_fig_lab_face.mode = "fig.lab.face"

            ' The flag is cleared only after everything is filled. A later Loaded event, which WPF
            ' raises when the panel is put back into the visual tree, then skips the whole block
            ' and adds no duplicate menu items.
            If firstLoad = True Then
                firstLoad = False

            End If
        End If
    End Sub

    Private Sub VisualClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' sender is late-bound, and Tag holds the item Name string set when the menu was built.
        ' Setting the text routes the value into the annotation through txt_visual_TextChanged.
        Dim tb As String = sender.tag
        txt_visual.Text = tb
    End Sub
    Private Sub VisualClick2(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Same pattern for the side menus: each of VisualClick2 to VisualClick5 fills one box
        ' (top, bottom, left, right), and that box's TextChanged handler stores the Name.
        Dim tb As String = sender.tag
        txt_top.Text = tb
    End Sub
    Private Sub VisualClick3(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim tb As String = sender.tag
        txt_bottom.Text = tb
    End Sub
    Private Sub VisualClick4(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim tb As String = sender.tag
        txt_left.Text = tb
    End Sub
    Private Sub VisualClick5(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim tb As String = sender.tag
        txt_right.Text = tb
    End Sub
    Private Sub txt_visual_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Writes only after the first load. For example, the text set during loading leaves Visual
        ' as it was loaded, but a later menu pick or typed edit is stored.
        If firstLoad = False Then
            CurrentAnnotation.Visual = txt_visual.Text
        End If
    End Sub
    Private Sub txt_visual_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = Key.Enter Then

            ' Enter reruns the plot by calling the main window's plot-definition run handler
            ' directly, with Nothing for both sender and arguments, so that handler must not rely
            ' on them. The cast through Object lets My.Application.MainWindow be converted to the
            ' project's MainWindow type.
            DirectCast(DirectCast(My.Application.MainWindow, Object), MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub




    Private Sub txt_top_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Stored verbatim with no trimming or checks, so an empty box stores an empty string.
        CurrentAnnotation.top = txt_top.Text
    End Sub

    Private Sub mnu_SetNULL_Click(sender As Object, e As RoutedEventArgs)
        ' "NULL" is stored as the literal four-letter text, not as a Nothing reference.
        txt_top.Text = "NULL"
    End Sub

    Private Sub mnu_SampleText_Click(sender As Object, e As RoutedEventArgs)
        ' The doubled quotes put quote characters into the text, so the stored value includes the
        ' surrounding quote marks.
        txt_top.Text = """Sample Text"""
    End Sub

    Private Sub mnu_SampleTextObject_Click(sender As Object, e As RoutedEventArgs)
        ' Inside a VB string literal, \n is two plain characters, a backslash and an n, not a line
        ' break, and the text is stored exactly as written.
        txt_top.Text = "text_grob(""Two-row sample\n of text object"", color = ""blue"", hjust = 1, x = 1, face = ""italic"", size = 10)"
    End Sub

    Private Sub mnu_SetNULL_Click_1(sender As Object, e As RoutedEventArgs)
        ' The bottom, left and right menus repeat the same three presets as the top menu, each
        ' writing into its own box.
        txt_bottom.Text = "NULL"
    End Sub

    Private Sub mnu_SampleText_2_Click(sender As Object, e As RoutedEventArgs)
        txt_bottom.Text = """Sample Text"""
    End Sub

    Private Sub mnu_SampleTextObject_2_Click(sender As Object, e As RoutedEventArgs)
        txt_bottom.Text = "text_grob(""Two-row sample\n of text object"", color = ""blue"", hjust = 1, x = 1, face = ""italic"", size = 10)"
    End Sub

    Private Sub txt_bottom_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Like the other side fields, the bottom value is copied without validation on every
        ' keystroke or menu pick.
        CurrentAnnotation.bottom = txt_bottom.Text
    End Sub

    Private Sub txt_left_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentAnnotation.left = txt_left.Text
    End Sub

    Private Sub mnu_SetNULL_3_Click(sender As Object, e As RoutedEventArgs)
        txt_left.Text = "NULL"
    End Sub

    Private Sub mnu_SampleText_3_Click(sender As Object, e As RoutedEventArgs)
        txt_left.Text = """Sample Text"""
    End Sub

    Private Sub mnu_SampleTextObject_3_Click(sender As Object, e As RoutedEventArgs)
        txt_left.Text = "text_grob(""Two-row sample\n of text object"", color = ""blue"", hjust = 1, x = 1, face = ""italic"", size = 10)"
    End Sub

    Private Sub txt_right_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentAnnotation.right = txt_right.Text
    End Sub

    Private Sub mnu_SetNULL_4_Click(sender As Object, e As RoutedEventArgs)
        txt_right.Text = "NULL"
    End Sub

    Private Sub mnu_SampleText_4_Click(sender As Object, e As RoutedEventArgs)
        txt_right.Text = """Sample Text"""
    End Sub

    Private Sub mnu_SampleTextObject_4_Click(sender As Object, e As RoutedEventArgs)
        txt_right.Text = "text_grob(""Two-row sample\n of text object"", color = ""blue"", hjust = 1, x = 1, face = ""italic"", size = 10)"
    End Sub

    ' fig.lab, fig.lab.pos, 
    Private Sub txt_fig_lab_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Stored verbatim on every change, including the change raised while the panel first
        ' loads.
        CurrentAnnotation.fig_lab = txt_fig_lab.Text
    End Sub

    Private Sub cb_fig_lab_pos_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Reverses the load mapping. Index -1 (no selection) matches no branch and leaves
        ' fig_lab_pos as it was.
        If cb_fig_lab_pos.SelectedIndex = 0 Then
            CurrentAnnotation.fig_lab_pos = "top.left"
        ElseIf cb_fig_lab_pos.SelectedIndex = 1 Then
            CurrentAnnotation.fig_lab_pos = "top"
        ElseIf cb_fig_lab_pos.SelectedIndex = 2 Then
            CurrentAnnotation.fig_lab_pos = "top.right"
        ElseIf cb_fig_lab_pos.SelectedIndex = 3 Then
            CurrentAnnotation.fig_lab_pos = "bottom.left"
        ElseIf cb_fig_lab_pos.SelectedIndex = 4 Then
            CurrentAnnotation.fig_lab_pos = "bottom"
        ElseIf cb_fig_lab_pos.SelectedIndex = 5 Then
            CurrentAnnotation.fig_lab_pos = "bottom.right"
        End If
    End Sub

    Private Sub txt_fig_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' fig_lab_size receives the raw text, and nothing here checks that it is a number.
        CurrentAnnotation.fig_lab_size = txt_fig_size.Text
    End Sub
End Class
