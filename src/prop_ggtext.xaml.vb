' Code-behind for a WPF panel that edits one DataClass.ggText object. Load copies the object's
' values into the controls and shows or collapses the field rows according to IsBlank. The change
' handlers write each edit straight back to the same object. CurrentObject must be assigned before
' Load runs or any handler fires, because every path reads it without a null check. Load's own
' assignments raise the TextChanged and Checked handlers, which write the loaded values back to
' the object unchanged.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_ggtext
    Dim _CurrentObject As DataClass.ggText
    Property CurrentObject As DataClass.ggText
        Get
            Return _CurrentObject
        End Get
        Set(value As DataClass.ggText)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Pressing Enter in a field re-runs the plot. The main window is cast to MainWindow, so any
    ''' other window type throws. Nothing is passed as both sender and event arguments.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Return Then
            Dim _mp = CType(My.Application.MainWindow, MainWindow).myPlotDefinition
            _mp.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Public Sub Load()
        ' These four controls take their text through the inner txt_T box and receive a reference
        ' to the object through Obj.
        txt_face.txt_T.Text = CurrentObject.face
        txt_family.txt_T.Text = CurrentObject.family
        txt_colour.txt_T.Text = CurrentObject.colour
        txt_size.txt_T.Text = CurrentObject.size
        txt_hjust.Text = CurrentObject.hjust
        txt_vjust.Text = CurrentObject.vjust
        txt_face.Obj = CurrentObject
        txt_family.Obj = CurrentObject
        txt_colour.Obj = CurrentObject
        txt_size.Obj = CurrentObject
        txt_angle.Text = CurrentObject.angle
        txt_lineheight.Text = CurrentObject.lineheight
        txt_margin.Text = CurrentObject.margin

        ' Only the exact strings "TRUE" and "FALSE" change the debug box. Any other value,
        ' including empty, leaves its previous state.
        If CurrentObject.debug = "TRUE" Then lbl_debug.IsChecked = True
        If CurrentObject.debug = "FALSE" Then lbl_debug.IsChecked = False

        ' Unlike debug, anything other than "TRUE" shows as unchecked. This includes "true", empty
        ' or Nothing.
        If CurrentObject.inherit_blank = "TRUE" Then
            lbl_inherit_blank.IsChecked = True
        Else
            lbl_inherit_blank.IsChecked = False
        End If

        ' IsBlank decides visibility for every label, image and input row in one go. chb_IsBlank
        ' stays visible, so the user can always toggle it back. Setting IsChecked raises Checked
        ' or Unchecked only when the value actually changes. If Load runs with IsBlank True while
        ' the box is unchecked, chb_IsBlank_Checked fires and calls Load once more. The nested
        ' call finds the box already checked, so the recursion stops there.
        If CurrentObject.IsBlank = False Then
            chb_IsBlank.IsChecked = False
            txt_angle.Visibility = Windows.Visibility.Visible
            txt_colour.Visibility = Windows.Visibility.Visible
            txt_face.Visibility = Windows.Visibility.Visible
            txt_family.Visibility = Windows.Visibility.Visible
            txt_hjust.Visibility = Windows.Visibility.Visible
            txt_lineheight.Visibility = Windows.Visibility.Visible
            txt_margin.Visibility = Windows.Visibility.Visible
            txt_size.Visibility = Windows.Visibility.Visible
            txt_vjust.Visibility = Windows.Visibility.Visible
            img_angle.Visibility = Windows.Visibility.Visible
            img_colour.Visibility = Windows.Visibility.Visible
            img_face.Visibility = Windows.Visibility.Visible
            img_family.Visibility = Windows.Visibility.Visible
            img_hjust.Visibility = Windows.Visibility.Visible
            img_lineheight.Visibility = Windows.Visibility.Visible
            img_margin.Visibility = Windows.Visibility.Visible
            img_size.Visibility = Windows.Visibility.Visible
            img_vjust.Visibility = Windows.Visibility.Visible
            lbl_angle.Visibility = Windows.Visibility.Visible
            lbl_colour.Visibility = Windows.Visibility.Visible
            lbl_face.Visibility = Windows.Visibility.Visible
            lbl_family.Visibility = Windows.Visibility.Visible
            lbl_hjust.Visibility = Windows.Visibility.Visible
            lbl_lineheight.Visibility = Windows.Visibility.Visible
            lbl_margin.Visibility = Windows.Visibility.Visible
            lbl_size.Visibility = Windows.Visibility.Visible
            lbl_vjust.Visibility = Windows.Visibility.Visible
            lbl_debug.Visibility = Windows.Visibility.Visible
            img_debug.Visibility = Windows.Visibility.Visible
            lbl_inherit_blank.Visibility = Windows.Visibility.Visible
            img_inherit_blank.Visibility = Windows.Visibility.Visible
        Else
            chb_IsBlank.IsChecked = True
            txt_angle.Visibility = Windows.Visibility.Collapsed
            txt_colour.Visibility = Windows.Visibility.Collapsed
            txt_face.Visibility = Windows.Visibility.Collapsed
            txt_family.Visibility = Windows.Visibility.Collapsed
            txt_hjust.Visibility = Windows.Visibility.Collapsed
            txt_lineheight.Visibility = Windows.Visibility.Collapsed
            txt_margin.Visibility = Windows.Visibility.Collapsed
            txt_size.Visibility = Windows.Visibility.Collapsed
            txt_vjust.Visibility = Windows.Visibility.Collapsed
            img_angle.Visibility = Windows.Visibility.Collapsed
            img_colour.Visibility = Windows.Visibility.Collapsed
            img_face.Visibility = Windows.Visibility.Collapsed
            img_family.Visibility = Windows.Visibility.Collapsed
            img_hjust.Visibility = Windows.Visibility.Collapsed
            img_lineheight.Visibility = Windows.Visibility.Collapsed
            img_margin.Visibility = Windows.Visibility.Collapsed
            img_size.Visibility = Windows.Visibility.Collapsed
            img_vjust.Visibility = Windows.Visibility.Collapsed
            lbl_angle.Visibility = Windows.Visibility.Collapsed
            lbl_colour.Visibility = Windows.Visibility.Collapsed
            lbl_face.Visibility = Windows.Visibility.Collapsed
            lbl_family.Visibility = Windows.Visibility.Collapsed
            lbl_hjust.Visibility = Windows.Visibility.Collapsed
            lbl_lineheight.Visibility = Windows.Visibility.Collapsed
            lbl_margin.Visibility = Windows.Visibility.Collapsed
            lbl_size.Visibility = Windows.Visibility.Collapsed
            lbl_vjust.Visibility = Windows.Visibility.Collapsed
            lbl_debug.Visibility = Windows.Visibility.Collapsed
            img_debug.Visibility = Windows.Visibility.Collapsed
            lbl_inherit_blank.Visibility = Windows.Visibility.Collapsed
            img_inherit_blank.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' These three text handlers copy the raw text unvalidated. Whatever is typed, including an
    ''' empty string, becomes the object's value.
    ''' </summary>
    Private Sub txt_angle_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.angle = txt_angle.Text
    End Sub
    Private Sub txt_lineheight_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.lineheight = txt_lineheight.Text
    End Sub
    Private Sub txt_margin_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.margin = txt_margin.Text
    End Sub
    Private Sub lbl_debug_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.debug = "TRUE"
    End Sub
    Private Sub lbl_debug_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.debug = "FALSE"
    End Sub
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The doubled quotes put literal quotes around pt, giving margin(t = 0, r = 0, b = 0, l =
        ' 0, unit = "pt"). Setting the text triggers txt_margin_TextChanged, which stores it on
        ' the object.
        txt_margin.Text = "margin(t = 0, r = 0, b = 0, l = 0, unit = """ & "pt" & """)"
    End Sub
    ''' <summary>
    ''' Changing IsBlank and then reloading re-applies the visibility rule. It also refreshes every
    ''' field from the object.
    ''' </summary>
    Private Sub chb_IsBlank_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.IsBlank = True
        Load()
    End Sub
    Private Sub chb_IsBlank_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.IsBlank = False
        Load()
    End Sub

    Private Sub txt_hjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.hjust = txt_hjust.Text
    End Sub
    Private Sub txt_vjust_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.vjust = txt_vjust.Text
    End Sub
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        ' Tag is read late-bound from the clicked menu item and becomes the hjust text. The object
        ' then receives it through txt_hjust_TextChanged.
        txt_hjust.Text = sender.Tag
    End Sub
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Same pattern for vertical justification, routed through txt_vjust_TextChanged.
        txt_vjust.Text = sender.Tag
    End Sub

    Private Sub lbl_inherit_blank_Checked(sender As Object, e As RoutedEventArgs)
        ' The handler reads the box's current state instead of assuming it is checked. A
        ' three-state Nothing value compares as not True and is stored as "FALSE".
        If lbl_inherit_blank.IsChecked = True Then
            CurrentObject.inherit_blank = "TRUE"
        Else
            CurrentObject.inherit_blank = "FALSE"
        End If
    End Sub

    Private Sub lbl_inherit_blank_Unchecked(sender As Object, e As RoutedEventArgs)
        ' This is identical to the Checked handler. Both events therefore store whatever state the
        ' box holds when it fires.
        If lbl_inherit_blank.IsChecked = True Then
            CurrentObject.inherit_blank = "TRUE"
        Else
            CurrentObject.inherit_blank = "FALSE"
        End If
    End Sub
End Class
