' Edits the settings of a distiller colour scale object through a property panel. On the first
' Loaded event it fills every control from CurrentObject. Only after that does it clear firstLoad,
' so the change handlers the filling triggers do not write values back. After loading, each
' control writes its own field straight back as text. Context menu items insert palette names or
' value expressions, and the palette menu is filtered by the selected type.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports Xceed.Wpf.AvalonDock.Controls

Partial Public Class prop_scale_colour_distiller

    ''' <summary>
    ''' Late-bound object being edited; its members are read and written by name at run time.
    ''' </summary>
    Public CurrentObject As Object

    ''' <summary>
    ''' Stays True until the first Loaded pass has filled the controls; change handlers check it to
    ''' skip write-back.
    ''' </summary>
    Private firstLoad As Boolean = True

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub prop_scale_colour_distiller_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Later Loaded events, such as after re-docking, skip this block so user edits are not
        ' overwritten.
        If firstLoad = True Then

            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            txt_na_value.txt_T.Text = CurrentObject.na_value
            txt_na_value.Mode = "na.value"
            txt_na_value.Obj = CurrentObject

            txt_values.Text = CurrentObject.values

            ' Any guide value other than "colourbar" selects the second entry, which writes back
            ' as "legend".
            If CurrentObject.guide = "colourbar" Then
                cb_guide.SelectedIndex = 0
            Else
                cb_guide.SelectedIndex = 1
            End If

            txt_palette.Text = CurrentObject.palette


            ' A type outside seq/div/qual leaves txt_Type at its current index.
            If CurrentObject.type = "seq" Then
                txt_Type.SelectedIndex = 0
            ElseIf CurrentObject.type = "div" Then
                txt_Type.SelectedIndex = 1
            ElseIf CurrentObject.type = "qual" Then
                txt_Type.SelectedIndex = 2
            End If

            ' Filters the palette menu to match the type just shown.
            LoadHelper()


            ' A stored "1" shows unchecked; any other value shows checked, which writes back as
            ' "-1".
            If CurrentObject.direction = "1" Then
                cb_direction.IsChecked = False
            Else
                cb_direction.IsChecked = True
            End If


            firstLoad = False

        End If

    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one has no firstLoad guard, so a type set during loading is
    ''' written back unchanged.
    ''' </summary>
    Private Sub cb_Type_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If txt_Type.SelectedIndex = 0 Then
            CurrentObject.type = "seq"
        ElseIf txt_Type.SelectedIndex = 1 Then
            CurrentObject.type = "div"
        ElseIf txt_Type.SelectedIndex = 2 Then
            CurrentObject.type = "qual"
        End If
        LoadHelper()

    End Sub

    ''' <summary>
    ''' Hides every menu item, then shows those whose Tag starts with the selected type. For
    ''' example, index 1 leaves only "div…" items visible; an index of -1 leaves all of them hidden.
    ''' </summary>
    Private Sub LoadHelper()

        For Each cm In ctx_mnu.Items
            cm.visibility = Visibility.Collapsed
        Next

        If txt_Type.SelectedIndex = 0 Then
            For Each cm In ctx_mnu.Items
                If cm.Tag.ToString.StartsWith("seq") Then
                    cm.visibility = Visibility.Visible
                End If
            Next
        ElseIf txt_Type.SelectedIndex = 1 Then
            For Each cm In ctx_mnu.Items
                If cm.Tag.ToString.StartsWith("div") Then
                    cm.visibility = Visibility.Visible
                End If
            Next
        ElseIf txt_Type.SelectedIndex = 2 Then
            For Each cm In ctx_mnu.Items
                If cm.Tag.ToString.StartsWith("qual") Then
                    cm.visibility = Visibility.Visible
                End If
            Next
        End If


    End Sub

    Private Sub cb_direction_Checked(sender As Object, e As RoutedEventArgs)

        If firstLoad = False Then
            CurrentObject.direction = "-1"
        End If

    End Sub

    Private Sub cb_direction_Unchecked(sender As Object, e As RoutedEventArgs)

        If firstLoad = False Then
            CurrentObject.direction = "1"
        End If

    End Sub

    Private Sub txt_palette_TextChanged(sender As Object, e As TextChangedEventArgs)

        If firstLoad = False Then
            CurrentObject.palette = txt_palette.Text
        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Removes the type prefix from the Tag and wraps the rest in double quotes. For example, Tag
    ''' "divXYZ" becomes "XYZ" and the text becomes "\"XYZ\"". The three prefixes cannot match the
    ''' same tag, so the order of the checks does not matter.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        If sender.Tag.ToString.StartsWith("seq") = True Then
            txt_palette.Text = Chr(34) & sender.Tag.ToString.Substring(3) & Chr(34)
        ElseIf sender.Tag.ToString.StartsWith("qual") = True Then
            txt_palette.Text = Chr(34) & sender.Tag.ToString.Substring(4) & Chr(34)
        ElseIf sender.Tag.ToString.StartsWith("div") = True Then
            txt_palette.Text = Chr(34) & sender.Tag.ToString.Substring(3) & Chr(34)
        End If

    End Sub

    Private Sub cb_guide_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        If firstLoad = False Then
            If cb_guide.SelectedIndex = 0 Then
                CurrentObject.guide = "colourbar"
            Else
                CurrentObject.guide = "legend"
            End If
        End If


    End Sub

    Private Sub txt_values_TextChanged(sender As Object, e As TextChangedEventArgs)

        If firstLoad = False Then
            CurrentObject.values = txt_values.Text
        End If


    End Sub

    ''' <summary>
    ''' Inserts a fixed numeric vector as an example values expression.
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_values.Text = "c(0.2,0.5,0.8,1)"
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_values.Text = "scales::rescale(c(0,50,200,800), to=c(0,1), from=range(c(0,800), na.rm=TRUE))"
    End Sub

    ''' <summary>
    ''' Opens win_Rescale as a modal dialog and uses its generated code only when it reports
    ''' IsApply.
    ''' </summary>
    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        Dim w As New win_Rescale

        w.ShowDialog()
        If w.IsApply = True Then
            txt_values.Text = w.GetCode()
        End If
    End Sub


End Class
