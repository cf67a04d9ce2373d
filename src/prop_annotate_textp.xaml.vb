' Edits one annotate_textp object through a WPF panel. On the first Loaded event the panel copies
' each property of CurrentObject into its text boxes. Each TextChanged handler copies the edited
' text straight back into the matching property, so the object follows every keystroke. Pressing
' Return in a box handled by txt_Data_KeyUp reruns the plot. CurrentObject must be assigned before
' the panel loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports DataClass

Public Class prop_annotate_textp
    Public Property CurrentObject As DataClass.annotate_textp

    ''' <summary>
    ''' Loaded can fire again when the panel is shown again; this flag keeps later loads from
    ''' overwriting the boxes.
    ''' </summary>
    Dim firstLoad As Boolean = True


    Private Sub prop_annotate_textp_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            Dim lst_P1 As List(Of String) = New List(Of String)


            For ii As Integer = 0 To My.Application.lst_DataSets.Count - 1
                lst_P1.Add(My.Application.lst_DataSets(ii).Name)
            Next


            txt_label.Text = CurrentObject.label
            txt_x.Text = CurrentObject.x
            txt_y.Text = CurrentObject.y
            txt_facets.Text = CurrentObject.facets

            ' The hjust, vjust, color, alpha, family and fontface controls receive the object
            ' itself through Obj, unlike the plain boxes; color, family and fontface also get a
            ' mode string.
            txt_hjust.Obj = CurrentObject
            txt_hjust.txt_T.Text = CurrentObject.hjust

            txt_vjust.Obj = CurrentObject
            txt_vjust.txt_T.Text = CurrentObject.vjust

            txt_color.Obj = CurrentObject
            txt_color.Mode = "color"
            txt_color.txt_T.Text = CurrentObject.color

            txt_alpha.Obj = CurrentObject
            txt_alpha.txt_T.Text = CurrentObject.alpha

            txt_size.Text = CurrentObject.size


            txt_family.Obj = CurrentObject
            txt_family.mode = "family"
            txt_family.txt_T.Text = CurrentObject.family

            txt_fontface.Obj = CurrentObject
            txt_fontface.mode = "fontface"
            txt_fontface.txt_T.Text = CurrentObject.fontface

            txt_lineheigth.Text = CurrentObject.lineheight

            txt_box_just.Text = CurrentObject.box_just
            txt_margin.Text = CurrentObject.margin


            firstLoad = False
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            ' Passing Nothing for sender and arguments calls the run handler as if its button were
            ' clicked; the cast requires the main window to be a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub txt_label_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The box's text is stored without validation; any conversion is left to the property's
        ' type.
        CurrentObject.label = txt_label.Text
    End Sub

    Private Sub txt_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.x = txt_x.Text
    End Sub

    Private Sub txt_y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.y = txt_y.Text
    End Sub

    Private Sub txt_facets_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.facets = txt_facets.Text
    End Sub

    Private Sub txt_size_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.size = txt_size.Text
    End Sub

    Private Sub txt_lineheigth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.lineheight = txt_lineheigth.Text
    End Sub

    Private Sub txt_box_just_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.box_just = txt_box_just.Text
    End Sub

    Private Sub txt_margin_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.margin = txt_margin.Text
    End Sub
End Class
