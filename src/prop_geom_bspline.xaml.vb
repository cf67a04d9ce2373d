' Edits the settings of a DataClass.geom_bspline object through a WPF property panel. On the first
' Loaded event, the panel copies the object's values into its check boxes, combo boxes and text
' box. It also hands the object and its aes member to the txt_StatPos and dataAES controls. After
' that, each control's change handler writes its value straight back into CurrentObject. Pressing
' Enter in the data box starts a plot run through the main window.
Imports System.Windows.Forms
Imports Xceed.Wpf.AvalonDock
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input

Public Class prop_geom_bspline

    ''' <summary>
    ''' Backing field for the edited object. It must be set before the panel loads, because the
    ''' Loaded handler dereferences it with no null check.
    ''' </summary>
    Private _CurrentObject As DataClass.geom_bspline
    Public Property CurrentObject() As DataClass.geom_bspline
        Get
            Return _CurrentObject
        End Get
        Set(ByVal value As DataClass.geom_bspline)
            _CurrentObject = value
        End Set
    End Property
    ''' <summary>
    ''' Lets the object-to-control copy run only once, since WPF can raise Loaded again when the
    ''' panel is re-attached to the visual tree.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    ''' <summary>
    ''' When the stat or position choice changes, the aesthetics panel is redrawn so it reflects the
    ''' new state.
    ''' </summary>
    Private Sub txt_StatPos_StatChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_StatPos.StatChanged
        dataAES.RefreshGUI()
    End Sub

    Private Sub prop_geom_bspline_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        If FirstLoad Then
            txt_StatPos.objs = CurrentObject
            txt_StatPos.RefreshGUI()
            ' The aesthetics editor gets the object's aes value before it is asked to redraw, so
            ' it shows that object's mappings.
            dataAES.m_geom = CurrentObject.aes
            dataAES.RefreshGUI()
            If CurrentObject.na_rm Then
                chb_na_rm.IsChecked = True
            Else
                chb_na_rm.IsChecked = False
            End If

            If CurrentObject.inherit_aes Then
                chb_inheritAes.IsChecked = True
            Else
                chb_inheritAes.IsChecked = False
            End If

            ' show_legend holds the text NA, FALSE or TRUE, and indices 0 to 2 follow that order,
            ' as in cb_ShowLegend_SelectionChanged. Any other text leaves the combo box selection
            ' as it was.
            If CurrentObject.show_legend = "NA" Then
                cb_ShowLegend.SelectedIndex = 0
            ElseIf CurrentObject.show_legend = "FALSE" Then
                cb_ShowLegend.SelectedIndex = 1
            ElseIf CurrentObject.show_legend = "TRUE" Then
                cb_ShowLegend.SelectedIndex = 2
            End If

            ' lineend is stored with its own double quotes. For example, """round""" is the
            ' seven-character text "round" with the quotes included, so a bare round would match
            ' no branch.
            If CurrentObject.lineend = """round""" Then
                cb_lineend.SelectedIndex = 0
            ElseIf CurrentObject.lineend = """butt""" Then
                cb_lineend.SelectedIndex = 1
            ElseIf CurrentObject.lineend = """square""" Then
                cb_lineend.SelectedIndex = 2
            End If

            ' type uses the same quoted form. Index 0 is clamped and index 1 is open, matching
            ' cb_type_SelectionChanged.
            If CurrentObject.type = """clamped""" Then
                cb_type.SelectedIndex = 0
            ElseIf CurrentObject.type = """open""" Then
                cb_type.SelectedIndex = 1
            End If


            txt_n.Text = CurrentObject.n

            ' Cleared only after every control is filled, so any later Loaded event skips this
            ' whole block.
            FirstLoad = False

        End If

    End Sub

    Private Sub txt_n_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        ' Stores the raw text on every change, with no number parsing or validation here.
        CurrentObject.n = txt_n.Text
    End Sub

    Private Sub cb_lineend_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' The indices mirror the mapping in the Loaded handler, so a value that is read in and
        ' written back stays the same. An index of -1 (no selection) leaves lineend as it was.
        If cb_lineend.SelectedIndex = 0 Then
            CurrentObject.lineend = """round"""
        ElseIf cb_lineend.SelectedIndex = 1 Then
            CurrentObject.lineend = """butt"""
        ElseIf cb_lineend.SelectedIndex = 2 Then
            CurrentObject.lineend = """square"""
        End If
    End Sub


    Private Sub chb_na_rm_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = True
    End Sub


    Private Sub chb_na_rm_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.na_rm = False
    End Sub

    Private Sub cb_ShowLegend_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        If cb_ShowLegend.SelectedIndex = 0 Then
            CurrentObject.show_legend = "NA"
        ElseIf cb_ShowLegend.SelectedIndex = 1 Then
            CurrentObject.show_legend = "FALSE"
        ElseIf cb_ShowLegend.SelectedIndex = 2 Then
            CurrentObject.show_legend = "TRUE"
        End If
    End Sub

    Private Sub chb_inheritAes_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = True
    End Sub


    Private Sub chb_inheritAes_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentObject.inherit_aes = False
    End Sub

    Private Sub txt_Data_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        ' Only Enter starts a run. The plot definition's run handler is called directly with
        ' Nothing for both sender and event data.
        If e.Key = Key.Enter Then
            Dim mainwind As MainWindow = My.Application.MainWindow
            mainwind.myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub cb_type_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' Only two type values are mapped, so any other index leaves type unchanged.
        If cb_type.SelectedIndex = 0 Then
            CurrentObject.type = """clamped"""
        ElseIf cb_type.SelectedIndex = 1 Then
            CurrentObject.type = """open"""
        End If
    End Sub
End Class
