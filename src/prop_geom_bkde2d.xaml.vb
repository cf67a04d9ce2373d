' Edits one geom_bkde2d object through a WPF property panel. The Loaded handler copies the
' object's fields into the text boxes, combo boxes and check boxes once. After that, each
' control's change handler writes its value straight back into the same object, so the object
' rather than the controls holds the state. Menu items put sample values into text boxes, and the
' TextChanged handlers then carry those values into the object. CurrentObject must be assigned
' before the panel loads, because the Loaded handler reads it without a null check.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Class prop_geom_bkde2d
    Private _CurrentObject As DataClass.geom_bkde2d
    ''' <summary>
    ''' Loaded can fire more than once in WPF, so this flag limits the copy from CurrentObject to
    ''' the first load and keeps later loads from overwriting edits. It stays True until the copy
    ''' finishes, which lets txt_linemitre skip writing back during the load.
    ''' </summary>
    Private FirstLoad As Boolean = True

    Property CurrentObject() As DataClass.geom_bkde2d
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_bkde2d)
            _CurrentObject = value
        End Set
    End Property

    ''' <summary>
    ''' When the stat/position editor reports a change, the aesthetics editor is redrawn from its
    ''' geometry.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_bkde2d_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then

            ' Each child editor is handed the object, or its aes, before it is refreshed.
            Me.txt_StatPos.objs = CurrentObject
            Me.txt_StatPos.RefreshGUI()
            Me.dataAES.m_geom = CurrentObject.aes
            Me.dataAES.RefreshGUI()

            ' These boxes have no FirstLoad guard, so setting their text fires TextChanged, which
            ' writes the same value back.
            Me.txt_bandwidth.Text = CurrentObject.bandwidth
            Me.txt_range_x.Text = CurrentObject.range_x

            Me.txt_linemitre.Text = CurrentObject.linemitre


            ' The line style values are stored with their double quote characters included:
            ' "round" in quotes is seven characters. A value that matches no option leaves the
            ' combo box selection unchanged. Setting SelectedIndex here also fires
            ' SelectionChanged, which writes the same quoted string back.
            If CurrentObject.lineend = """round""" Then
                Me.cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = """butt""" Then
                Me.cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = """square""" Then
                Me.cb_lineend.SelectedIndex = 2
            End If

            If CurrentObject.linejoin = """round""" Then
                Me.cb_linejoin.SelectedIndex = 0
            ElseIf CurrentObject.linejoin = """mitre""" Then
                Me.cb_linejoin.SelectedIndex = 1
            ElseIf CurrentObject.linejoin = """bevel""" Then
                Me.cb_linejoin.SelectedIndex = 2
            End If

            If CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If

            ' show_legend is stored bare, as NA, FALSE or TRUE. The index order 0, 1, 2 must match
            ' both the combo box items and cb_ShowLegend_SelectionChanged.
            If CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If

            FirstLoad = False
        End If
    End Sub

    Private Sub txt_bandwidth_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.bandwidth = Me.txt_bandwidth.Text
    End Sub

    Private Sub txt_range_x_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentObject.range_x = Me.txt_range_x.Text
    End Sub

    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Me.txt_range_x.Text = "list(c(2, 6), c(4, 6))"
    End Sub

    Private Sub cb_lineend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' An index of -1 (no selection) matches no branch, so lineend stays as it was.
        If Me.cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = """round"""
        ElseIf Me.cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = """butt"""
        ElseIf Me.cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = """square"""
        End If
    End Sub

    Private Sub cb_linejoin_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_linejoin.SelectedIndex = 0 Then
            CurrentObject.linejoin = """round"""
        ElseIf Me.cb_linejoin.SelectedIndex = 1 Then
            CurrentObject.linejoin = """mitre"""
        ElseIf Me.cb_linejoin.SelectedIndex = 2 Then
            CurrentObject.linejoin = """bevel"""
        End If
    End Sub

    Private Sub txt_linemitre_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' FirstLoad is still True while the Loaded handler fills this box, so that first
        ' assignment is not written back.
        If Not FirstLoad Then
            CurrentObject.linemitre = Me.txt_linemitre.Text
        End If
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Me.txt_linemitre.Text = "1"
    End Sub

    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        If e.Key = Key.Enter Then
            ' Calls the main window's run-plot click handler directly, passing Nothing for both
            ' arguments. DirectCast throws if the application's main window is not a MainWindow.
            DirectCast(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        ' Inserts a sample two-element bandwidth, which the TextChanged handler then stores in the
        ' object.
        Me.txt_bandwidth.Text = "c(0.25,0.25)"
    End Sub
End Class
