' Edits the scale settings of a plot object through six text boxes that mirror the name, breaks,
' labels, limits, trans and range values of CurrentObject. On the first Loaded event the boxes are
' filled from the object. After that, each TextChanged handler writes its box's text straight back
' to the member of the same name. Context-menu handlers only place preset R expressions into the
' boxes, so those values reach CurrentObject through the same TextChanged path. CurrentObject must
' be assigned before the control loads, and its members are resolved late-bound at run time.
Imports System.Windows.Markup
Imports System.ComponentModel
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows
Imports System.Globalization.CultureInfo
Public Class prop_scale_size
    ''' <summary>
    ''' Declared as Object, so every member access on it is late-bound. A missing member or a
    ''' Nothing object fails at run time rather than at compile time.
    ''' </summary>
    Public CurrentObject As Object
    ''' <summary>
    ''' Stays True until the boxes have been filled once, which lets the TextChanged handlers tell
    ''' the initial fill apart from user edits.
    ''' </summary>
    Dim firstLoad As Boolean = True
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Loaded can fire again when the control is re-added to the visual tree, and the flag keeps
    ''' the boxes from being reloaded over pending edits.
    ''' </summary>
    Private Sub prop_scale_size_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            ' Setting Text here raises TextChanged while firstLoad is still True. Those handlers
            ' therefore skip their write-back, and the object's values are not reassigned to
            ' themselves.
            txt_name.Text = CurrentObject.name
            txt_breaks.Text = CurrentObject.breaks
            txt_labels.Text = CurrentObject.labels
            txt_limits.Text = CurrentObject.limits

            txt_trans.Text = CurrentObject.trans
            txt_range.Text = CurrentObject.range


            ' Cleared only after all six boxes are filled. From this point on, any change to a
            ' box, whether typed or set by a menu item, updates CurrentObject.
            firstLoad = False
        End If
    End Sub
    ''' <summary>
    ''' Pressing Enter calls the plot definition's run handler on the main window with Nothing
    ''' arguments, so that handler must not rely on sender or e. Any other key does nothing.
    ''' </summary>
    Private Sub txt_T_KeyUp(sender As Object, e As Windows.Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub txt_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Each box has one handler of this form, and each copies the whole text without
        ' validation. Whatever R code is typed is passed on unchanged.
        If Not firstLoad Then
            CurrentObject.name = txt_name.Text
        End If
    End Sub
    Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.breaks = txt_breaks.Text
        End If
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


 
    ''' <summary>
    ''' The menu handlers only set Text; the matching TextChanged handler does the store. A preset
    ''' chosen before the first load would therefore not reach CurrentObject.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(""A"",""B"",""C"")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "waiver()"
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.labels = txt_labels.Text
        End If
    End Sub

    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "waiver()"
    End Sub

    Private Sub MenuItem_Click_5(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "c(""A"",""B"",""C"")"
    End Sub

    Private Sub MenuItem_Click_6(sender As Object, e As RoutedEventArgs)
        txt_labels.Text = "c(""A""=""Case A"", ""B""=""Case B"")"
    End Sub

    Private Sub txt_limits_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.limits = txt_limits.Text
        End If
    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(""A"",""C"")"
    End Sub

    Private Sub MenuItem_Click_9(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(12,22,55)"
    End Sub

    Private Sub MenuItem_Click_10(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "seq(from=0,to=100, by=10)"
    End Sub

    Private Sub MenuItem_Click_11(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "seq(from=0,to=100, length.out=7)"
    End Sub

    Private Sub MenuItem_Click_12(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "scales::trans_breaks(function(x) 1 / x, function(x) 1 / x)(c(1, 100))"
    End Sub

    Private Sub MenuItem_Click_13(sender As Object, e As RoutedEventArgs)
        ' The preset is chosen by comparing the menu item's Tag string against fixed keys, so the
        ' Tag values in the markup must match these keys exactly. A Tag that matches no key leaves
        ' the box unchanged.
        Dim myKey = sender.Tag
        If myKey = "NULL" Then
            txt_breaks.Text = "NULL"
            Exit Sub
        End If
        If myKey = "Default" Then
            txt_breaks.Text = "waiver()"
            Exit Sub
        End If
        If myKey = "Breaks at" Then
            txt_breaks.Text = "as.Date(c('2015/5/31', '2016/5/31'), format=""%Y/%m/%d"")"
            Exit Sub
        End If
        ' The From - To keys all build the same seq of two as.Date values and differ only in the
        ' step unit. For example, "From - To (step Month)" ends the call with "month".
        If myKey = "From - To (step Day)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""day"")"
            Exit Sub
        End If
        If myKey = "From - To (step Month)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""month"")"
            Exit Sub
        End If
        If myKey = "From - To (step Week)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""week"")"
            Exit Sub
        End If
        If myKey = "From - To (step Quarter)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""quarter"")"
            Exit Sub
        End If
        If myKey = "From - To (step Year)" Then
            txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""year"")"
            Exit Sub
        End If
    End Sub

    Private Sub MenuItem_Click_14(sender As Object, e As RoutedEventArgs)
        ' The date-limit presets parse day/month/year strings, while the breaks presets above use
        ' year/month/day. An NA in either slot leaves that end of the limit open.
        txt_limits.Text = "as.Date(c('31/1/2011', '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "as.Date(c('31/1/2011', NA), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_16(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "as.Date(c(NA, '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_17(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_18(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(0,100)"
    End Sub

    Private Sub MenuItem_Click_19(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(0,NA)"
    End Sub

    Private Sub MenuItem_Click_20(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(NA,100)"
    End Sub

    Private Sub MenuItem_Click_21(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(""A"",""C"")"
    End Sub

    Private Sub txt_range_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.range = txt_range.Text
        End If
    End Sub

    Private Sub txt_trans_TextChanged(sender As Object, e As TextChangedEventArgs)
        If Not firstLoad Then
            CurrentObject.trans = txt_trans.Text
        End If
    End Sub

    Private Sub MenuItem_Click_31(sender As Object, e As RoutedEventArgs)
        ' Wraps the Tag in double quotes so that R receives a string literal; a Tag of sqrt, for
        ' example, becomes "sqrt" with the quotes included.
        txt_trans.Text = """" & sender.Tag & """"
    End Sub

    Private Sub MenuItem_Click_32(sender As Object, e As RoutedEventArgs)
        ' Uses the Tag text exactly as it is, for presets that are already complete R expressions
        ' rather than names to be quoted.
        txt_trans.Text = sender.Tag
    End Sub
End Class
