' Edits a ggRect through a property panel. Load copies the object's fill, colour, linetype and
' size into the text fields, gives each field the same object as Obj, and sets both check boxes
' from it. Checking or unchecking the blank box writes IsBlank back and calls Load again to show
' or hide the styling rows. Pressing Enter in a field reruns the plot. CurrentObject must be set
' before Load or any handler runs.
Imports System.Windows
Imports System.Windows.Controls
Public Class prop_ggrect
    Public Property CurrentObject As DataClass.ggRect
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)

        ' Only Enter starts a plot run. The click handler is called with Nothing for both
        ' arguments because no button was clicked.
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub
    Public Sub Load()

        txt_fill.txt_T.Text = CurrentObject.fill
        txt_color.txt_T.Text = CurrentObject.colour
        txt_linetype.txt_T.Text = CurrentObject.linetype
        txt_size.txt_T.Text = CurrentObject.size

        txt_fill.Obj = CurrentObject
        txt_color.Obj = CurrentObject
        txt_linetype.Obj = CurrentObject
        txt_size.Obj = CurrentObject

        ' Only the exact text "TRUE" checks the box. "true", an empty value or anything else
        ' leaves it unchecked.
        If CurrentObject.inherit_blank = "TRUE" Then
            lbl_inherit_blank.IsChecked = True
        Else
            lbl_inherit_blank.IsChecked = False
        End If

        ' When IsBlank is True, the field, icon and label of all four styles, and the inherit
        ' option, are collapsed, so they take no layout space.
        If CurrentObject.IsBlank = False Then
            chb_IsBlank.IsChecked = False
            txt_color.Visibility = Windows.Visibility.Visible
            txt_linetype.Visibility = Windows.Visibility.Visible
            txt_fill.Visibility = Windows.Visibility.Visible
            txt_size.Visibility = Windows.Visibility.Visible

            img_color.Visibility = Windows.Visibility.Visible
            img_linetype.Visibility = Windows.Visibility.Visible
            img_fill.Visibility = Windows.Visibility.Visible
            img_size.Visibility = Windows.Visibility.Visible

            lbl_color.Visibility = Windows.Visibility.Visible
            lbl_linetype.Visibility = Windows.Visibility.Visible
            lbl_fill.Visibility = Windows.Visibility.Visible
            lbl_size.Visibility = Windows.Visibility.Visible

            lbl_inherit_blank.Visibility = Windows.Visibility.Visible
            img_inherit_blank.Visibility = Windows.Visibility.Visible
        Else
            chb_IsBlank.IsChecked = True
            txt_color.Visibility = Windows.Visibility.Collapsed
            txt_linetype.Visibility = Windows.Visibility.Collapsed
            txt_fill.Visibility = Windows.Visibility.Collapsed
            txt_size.Visibility = Windows.Visibility.Collapsed

            img_color.Visibility = Windows.Visibility.Collapsed
            img_linetype.Visibility = Windows.Visibility.Collapsed
            img_fill.Visibility = Windows.Visibility.Collapsed
            img_size.Visibility = Windows.Visibility.Collapsed

            lbl_color.Visibility = Windows.Visibility.Collapsed
            lbl_linetype.Visibility = Windows.Visibility.Collapsed
            lbl_fill.Visibility = Windows.Visibility.Collapsed
            lbl_size.Visibility = Windows.Visibility.Collapsed

            lbl_inherit_blank.Visibility = Windows.Visibility.Collapsed
            img_inherit_blank.Visibility = Windows.Visibility.Collapsed
        End If

    End Sub


    ''' <summary>
    ''' Load rewrites the field texts from the object. Setting chb_IsBlank to the value it already
    ''' has raises no further Checked event, so this does not loop.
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
    ''' The box's current state picks the stored text. When Load sets IsChecked and changes it, this
    ''' handler or the Unchecked one runs and rewrites the stored text as "TRUE" or "FALSE".
    ''' </summary>
    Private Sub lbl_inherit_blank_Checked(sender As Object, e As RoutedEventArgs)
        If lbl_inherit_blank.IsChecked = True Then CurrentObject.inherit_blank = "TRUE" Else CurrentObject.inherit_blank = "FALSE"
    End Sub

    Private Sub lbl_inherit_blank_Unchecked(sender As Object, e As RoutedEventArgs)
        If lbl_inherit_blank.IsChecked = True Then CurrentObject.inherit_blank = "TRUE" Else CurrentObject.inherit_blank = "FALSE"
    End Sub
End Class
