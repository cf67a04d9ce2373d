' Edits the settings of one geom_dotplot object through a WPF panel, moving values both ways. When
' the panel first loads, the handler copies each stored setting into the check boxes, combo boxes
' and text boxes. It also hands the same object to the stat/position control and the object's
' aesthetics to the aes control. After that, the change handlers write control values straight
' back into the shared object. The FirstLoad flag orders these flows: text and combo handlers
' ignore changes until the first copy is done, so filling the controls does not count as an edit.
Imports System.Windows.Input

Class prop_geom_dotplot


    ''' <summary>
    ''' Holds the object being edited. This panel does not create it, so the caller must assign
    ''' CurrentObject before the first Loaded event, which reads it without a null check.
    ''' </summary>
    Private _CurrentObject As DataClass.geom_dotplot

    Public Property CurrentObject As DataClass.geom_dotplot
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_dotplot)
            _CurrentObject = value

        End Set
    End Property

    ''' <summary>
    ''' Stays True until the Loaded handler has filled every control; the guarded handlers read it
    ''' to tell filling apart from user edits.
    ''' </summary>
    Private FirstLoad As Boolean = True

#Region "Events"
   

    ''' <summary>
    ''' Het geom opnieuw tekenen bij wijzigingen in de statPos-control
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(sender As Object, e As System.EventArgs) Handles txt_StatPos.StatChanged
        ' Only the aesthetics control is refreshed here; this handler does not change the edited
        ' object.
        dataAES.RefreshGUI()
    End Sub


    Private Sub prop_geom_dotplot_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' WPF can raise Loaded again when the panel is reattached to the visual tree, so this flag
        ' keeps a later load from resetting the controls over user edits.
        If FirstLoad = True Then

            ''' <summary>
            ''' Deze routine wordt slechts één keer uitgevoerd
            ''' </summary>

            txt_StatPos.objs = CurrentObject
            ' objs is set before RefreshGUI so that the refresh shows this object's stat and
            ' position.
            txt_StatPos.RefreshGUI()

            ' The aes control receives the object's aes member, not the whole geom, and must have
            ' it before its own refresh.
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()

            ''' <remarks>
            ''' De waarden van de CurrentObject toekennen aan de GUI-controles.
            ''' </remarks>
            If CurrentObject.na_rm = True Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes = True Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' A show_legend value other than these three strings leaves the combo box on whatever
            ' it already showed.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If
            
            ' These assignments raise TextChanged, but the text handlers do nothing yet because
            ' FirstLoad is still True.
            txt_width.Text = CurrentObject.width
            txt_origin.Text = CurrentObject.origin
            txt_dotsize.Text = CurrentObject.dotsize
            txt_stackratio.Text = CurrentObject.stackratio
            txt_binwidth.Text = CurrentObject.binwidth


            ' The combo box item order must match these cases and the indices used in the
            ' SelectionChanged handlers below; a string not listed keeps the current selection.
            Select Case CurrentObject.binaxis
                Case "x"
                    cb_binaxis.SelectedIndex = 0
                Case "y"
                    cb_binaxis.SelectedIndex = 1
            End Select

            Select Case CurrentObject.method
                Case "dotdensity"
                    cb_method.SelectedIndex = 0
                Case "histodot"
                    cb_method.SelectedIndex = 1
            End Select

            ' Index 0 stands for "dotdensity" here as well, so this box and cb_method both select
            ' their first item for that value.
            Select Case CurrentObject.binpositions
                Case "dotdensity"
                    cb_binpositions.SelectedIndex = 0
                Case "bygroup"
                    cb_binpositions.SelectedIndex = 1
                Case "all"
                    cb_binpositions.SelectedIndex = 2
            End Select

            Select Case CurrentObject.stackdir
                Case "up"
                    cb_stackdir.SelectedIndex = 0
                Case "down"
                    cb_stackdir.SelectedIndex = 1
                Case "center"
                    cb_stackdir.SelectedIndex = 2
                Case "centerwhole"
                    cb_stackdir.SelectedIndex = 3
            End Select

            ' The check box handlers carry no FirstLoad guard, so setting IsChecked here can fire
            ' Checked or Unchecked, which writes the value just read back to the object.
            If CurrentObject.stackgroups = False Then
                chb_stackgroups.IsChecked = False
            Else
                chb_stackgroups.IsChecked = True
            End If

            If CurrentObject.right = False Then
                chb_right.IsChecked = False
            Else
                chb_right.IsChecked = True
            End If

            If CurrentObject.drop = False Then
                chb_drop.IsChecked = False
            Else
                chb_drop.IsChecked = True
            End If

            ' Cleared only after all controls are filled, so from here on each text or selection
            ' change counts as a user edit.
            FirstLoad = False

        End If

    End Sub


    ''' <summary>
    ''' Each keystroke assigns the box's current text, so partial input such as "0." reaches the
    ''' object before typing ends.
    ''' </summary>
    Private Sub txt_width_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.width = txt_width.Text
        End If
    End Sub

    Private Sub txt_origin_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.origin = txt_origin.Text
        End If
    End Sub

    Private Sub txt_dotsize_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.dotsize = txt_dotsize.Text
        End If
    End Sub

    Private Sub txt_stackratio_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.stackratio = txt_stackratio.Text
        End If
    End Sub

    Private Sub txt_binwidth_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        If FirstLoad = False Then
            CurrentObject.binwidth = txt_binwidth.Text
        End If
    End Sub


    ''' <summary>
    ''' Reverses the mapping in the Loaded handler: index 0 gives "x" and index 1 gives "y". Any
    ''' other index, such as -1 when nothing is selected, leaves binaxis unchanged.
    ''' </summary>
    Private Sub cb_binaxis_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            Select Case cb_binaxis.SelectedIndex
                Case 0
                    CurrentObject.binaxis = "x"
                Case 1
                    CurrentObject.binaxis = "y"
            End Select
        End If
    End Sub


    Private Sub cb_method_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            Select Case cb_method.SelectedIndex
                Case 0
                    CurrentObject.method = "dotdensity"
                Case 1
                    CurrentObject.method = "histodot"
            End Select
        End If
    End Sub


    Private Sub cb_binpositions_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            Select Case cb_binpositions.SelectedIndex
                Case 0
                    CurrentObject.binpositions = "dotdensity"
                Case 1
                    CurrentObject.binpositions = "bygroup"
                Case 2
                    CurrentObject.binpositions = "all"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Example: choosing the third item gives index 2, which stores "center"; the fourth item
    ''' stores "centerwhole".
    ''' </summary>
    Private Sub cb_stackdir_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If FirstLoad = False Then
            Select Case cb_stackdir.SelectedIndex
                Case 0
                    CurrentObject.stackdir = "up"
                Case 1
                    CurrentObject.stackdir = "down"
                Case 2
                    CurrentObject.stackdir = "center"
                Case 3
                    CurrentObject.stackdir = "centerwhole"
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Pressing Enter runs the plot through the main window's plot definition. It calls the run
    ''' button's click handler directly, with Nothing for sender and arguments, as if that button
    ''' had been clicked.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As System.Object, e As System.Windows.Input.KeyEventArgs)
        If (e.Key = Key.Enter) Then
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Unlike the text and combo handlers, this one has no FirstLoad check and writes to the object
    ''' at any time, including while Loaded is filling the controls.
    ''' </summary>
    Private Sub chb_na_rm_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.CurrentObject.na_rm = True
    End Sub

    Private Sub chb_na_rm_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.CurrentObject.na_rm = False
    End Sub


    ''' <summary>
    ''' There is no FirstLoad check here either. During loading, the index just set from show_legend
    ''' maps back to the same string, for example index 1 back to "FALSE".
    ''' </summary>
    Private Sub cb_ShowLegend_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub


    ''' <summary>
    ''' The remaining check box pairs follow one pattern: Checked stores True and Unchecked stores
    ''' False in the matching field of the object.
    ''' </summary>
    Private Sub chb_inheritAes_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub

    Private Sub chb_inheritAes_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub


    Private Sub chb_stackgroups_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.stackgroups = True
    End Sub

    Private Sub chb_stackgroups_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.stackgroups = False
    End Sub

    Private Sub chb_right_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.right = True
    End Sub

    Private Sub chb_right_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.right = False
    End Sub

    Private Sub chb_drop_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.drop = True
    End Sub

    Private Sub chb_drop_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CurrentObject.drop = False
    End Sub

#End Region
  
End Class
