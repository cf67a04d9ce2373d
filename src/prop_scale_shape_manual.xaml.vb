''' <summary>
''' Shows the values and na_value strings of a scale_shape_manual object in two text boxes and
''' writes later edits back to that object. The Loaded handler passes the same object to scale_prop,
''' fills both boxes, then clears firstLoad. The TextChanged handlers copy text into the object only
''' after that, so filling the boxes on load writes nothing back. The menu handlers put preset text
''' into either box: a point number picked in win_PointType, a quoted character, or c(1,2,3). That
''' text then reaches the object through TextChanged. Pressing Enter in a box wired to txt_T_KeyUp
''' runs the main window's plot.
''' </summary>
Public Class prop_scale_shape_manual


    Public CurrentObject As DataClass.scale_shape_manual
    ''' <summary>
    ''' Stays True until the first Loaded run finishes, so later Loaded events skip setup and the
    ''' TextChanged handlers know whether the boxes hold loaded data yet.
    ''' </summary>
    Dim firstLoad As Boolean = True

    Private Sub prop_scale_shape_manual_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If firstLoad Then
            scale_prop.CurrentObject = CurrentObject
            scale_prop.LoadGUI()
            txt_values.Text = CurrentObject.values
            txt_na_value.Text = CurrentObject.na_value
            firstLoad = False
        End If
    End Sub

    Private Sub MenuItem_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim win = New win_PointType
        win.ShowDialog()
        ' Only a Point of zero or more replaces the text; a negative one leaves the box unchanged.
        If win.Point >= 0 Then
            txt_values.Text = win.Point
        End If
    End Sub

    Private Sub MenuItem_Click_1(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' The doubled quotes give the text "." with its quote marks, so the value reads as a
        ' quoted string rather than a number.
        txt_values.Text = """."""
    End Sub

    Private Sub MenuItem_Click_2(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_values.Text = """A"""
    End Sub

    Private Sub MenuItem_Click_3(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_values.Text = """B"""
    End Sub

    Private Sub MenuItem_Click_4(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_values.Text = """C"""
    End Sub

    Private Sub txt_T_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs)
        If e.Key = System.Windows.Input.Key.Enter Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub MenuItem_Click_5(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_values.Text = "c(1,2,3)"
    End Sub

    Private Sub MenuItem_Click_6(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_na_value.Text = "c(1,2,3)"

    End Sub

    Private Sub MenuItem_Click_7(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim win = New win_PointType
        win.ShowDialog()
        If win.Point >= 0 Then
            txt_na_value.Text = win.Point
        End If
    End Sub

    Private Sub MenuItem_Click_8(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_na_value.Text = """."""
    End Sub

    Private Sub MenuItem_Click_9(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_na_value.Text = """A"""
    End Sub

    Private Sub MenuItem_Click_10(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_na_value.Text = """B"""
    End Sub

    Private Sub MenuItem_Click_11(sender As System.Object, e As System.Windows.RoutedEventArgs)
        txt_na_value.Text = """C"""
    End Sub

    Private Sub txt_values_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles txt_values.TextChanged
        ' While firstLoad is True this does nothing, so the text set during loading is not written
        ' back to the object.
        If firstLoad = False Then
            CurrentObject.values = txt_values.Text
        End If
    End Sub

    Private Sub txt_na_value_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles txt_na_value.TextChanged
        If firstLoad = False Then
            CurrentObject.na_value = txt_na_value.Text
        End If
    End Sub
End Class
