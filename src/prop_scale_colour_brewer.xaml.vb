' Backs a property panel that edits a colour-brewer scale held in the late-bound CurrentObject. On
' first load it hands the object to the shared scale_prop panel, copies palette, type and
' direction into the controls and filters the palette menu. After that, each control handler
' writes its value back to the object.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports unvell.ReoGrid
Imports Xceed.Wpf.AvalonDock
Public Class prop_scale_colour_brewer

    ''' <summary>
    ''' Must be set before the control loads; its palette, type and direction members are read and
    ''' written as strings.
    ''' </summary>
    Public CurrentObject
    Dim firstLoad As Boolean = True


    Private Sub prop_scale_colour_brewer_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Loaded can fire again when the control is re-shown, so the object is read into the
        ' controls only once.
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()

            txt_palette.Text = CurrentObject.palette

            If CurrentObject.type = "seq" Then
                Me.txt_Type.SelectedIndex = 0
            ElseIf CurrentObject.type = "div" Then
                Me.txt_Type.SelectedIndex = 1
            ElseIf CurrentObject.type = "qual" Then
                Me.txt_Type.SelectedIndex = 2
            End If
            LoadHelper()
            ' Only "1" leaves the box unchecked; any other value checks it, matching the "-1" that
            ' cb_direction_Checked writes.
            If CurrentObject.direction = "1" Then
                Me.cb_direction.IsChecked = False
            Else
                Me.cb_direction.IsChecked = True
            End If


            ' Cleared last so the handlers fired while filling the controls above do not write
            ' back into CurrentObject.
            firstLoad = False
        End If
    End Sub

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
    ''' Collapses every palette menu item, then shows those whose Tag starts with the selected
    ''' type's prefix; with no selection all stay hidden. Every item needs a non-null Tag.
    ''' </summary>
    Private Sub LoadHelper()

        For Each obj In ctx_mnu.Items
            obj.visibility = Visibility.Collapsed
        Next

        If txt_Type.SelectedIndex = 0 Then
            ' only show seq stuff

            For Each obj In ctx_mnu.Items
                If obj.Tag.ToString.StartsWith("seq") Then
                    obj.visibility = Visibility.Visible
                End If


            Next

        ElseIf txt_Type.SelectedIndex = 1 Then
            ' only show div stuff

            For Each obj In ctx_mnu.Items
                If obj.Tag.ToString.StartsWith("div") Then
                    obj.visibility = Visibility.Visible
                End If


            Next
        ElseIf txt_Type.SelectedIndex = 2 Then
            ' only show qual stuff

            For Each obj In ctx_mnu.Items
                If obj.Tag.ToString.StartsWith("qual") Then
                    obj.visibility = Visibility.Visible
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

    ''' <summary>
    ''' Enter runs the plot through the main window's plot definition, as if its run button were
    ''' clicked.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then

            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Strips the type prefix from the item's Tag and wraps the rest in double quotes, so Tag
    ''' "seqX" gives "X" in quotes; txt_palette_TextChanged then stores it.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)

        If sender.Tag.ToString.StartsWith("seq") Then
            txt_palette.Text = """" & sender.Tag.ToString.Substring(3) & """"

        ElseIf sender.Tag.ToString.StartsWith("qual") Then
            txt_palette.Text = """" & sender.Tag.ToString.Substring(4) & """"

        ElseIf sender.Tag.ToString.StartsWith("div") Then
            txt_palette.Text = """" & sender.Tag.ToString.Substring(3) & """"
        End If
    End Sub


End Class
