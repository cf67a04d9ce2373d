' Provides a property editor for a size-by-area scale object, copying its name, breaks, labels,
' limits, transform and maximum size into text boxes and writing each edit back. The Loaded
' handler fills the boxes once and clears firstLoad; only after that do the TextChanged handlers
' copy text into CurrentObject. Context-menu handlers put preset R expressions into a box, and the
' value reaches CurrentObject through that box's TextChanged handler. Pressing Enter in a wired
' box asks the main window's plot definition to redraw.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class prop_scale_size_area
    ''' <summary>
    ''' Must be assigned before the control loads, because Loaded reads every field from it without
    ''' a null check.
    ''' </summary>
    Public CurrentObject As DataClass.scale_size_area
    ''' <summary>
    ''' Stays True while Loaded fills the boxes, so the TextChanged events raised by that filling do
    ''' not write back into CurrentObject.
    ''' </summary>
    Dim firstLoad As Boolean = True

    ''' <summary>
    ''' WPF can raise Loaded again when the control re-enters the visual tree, so the flag limits
    ''' filling to the first time and keeps later edits in the boxes.
    ''' </summary>
    Private Sub prop_scale_size_area_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            txt_name.Text = CurrentObject.name

            txt_breaks.Text = CurrentObject.breaks
            txt_labels.Text = CurrentObject.labels
            txt_limits.Text = CurrentObject.limits
            txt_trans.Text = CurrentObject.trans
            txt_maxsize.Text = CurrentObject.max_size
            ' Cleared only after all six boxes are set, so none of them echoes its initial value
            ' back.
            firstLoad = False
        End If
    End Sub

    Private Sub txt_maxsize_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then

            ' The raw text is assigned as typed, with no parsing, so any conversion to the
            ' property's type happens in this assignment.
            CurrentObject.max_size = txt_maxsize.Text

        End If
    End Sub
    Private Sub txt_T_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Passes Nothing for sender and arguments, so the called click handler must not use
            ' them; the cast fails if the application's main window is not a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txt_name_TextChanged(sender As Object, e As TextChangedEventArgs)

        If firstLoad = False Then

            CurrentObject.name = txt_name.Text

        End If
    End Sub
    Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then

            CurrentObject.breaks = txt_breaks.Text

        End If

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Presets only change the text box; CurrentObject.breaks is updated by
        ' txt_breaks_TextChanged when the text changes.
        txt_breaks.Text = "NULL"

    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(""A"",""B"",""C"")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "waiver()"
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then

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
        ' The concatenation yields the named vector c("A"="Case A", "B"="Case B"), which maps each
        ' break value to a display label.
        txt_labels.Text = "c(""A""=""Case A"", " & """B""=""Case B"")"

    End Sub

    Private Sub txt_limits_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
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
        ' Tag is read late-bound from the sender; a tag matching none of these cases leaves
        ' txt_breaks unchanged.
        Select Case sender.Tag
            Case "NULL"
                txt_breaks.Text = "NULL"
            Case "Default"
                txt_breaks.Text = "waiver()"
            Case "Breaks at"
                txt_breaks.Text = "as.Date(c('2015/5/31', '2016/5/31'), format=""%Y/%m/%d"")"
            Case "From - To (step Day)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""day"")"
            Case "From - To (step Month)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""month"")"
            Case "From - To (step Week)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""week"")"
            Case "From - To (step Quarter)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""quarter"")"
            Case "From - To (step Year)"
                txt_breaks.Text = "seq(as.Date('2015/5/31', format=""%Y/%m/%d""),as.Date('2016/5/31', format=""%Y/%m/%d""), ""year"")"
        End Select


    End Sub

    Private Sub MenuItem_Click_14(sender As Object, e As RoutedEventArgs)
        ' The format string tells as.Date to read the text as day/month/year, unlike the
        ' year/month/day format in the breaks presets.
        txt_limits.Text = "as.Date(c('31/1/2011', '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)
        ' An NA end leaves that side of the limits open.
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

    Private Sub txt_trans_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentObject.trans = txt_trans.Text
        End If
    End Sub

    Private Sub MenuItem_Click_31(sender As Object, e As RoutedEventArgs)
        ' Wraps the tag in double quotes so it is passed as an R string literal; for example, tag
        ' sqrt becomes "sqrt".
        txt_trans.Text = """" & sender.Tag & """"
    End Sub
    Private Sub MenuItem_Click_32(sender As Object, e As RoutedEventArgs)
        ' Inserts the tag unquoted, so it is read as an R expression rather than as a transform
        ' name.
        txt_trans.Text = sender.Tag
    End Sub

End Class
