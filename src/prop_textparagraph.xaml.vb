' Provides a property panel for a _TextParagraph, using the same pattern as the text panel. On
' first load it fills the content, colour, size, family, face and line height. The colour, family
' and face editors receive the object and a field name. Only content, size and line height are
' written back by handlers in this class; the three editor fields are left to their editor
' controls. CurrentTextParagraph must be set before Loaded fires.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Norvetix.DataClass
Public Class prop_TextParagraph
    Dim firstLoad As Boolean = True
    Public CurrentTextParagraph As _TextParagraph
    Private Sub prop_TextParagraph_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            If firstLoad = True Then
                txt_text.Text = CurrentTextParagraph.Content
                txt_colour.txt_T.Text = CurrentTextParagraph.color
                txt_colour.Obj = CurrentTextParagraph
                ' The mode strings "color", "family" and "face" name this class's own fields,
                ' which differ from the names used for _Text.
                txt_colour.Mode = "color"
                txt_font_size.Text = CurrentTextParagraph.size
                txt_font_family.txt_T.Text = CurrentTextParagraph.family
                txt_font_family.Obj = CurrentTextParagraph
                txt_font_family.mode = "family"
                txt_fontface.txt_T.Text = CurrentTextParagraph.face
                txt_fontface.Obj = CurrentTextParagraph
                txt_fontface.mode = "face"
                txt_lineheight.Text = CurrentTextParagraph.lineheight

                ' Clearing the flag here means a second Loaded event will not overwrite edits
                ' already made in the boxes.
                If firstLoad = True Then
                    firstLoad = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txt_text_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentTextParagraph.Content = txt_text.Text
    End Sub
    Private Sub txt_text_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Pressing Enter triggers a plot run through the main window. This assumes the
            ' application's main window is a MainWindow.
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The outer doubled quotes make the stored content a quoted string literal, so the plot
        ' code receives it as text rather than as code.
        txt_text.Text = """Lorem ipsum dolor sit amet, consectetur adipiscing elit. Nam eu sapien rutrum, vulputate orci id, lobortis leo. Duis blandit lobortis nisi, sit amet gravida risus iaculis sed. In tristique volutpat aliquet. Sed feugiat eros in laoreet placerat. Integer dui enim, molestie ut efficitur vel, ultricies non tortor. Phasellus convallis eleifend dui, nec mattis sapien auctor a. Proin viverra molestie lacus, non efficitur libero placerat ut. Pellentesque habitant morbi tristique senectus et netus et malesuada fames ac turpis egestas. Phasellus vitae aliquet velit, ut finibus est. Maecenas vitae semper leo. Donec consequat, dolor ut euismod porttitor, justo odio commodo tortor, et aliquet eros tellus eget arcu. Sed a metus sit amet elit malesuada elementum."""
    End Sub

    Private Sub txt_font_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Size and line height are copied on every text change, just like the content.
        CurrentTextParagraph.size = txt_font_size.Text
    End Sub

    Private Sub txt_lineheight_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentTextParagraph.lineheight = txt_lineheight.Text
    End Sub
End Class
