' Edits a scale object through text boxes. Each TextChanged handler copies its box's text into the
' matching property of CurrentObject, and menu handlers fill boxes with preset R expressions that
' reach the object along that same path. LoadGUI fills the boxes from the object. firstLoad blocks
' every write-back until the Loaded event, so text set before then is not copied back into the
' object. Pressing Enter in a box bound to txt_Data_KeyUp starts a plot run in the main window.
Partial Public Class c_scale
    ''' <summary>
    ''' Declared As Object, so every property access is late-bound and resolved by name at run time.
    ''' LoadGUI and the text handlers need name, breaks, labels, limits and expand; date_labels and
    ''' date_breaks are read and written only inside Try blocks.
    ''' </summary>
    Public CurrentObject As Object
    ''' <summary>
    ''' Stays True until c_scale_Loaded runs, and the TextChanged handlers skip the write while it
    ''' is True.
    ''' </summary>
    Private firstLoad As Boolean = True

    Private Sub txt_name_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' After load, each keystroke and each preset from a menu replaces the property with the
        ' box's full text.
        If firstLoad = False Then CurrentObject.name = txt_name.Text
    End Sub

    Private Sub txt_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.breaks = txt_breaks.Text

    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        ' Only Enter triggers a run. The main window's run handler is called directly, with
        ' Nothing for both sender and event args.
        If e.Key = Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)

        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Setting Text raises txt_breaks_TextChanged, which copies the preset into
        ' CurrentObject.breaks once the control has loaded.
        txt_breaks.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "c(""A"",""B"",""C"")"
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_breaks.Text = "waiver()"
    End Sub

    Private Sub txt_labels_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.labels = txt_labels.Text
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
        If firstLoad = False Then CurrentObject.limits = txt_limits.Text
    End Sub

    Private Sub MenuItem_Click_7(sender As Object, e As RoutedEventArgs)
        txt_limits.Text = "c(""A"",""C"")"
    End Sub

    Private Sub txt_expand_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then CurrentObject.expand = txt_expand.Text

    End Sub
    ''' <summary>
    ''' The object's values are copied into the boxes. Before Loaded, the TextChanged events this
    ''' raises change nothing, because firstLoad is still True.
    ''' </summary>
    Sub LoadGUI()
        txt_name.Text = CurrentObject.name
        txt_breaks.Text = CurrentObject.breaks
        txt_labels.Text = CurrentObject.labels
        txt_limits.Text = CurrentObject.limits
        txt_expand.Text = CurrentObject.expand

        ' If the object has no date_labels member, late binding throws and the exception is
        ' swallowed. Because that read comes first, txt_date_breaks is then left unfilled as well.
        Try
            txt_datelabels.Text = CurrentObject.date_labels
            txt_date_breaks.Text = CurrentObject.date_breaks
        Catch
        End Try

    End Sub

    Private Sub txt_date_breaks_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' A failed late-bound write, for example on an object without date_breaks, is ignored, so
        ' typing in the box has no effect on such objects.
        Try
            If firstLoad = False Then CurrentObject.date_breaks = txt_date_breaks.Text
        Catch ex As Exception

        End Try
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
        ' The menu item's Tag is compared with each label string. A Tag that matches no case
        ' leaves txt_breaks unchanged. For example, the Tag "From - To (step Week)" yields a seq
        ' from 2015/5/31 to 2016/5/31 that steps by "week".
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
        ' These limits parse dates as day/month/year, unlike the year/month/day breaks above, so
        ' each format string must match its literal.
        txt_limits.Text = "as.Date(c('31/1/2011', '31/1/2013'), format=""%d/%m/%Y"")"
    End Sub

    Private Sub MenuItem_Click_15(sender As Object, e As RoutedEventArgs)
        ' NA leaves the upper limit open, and the next handler leaves the lower limit open
        ' instead.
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

    Private Sub MenuItem_Click_22(sender As Object, e As RoutedEventArgs)
        ' The Tag is wrapped in double quotes so that it becomes an R string literal. A Tag of x
        ' gives the text "x", quotes included.
        txt_date_breaks.Text = """" & sender.Tag & """"

    End Sub

    Private Sub MenuItem_Click_23(sender As Object, e As RoutedEventArgs)
        txt_datelabels.Text = "NULL"
    End Sub

    Private Sub MenuItem_Click_24(sender As Object, e As RoutedEventArgs)
        txt_datelabels.Text = "waiver()"
    End Sub

    Private Sub MenuItem_Click_25(sender As Object, e As RoutedEventArgs)
        ' Date label presets are format strings written as quoted R literals, such as "%Y-%m" for
        ' year and month.
        txt_datelabels.Text = """%Y-%m"""
    End Sub

    Private Sub MenuItem_Click_26(sender As Object, e As RoutedEventArgs)
        txt_datelabels.Text = """%Y-%m-%d"""

    End Sub

    Private Sub MenuItem_Click_27(sender As Object, e As RoutedEventArgs)
        txt_datelabels.Text = """%m-%d"""
    End Sub

    Private Sub MenuItem_Click_28(sender As Object, e As RoutedEventArgs)
        txt_datelabels.Text = """%W"""
    End Sub

    Private Sub MenuItem_Click_29(sender As Object, e As RoutedEventArgs)
        txt_datelabels.Text = """%j"""
    End Sub

    Private Sub MenuItem_Click_30(sender As Object, e As RoutedEventArgs)
        txt_datelabels.Text = """%Y-%m-%d %H:%M:%S"""
    End Sub

    Private Sub MenuItem_Click_31(sender As Object, e As RoutedEventArgs)
        ' A new non-modal window opens on every click, and nothing keeps a reference to it.
        Dim myWin_dateFormats As New win_dateFormats
        myWin_dateFormats.Show()
    End Sub

    Private Sub txt_datelabels_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            If firstLoad = False Then CurrentObject.date_labels = txt_datelabels.Text
        Catch ex As Exception

        End Try

    End Sub

    Private Sub c_scale_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' From here on, edits made in the boxes are written through to CurrentObject.
        firstLoad = False
    End Sub

    Private Sub MenuItem_Click_32(sender As Object, e As RoutedEventArgs)
        ' Expand presets are two-number R vectors. This one supplies 0 and 0.6, and the next one
        ' supplies 0.05 and 0.
        txt_expand.Text = "c(0,0.6)"
    End Sub

    Private Sub MenuItem_Click_33(sender As Object, e As RoutedEventArgs)
        txt_expand.Text = "c(0.05,0)"
    End Sub
End Class
