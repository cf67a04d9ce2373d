' A WPF window that lets the user choose which kind of plot fills one region of a pairs plot: the
' lower, upper or diagonal panels, for continuous, combo, discrete or NA variable pairs. On first
' load, Mode picks the option list for cb_IsBlank and preselects the choice already stored in the
' matching ObjParent field. RefreshPanel then shows the plot object list, the property host and
' the splitter only while "Custom Plot" is selected. LoadPlot takes a plot from outside and
' rebinds the object list. Mode and ObjParent must be set before the window loads.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Xceed.Wpf.AvalonDock.Controls


Partial Public Class win_PairsPlot_Panel
    Inherits System.Windows.Window

    ''' <summary>
    ''' Guards the Loaded handler so the list and selection are built once, since WPF can raise
    ''' Loaded more than once for a window.
    ''' </summary>
    Public FirstLoad As Boolean = True
    ''' <summary>
    ''' Replaced only by LoadPlot, and only with an object whose Text is "Plot"; RefreshPanel binds
    ''' its Objects.
    ''' </summary>
    Public CurrentPlot As Norvetix.DataClass.Plot
    ''' <summary>
    ''' Supplies the stored choice for each mode; if it is Nothing when the window loads, the
    ''' selection step throws and the rest of setup is skipped.
    ''' </summary>
    Public ObjParent As DataClass._Pairs
    ''' <summary>
    ''' Must exactly match one of the nine strings tested below, such as "Lower_Continuous"; any
    ''' other value leaves the option list empty.
    ''' </summary>
    Public Mode As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub win_PairsPlot_Panel_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try

            If FirstLoad = True Then


                Dim items As New List(Of String)

                ' For example, "Diag_NA" becomes "Pairs Plot Part: Diag NA".
                lbl_name.Content = "Pairs Plot Part: " + Mode.Replace("_", " ").ToString

                ' Every branch ends with "Custom Plot", the only option that makes RefreshPanel
                ' show the plot editor.
                If Mode = "Lower_Continuous" Then

                    items.Add("points")
                    items.Add("smooth")
                    items.Add("smooth_loess")
                    items.Add("density")
                    items.Add("cor")
                    items.Add("blank")
                    items.Add("Custom Plot")

                ElseIf Mode = "Lower_Combo" Then


                    items.Add("box")
                    items.Add("box_no_facet")

                    items.Add("dot")
                    items.Add("dot_no_facet")

                    items.Add("facethist")
                    items.Add("facetdensity")

                    items.Add("denstrip")

                    items.Add("blank")
                    items.Add("Custom Plot")

                ElseIf Mode = "Lower_Discrete" Then


                    items.Add("facetbar")
                    items.Add("ratio")
                    items.Add("blank")
                    items.Add("Custom Plot")

                ElseIf Mode = "Lower_NA" Then

                    items.Add("na")
                    items.Add("blank")
                    items.Add("Custom Plot")

                ElseIf Mode = "Upper_Continuous" Then


                    items.Add("points")
                    items.Add("smooth")
                    items.Add("smooth_loess")
                    items.Add("density")
                    items.Add("cor")
                    items.Add("blank")
                    items.Add("Custom Plot")

                ElseIf Mode = "Upper_Combo" Then


                    items.Add("box")
                    items.Add("box_no_facet")
                    items.Add("dot")
                    items.Add("dot_no_facet")
                    items.Add("facethist")
                    items.Add("facetdensity")
                    items.Add("denstrip")
                    items.Add("blank")
                    items.Add("Custom Plot")

                ElseIf Mode = "Upper_Discrete" Then

                    items.Add("facetbar")
                    items.Add("ratio")
                    items.Add("blank")
                    items.Add("Custom Plot")

                ElseIf Mode = "Upper_NA" Then

                    items.Add("na")
                    items.Add("blank")
                    items.Add("Custom Plot")

                ElseIf Mode = "Diag_Continuous" Then

                    ' Diagonal modes use their own "Diag"-suffixed option names instead of the
                    ' lower and upper ones.
                    items.Add("densityDiag")
                    items.Add("barDiag")
                    items.Add("blankDiag")
                    items.Add("Custom Plot")

                ElseIf Mode = "Diag_Discrete" Then

                    items.Add("barDiag")
                    items.Add("blankDiag")
                    items.Add("Custom Plot")

                ElseIf Mode = "Diag_NA" Then

                    items.Add("naDiag")
                    items.Add("barDiag")
                    items.Add("blankDiag")
                    items.Add("Custom Plot")

                End If


                ' The items must be bound before SelectedItem is set; a stored value that is not
                ' in this list leaves nothing selected.
                cb_IsBlank.ItemsSource = items

                If Mode = "Lower_Continuous" Then

                    cb_IsBlank.SelectedItem = ObjParent.m_IsLower_Continuous_Mode

                ElseIf Mode = "Lower_Combo" Then


                    cb_IsBlank.SelectedItem = ObjParent.m_IsLower_Combo_Mode

                ElseIf Mode = "Lower_Discrete" Then


                    cb_IsBlank.SelectedItem = ObjParent.m_IsLower_Discrete_Mode

                ElseIf Mode = "Lower_NA" Then


                    cb_IsBlank.SelectedItem = ObjParent.m_IsLower_NA_Mode

                ElseIf Mode = "Upper_Continuous" Then


                    cb_IsBlank.SelectedItem = ObjParent.m_IsUpper_Continuous_Mode

                ElseIf Mode = "Upper_Combo" Then

                    cb_IsBlank.SelectedItem = ObjParent.m_IsUpper_Combo_Mode

                ElseIf Mode = "Upper_Discrete" Then

                    cb_IsBlank.SelectedItem = ObjParent.m_IsUpper_Discrete_Mode

                ElseIf Mode = "Upper_NA" Then


                    cb_IsBlank.SelectedItem = ObjParent.m_IsUpper_NA_Mode

                ElseIf Mode = "Diag_Continuous" Then


                    cb_IsBlank.SelectedItem = ObjParent.m_IsDiag_Continuous_Mode

                ElseIf Mode = "Diag_Discrete" Then

                    cb_IsBlank.SelectedItem = ObjParent.m_IsDiag_Discrete_Mode

                ElseIf Mode = "Diag_NA" Then

                    cb_IsBlank.SelectedItem = ObjParent.m_IsDiag_NA_Mode

                End If
                ' Runs after the selection so the editor's visibility matches the stored choice.
                RefreshPanel()

                FirstLoad = False

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Plot is untyped and its Text is read late-bound; any other object keeps the current plot,
    ''' but the panel is still refreshed.
    ''' </summary>
    Public Sub LoadPlot(Plot)

        Try
            If IsNothing(Plot) = False Then
                If Plot.Text = "Plot" Then
                    CurrentPlot = Plot
                End If
            End If
            RefreshPanel()
        Catch ex As Exception
        End Try

    End Sub

    Public Sub RefreshPanel()
        Try
            lst_PlotObjects.ItemsSource = Nothing
            If IsNothing(CurrentPlot) = False Then
                lst_PlotObjects.ItemsSource = Nothing
                lst_PlotObjects.ItemsSource = CurrentPlot.Objects

                ' Swaps in an empty Border, so any property editor shown for an earlier object is
                ' dropped whenever the plot is rebound.
                cProperties.Child = New Border
            End If

            ' SelectedItem is Nothing when no choice is selected, which does not equal "Custom
            ' Plot", so the editor parts are collapsed.
            If cb_IsBlank.SelectedItem = "Custom Plot" Then
                lst_PlotObjects.Visibility = Visibility.Visible
                cProperties.Visibility = Visibility.Visible
                grd_splitter.Visibility = Visibility.Visible
            Else
                lst_PlotObjects.Visibility = Visibility.Collapsed
                cProperties.Visibility = Visibility.Collapsed
                grd_splitter.Visibility = Visibility.Collapsed
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
