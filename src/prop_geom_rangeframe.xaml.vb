' Binds a property panel to a DataClass.geom_rangeframe held in CurrentObject. On the first Loaded
' event it hands the object to txt_StatPos and the object's aes to dataAES. It then copies the
' four side flags, na_rm, inherit_aes and show_legend into the check boxes and the combo box.
' After that, each control handler writes the user's change straight back to CurrentObject, so the
' object is the only store of these settings.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Partial Public Class prop_geom_rangeframe


    ''' <summary>
    ''' Must be assigned before the control loads, because the Loaded handler reads it with no null
    ''' check.
    ''' </summary>
    Public Property CurrentObject As DataClass.geom_rangeframe

    ''' <summary>
    ''' Stays True until the first Loaded pass ends. WPF can raise Loaded again when the control
    ''' re-enters the visual tree, and this flag stops the controls from being repopulated. The side
    ''' handlers also test it, so the IsChecked assignments made during load are not written back.
    ''' </summary>
    Private FirstLoad As Boolean = True

    ''' <summary>
    ''' When txt_StatPos reports a stat or position change, this redraws dataAES so it reflects the
    ''' change.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As EventArgs) Handles txt_StatPos.StatChanged
        Me.dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_rangeframe_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then
            Me.txt_StatPos.objs = Me.CurrentObject
            Me.txt_StatPos.RefreshGUI()

            ' dataAES is given the object's aes and refreshed after txt_StatPos, so both panels
            ' show the same CurrentObject.
            Me.dataAES.m_geom = Me.CurrentObject.aes
            Me.dataAES.RefreshGUI()

            ' Each side box is only ever checked here; a False side leaves the box in the state
            ' the markup gives it.
            If Me.CurrentObject.Side_B = True Then
                Me.chb_sides_B.IsChecked = True
            End If
            If Me.CurrentObject.Side_L = True Then
                Me.chb_sides_L.IsChecked = True
            End If
            If Me.CurrentObject.Side_R = True Then
                Me.chb_sides_R.IsChecked = True
            End If
            If Me.CurrentObject.Side_T = True Then
                Me.chb_sides_T.IsChecked = True
            End If

            If Me.CurrentObject.na_rm = True Then
                Me.chb_na_rm.IsChecked = True
            Else
                Me.chb_na_rm.IsChecked = False
            End If

            If Me.CurrentObject.inherit_aes = True Then
                Me.chb_inheritAes.IsChecked = True
            Else
                Me.chb_inheritAes.IsChecked = False
            End If


            ' Maps the stored string to a list position: "NA" to 0, "FALSE" to 1, "TRUE" to 2.
            ' This is the inverse of cb_ShowLegend_SelectionChanged, so keep the two in step. Any
            ' other string leaves the selection unchanged.
            If Me.CurrentObject.show_legend = "NA" Then
                Me.cb_ShowLegend.SelectedIndex = 0
            ElseIf Me.CurrentObject.show_legend = "FALSE" Then
                Me.cb_ShowLegend.SelectedIndex = 1
            ElseIf Me.CurrentObject.show_legend = "TRUE" Then
                Me.cb_ShowLegend.SelectedIndex = 2
            End If
            ' Cleared last, so the guarded handlers start writing only once every control holds
            ' the object's values.
            FirstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' The side handlers ignore events during the first load pass. Afterwards, checking or
    ''' unchecking a box sets the matching flag, e.g. unchecking chb_sides_T stores Side_T = False.
    ''' </summary>
    Private Sub chb_sides_T_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.Side_T = True
        End If
    End Sub

    Private Sub chb_sides_T_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.Side_T = False
        End If
    End Sub

    Private Sub chb_sides_R_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.Side_R = True
        End If
    End Sub

    Private Sub chb_sides_R_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.Side_R = False
        End If
    End Sub

    Private Sub chb_sides_B_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.Side_B = True
        End If
    End Sub

    Private Sub chb_sides_B_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.Side_B = False
        End If
    End Sub

    Private Sub chb_sides_L_Checked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.Side_L = True
        End If
    End Sub

    Private Sub chb_sides_L_Unchecked(sender As Object, e As RoutedEventArgs)
        If Not FirstLoad Then
            Me.CurrentObject.Side_L = False
        End If
    End Sub

    '****************************************************************************************************
    ' Délclanchement de la création du graphe lorsque l'utilisateur appui sur "Enter" dans une texbox.
    '****************************************************************************************************
    Private Sub txt_Data_KeyUp(sender As Object, e As Input.KeyEventArgs)
        ' Enter runs the plot through the main window's plot definition, as if its run button were
        ' clicked with no sender or arguments. CType throws if the application's main window is
        ' not a MainWindow.
        If e.Key = Key.Enter Then
            Dim myWin = CType(Application.Current.MainWindow, MainWindow)
            myWin.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the side boxes, this has no FirstLoad check. The load-time IsChecked assignment
    ''' therefore writes back the value just read, leaving na_rm unchanged.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.na_rm = False
    End Sub

    ''' <summary>
    ''' Index 1 stores "FALSE", for example. An index outside 0 to 2, such as -1 when nothing is
    ''' selected, leaves show_legend as it is.
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Me.cb_ShowLegend.SelectedIndex = 0 Then
            Me.CurrentObject.show_legend = "NA"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 1 Then
            Me.CurrentObject.show_legend = "FALSE"
        ElseIf Me.cb_ShowLegend.SelectedIndex = 2 Then
            Me.CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As Object, e As RoutedEventArgs)
        Me.CurrentObject.inherit_aes = False
    End Sub
End Class
