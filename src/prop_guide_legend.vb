' Edits a DataClass.guide_legend through a WPF panel: Load copies the object's fields into text
' boxes, combo boxes and check boxes, and each control's change handler then writes its new value
' straight back into that same object. The FirstLoad flag is the shared state that orders this,
' since every write-back handler does nothing while it is True. CurrentObject must be assigned
' before Load runs, and the two nested theme editors are handed sub-objects of it. Pressing Enter
' in a box handled by txt_T_KeyUp asks the main window's plot definition to run the plot.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_guide_legend
    Public CurrentObject As DataClass.guide_legend
    ''' <summary>
    ''' Stays True until Load has filled the controls once; after that, Load does nothing, so later
    ''' calls never refresh the controls from CurrentObject.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Sub New()
        InitializeComponent()
    End Sub

    Public Sub Load()
        If FirstLoad = True Then
            txt_Title.Text = CurrentObject.title

            ' Positions map to indices top=0, bottom=1, left=2, right=3, which must match the
            ' combo's item order and the reverse mapping in cb_title_position_SelectionChanged;
            ' for example "left" selects index 2, while any other string leaves the selection
            ' unchanged.
            If CurrentObject.title_position = "top" Then
                cb_title_position.SelectedIndex = 0
            ElseIf CurrentObject.title_position = "bottom" Then
                cb_title_position.SelectedIndex = 1
            ElseIf CurrentObject.title_position = "left" Then
                cb_title_position.SelectedIndex = 2
            ElseIf CurrentObject.title_position = "right" Then
                cb_title_position.SelectedIndex = 3
            End If

            ' The nested editor gets the title_theme sub-object itself, so its edits land in that
            ' part of CurrentObject.
            title_theme.CurrentObject = CurrentObject.title_theme
            title_theme.Load()

            ' Setting IsChecked here raises Checked or Unchecked, but those handlers ignore it
            ' because FirstLoad is still True.
            If CurrentObject.label = True Then
                cb_label.IsChecked = True
            Else
                cb_label.IsChecked = False
            End If

            If CurrentObject.label_position = "top" Then
                cb_label_position.SelectedIndex = 0
            ElseIf CurrentObject.label_position = "bottom" Then
                cb_label_position.SelectedIndex = 1
            ElseIf CurrentObject.label_position = "left" Then
                cb_label_position.SelectedIndex = 2
            ElseIf CurrentObject.label_position = "right" Then
                cb_label_position.SelectedIndex = 3
            End If

            label_theme.CurrentObject = CurrentObject.label_theme
            label_theme.Load()

            ' Text boxes show the field values as text, and their handlers later store whatever
            ' text is typed, without checking it.
            txt_keywidth.Text = CurrentObject.keywidth
            txt_keyheight.Text = CurrentObject.keyheight

            ' Only "horizontal" (0) and "vertical" (1) are mapped; any other value leaves
            ' cb_direction unselected or unchanged.
            If CurrentObject.direction = "horizontal" Then
                cb_direction.SelectedIndex = 0
            ElseIf CurrentObject.direction = "vertical" Then
                cb_direction.SelectedIndex = 1
            End If

            txt_default_unit.Text = CurrentObject.default_unit
            txt_override_aes.Text = CurrentObject.override_aes

            txt_Title_hjust.Text = CurrentObject.title_hjust
            txt_Title_vjust.Text = CurrentObject.title_vjust
            txt_label_hjust.Text = CurrentObject.label_hjust
            txt_label_vjust.Text = CurrentObject.label_vjust

            txt_ncol.Text = CurrentObject.ncol
            txt_nrow.Text = CurrentObject.nrow
            txt_order.Text = CurrentObject.order

            If CurrentObject.byrow = True Then
                cb_byrow.IsChecked = True
            ElseIf CurrentObject.byrow = False Then
                cb_byrow.IsChecked = False
            End If

            If CurrentObject.reverse = True Then
                cb_reverse.IsChecked = True
            ElseIf CurrentObject.reverse = False Then
                cb_reverse.IsChecked = False
            End If

            ' Cleared only after every control is set, so the change events fired above are not
            ' written back into CurrentObject.
            FirstLoad = False
        End If
    End Sub

    Private Sub txt_T_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            ' Enter reruns the plot by calling the plot definition's click handler with no sender
            ' or arguments; this cast requires the application's main window to be a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_Title_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.title = txt_Title.Text
        End If
    End Sub

    Private Sub cb_title_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            ' Index -1 (no selection) matches no branch, so title_position keeps its old value.
            If cb_title_position.SelectedIndex = 0 Then
                CurrentObject.title_position = "top"
            ElseIf cb_title_position.SelectedIndex = 1 Then
                CurrentObject.title_position = "bottom"
            ElseIf cb_title_position.SelectedIndex = 2 Then
                CurrentObject.title_position = "left"
            ElseIf cb_title_position.SelectedIndex = 3 Then
                CurrentObject.title_position = "right"
            End If
        End If
    End Sub

    Private Sub cb_label_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            ' Checked and Unchecked are handled separately, so each sets label to a fixed value
            ' rather than reading cb_label.
            CurrentObject.label = True
        End If
    End Sub

    Private Sub cb_label_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.label = False
        End If
    End Sub

    Private Sub cb_label_position_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_label_position.SelectedIndex = 0 Then
                CurrentObject.label_position = "top"
            ElseIf cb_label_position.SelectedIndex = 1 Then
                CurrentObject.label_position = "bottom"
            ElseIf cb_label_position.SelectedIndex = 2 Then
                CurrentObject.label_position = "left"
            ElseIf cb_label_position.SelectedIndex = 3 Then
                CurrentObject.label_position = "right"
            End If
        End If
    End Sub

    Private Sub txt_keywidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            ' The raw text is stored as typed, so clearing the box stores an empty string.
            CurrentObject.keywidth = txt_keywidth.Text
        End If
    End Sub

    Private Sub txt_keyheight_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.keyheight = txt_keyheight.Text
        End If
    End Sub

    Private Sub cb_direction_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_direction.SelectedIndex = 0 Then
                ' Mirrors the mapping in Load: index 0 is "horizontal" and index 1 is "vertical".
                CurrentObject.direction = "horizontal"
            ElseIf cb_direction.SelectedIndex = 1 Then
                CurrentObject.direction = "vertical"
            End If
        End If
    End Sub

    Private Sub txt_default_unit_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.default_unit = txt_default_unit.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Wraps the clicked item's Tag in double quotes; a Tag of cm gives the text "cm" with its
        ' quotes. Setting Text fires txt_default_unit_TextChanged, which stores it once loading is
        ' done.
        txt_default_unit.Text = """" & sender.Tag & """"
    End Sub

    Private Sub txt_override_aes_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.override_aes = txt_override_aes.Text
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Fills in a preset; like any typed text, it reaches override_aes through
        ' txt_override_aes_TextChanged.
        txt_override_aes.Text = "list(alpha=1)"
    End Sub

    Private Sub txt_nrow_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            ' nrow, ncol and order each receive the box's text unchanged, so any number format is
            ' left to whatever consumes the object.
            CurrentObject.nrow = txt_nrow.Text
        End If
    End Sub

    Private Sub txt_ncol_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.ncol = txt_ncol.Text
        End If
    End Sub

    Private Sub txt_order_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.order = txt_order.Text
        End If
    End Sub

    Private Sub cb_byrow_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            ' byrow follows the check box's state; events raised while Load runs are skipped.
            CurrentObject.byrow = True
        End If
    End Sub

    Private Sub cb_byrow_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.byrow = False
        End If
    End Sub

    Private Sub cb_reverse_Checked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            ' reverse is kept in step with cb_reverse only after the first Load, like every other
            ' field.
            CurrentObject.reverse = True
        End If
    End Sub

    Private Sub cb_reverse_Unchecked(sender As Object, e As RoutedEventArgs)
        If FirstLoad = False Then
            CurrentObject.reverse = False
        End If
    End Sub

    Private Sub txt_Title_hjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            ' The justification boxes store their text as typed, so an empty box stores an empty
            ' string.
            CurrentObject.title_hjust = txt_Title_hjust.Text
        End If
    End Sub

    Private Sub txt_Title_vjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.title_vjust = txt_Title_vjust.Text
        End If
    End Sub

    Private Sub txt_label_hjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.label_hjust = txt_label_hjust.Text
        End If
    End Sub

    Private Sub txt_label_vjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.label_vjust = txt_label_vjust.Text
        End If
    End Sub
End Class
