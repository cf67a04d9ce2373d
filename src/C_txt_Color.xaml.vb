' A text box control that edits one colour-related setting on the object assigned to Obj. Mode
' names which member of Obj receives the text, and the TextChanged handler writes each change
' through immediately. The context menu can fill the box with NA, a factor() wrapper, a value from
' one of two colour dialogs, or a c("...") literal built from the clicked item's Tag. Each of
' these only sets the text, so TextChanged carries the value to Obj. Pressing Enter asks the main
' window's plot definition to rerun the plot.
Imports System.Windows
Imports System.Windows.Controls

Public Class c_txt_Color

    ''' <summary>
    ''' Late-bound target, so it must expose the member that Mode selects or the assignment fails at
    ''' run time. While it is Nothing, typed text is kept only in the box.
    ''' </summary>
    Public Obj As Object
    ''' <summary>
    ''' Default "colour". A Mode that is never set and any unrecognised Mode both end up writing
    ''' Obj.colour.
    ''' </summary>
    Private m_Mode As String = "colour"

    Public Property Mode() As String
        Get
            Return m_Mode
        End Get
        Set(value As String)
            m_Mode = value
        End Set
    End Property

    ''' <summary>
    ''' Both "colour" and "color" are accepted and go to differently named members. Dotted Mode
    ''' strings map to underscore members, for example "na.value" to na_value. The m_theme_ modes
    ''' come in core, colhead and rowhead groups, each with fg col, bg col and bg fill.
    ''' </summary>
    Private Sub txt_T_TextChanged(sender As Object, e As TextChangedEventArgs)
        If IsNothing(Obj) = False Then
            If Mode = "colour" Then
                Obj.colour = txt_T.Text
            ElseIf Mode = "color" Then
                Obj.color = txt_T.Text
            ElseIf Mode = "low" Then
                Obj.low = txt_T.Text
            ElseIf Mode = "mid" Then
                Obj.mid = txt_T.Text
            ElseIf Mode = "high" Then
                Obj.high = txt_T.Text
            ElseIf Mode = "na.value" Then
                Obj.na_value = txt_T.Text
            ElseIf Mode = "values" Then
                Obj.values = txt_T.Text
            ElseIf Mode = "outlier.colour" Then
                Obj.outlier_colour = txt_T.Text
            ElseIf Mode = "colours" Then
                Obj.colours = txt_T.Text
            ElseIf Mode = "col" Then
                Obj.col = txt_T.Text
            ElseIf Mode = "m_theme__base_colour" Then
                Obj.m_theme__base_colour = txt_T.Text

            ElseIf Mode = "m_theme_core_fg_params_col" Then
                Obj.m_theme_core_fg_params_col = txt_T.Text
            ElseIf Mode = "m_theme_core_bg_params_col" Then
                Obj.m_theme_core_bg_params_col = txt_T.Text
            ElseIf Mode = "m_theme_core_bg_params_fill" Then
                Obj.m_theme_core_bg_params_fill = txt_T.Text

            ElseIf Mode = "m_theme_colhead_fg_params_col" Then
                Obj.m_theme_colhead_fg_params_col = txt_T.Text
            ElseIf Mode = "m_theme_colhead_bg_params_col" Then
                Obj.m_theme_colhead_bg_params_col = txt_T.Text
            ElseIf Mode = "m_theme_colhead_bg_params_fill" Then
                Obj.m_theme_colhead_bg_params_fill = txt_T.Text

            ElseIf Mode = "m_theme_rowhead_fg_params_col" Then
                Obj.m_theme_rowhead_fg_params_col = txt_T.Text
            ElseIf Mode = "m_theme_rowhead_bg_params_col" Then
                Obj.m_theme_rowhead_bg_params_col = txt_T.Text
            ElseIf Mode = "m_theme_rowhead_bg_params_fill" Then
                Obj.m_theme_rowhead_bg_params_fill = txt_T.Text

            ElseIf Mode = "segment.colour" Then
                Obj.segment_colour = txt_T.Text
            ElseIf Mode = "colour_x" Then
                Obj.colour_x = txt_T.Text
            ElseIf Mode = "colour_xend" Then
                Obj.colour_xend = txt_T.Text
            ElseIf Mode = "dot_guide_colour" Then
                Obj.dot_guide_colour = txt_T.Text
            ElseIf Mode = "point.colour" Then
                Obj.point_colour = txt_T.Text
            ElseIf Mode = "fc" Then
                Obj.fc = txt_T.Text
            ElseIf Mode = "gc" Then
                Obj.gc = txt_T.Text
            ElseIf Mode = "bc" Then
                Obj.bc = txt_T.Text
            ElseIf Mode = "pc" Then
                Obj.pc = txt_T.Text
            ElseIf Mode = "fill" Then
                Obj.fill = txt_T.Text
            ElseIf Mode = "accent" Then
                Obj.accent = txt_T.Text
            Else
                Obj.colour = txt_T.Text    'DEFAULT
            End If
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "NA"
    End Sub

    ''' <summary>
    ''' Wraps the existing text, so repeated clicks nest: "x" becomes "factor(x)", then
    ''' "factor(factor(x))".
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        txt_T.Text = "factor(" & txt_T.Text & ")"
    End Sub

    ''' <summary>
    ''' Opens the selection dialog modally and waits for it to close. An empty ReturnCode is treated
    ''' as no choice, leaving the text and Obj unchanged.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        Dim c As New win_ColorSelection
        c.ShowDialog()
        If c.ReturnCode <> "" Then
            txt_T.Text = c.ReturnCode

        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the selection dialog but uses the colour definition window. An
    ''' empty ReturnCode again keeps the current text.
    ''' </summary>
    Private Sub MenuItem_Click_3(sender As Object, e As RoutedEventArgs)
        Dim c As New win_DefineColor
        c.ShowDialog()
        If c.ReturnCode <> "" Then
            txt_T.Text = c.ReturnCode

        End If
    End Sub

    ''' <summary>
    ''' The colour name comes from the clicked item's Tag, lower-cased and quoted inside c(). For
    ''' example, a Tag of "Red" gives c("red"). Because the value comes from Tag, this one handler
    ''' can serve many menu items.
    ''' </summary>
    Private Sub MenuItem_Click_4(sender As Object, e As RoutedEventArgs)
        Dim btn As MenuItem = CType(sender, MenuItem)
        txt_T.Text = "c(""" & btn.Tag.ToString.ToLower & """)"
    End Sub

    ''' <summary>
    ''' Enter calls the plot definition's run button handler with Nothing arguments. The cast
    ''' assumes the main window is a MainWindow.
    ''' </summary>
    Private Sub txt_T_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
End Class
