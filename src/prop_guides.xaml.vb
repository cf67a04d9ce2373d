''' <summary>
''' A WPF property panel for a guides object: two combo boxes edit its AES and guide_Mode strings,
''' and a child panel in grd_content edits the settings of the current guide type. On the first
''' Loaded event it maps both strings to combo indices, then builds the child panel. FirstLoad stays
''' True until then, so both selection handlers ignore the indices set during loading. A type change
''' asks for confirmation when a legend or colourbar is active, then replaces guide_obj with a fresh
''' object of the new type. If the user declines, the old selection is restored. CurrentObject must
''' be set before the panel loads.
''' </summary>
Public Class prop_guides
    Public CurrentObject As DataClass.guides

    ''' <summary>
    ''' Also keeps later Loaded events, which WPF can raise again when the panel is re-added, from
    ''' resetting the combos.
    ''' </summary>
    Dim FirstLoad As Boolean = True

    Private Sub prop_guides_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If FirstLoad = True Then

            ' An AES value outside these seven leaves cb_Scale at its current selection.
            If CurrentObject.AES = "alpha" Then
                cb_Scale.SelectedIndex = 0
            ElseIf CurrentObject.AES = "colour" Then
                cb_Scale.SelectedIndex = 1
            ElseIf CurrentObject.AES = "fill" Then
                cb_Scale.SelectedIndex = 2
            ElseIf CurrentObject.AES = "size" Then
                cb_Scale.SelectedIndex = 3
            ElseIf CurrentObject.AES = "stroke" Then
                cb_Scale.SelectedIndex = 4
            ElseIf CurrentObject.AES = "shape" Then
                cb_Scale.SelectedIndex = 5
            ElseIf CurrentObject.AES = "linetype" Then
                cb_Scale.SelectedIndex = 6
            End If

            If CurrentObject.guide_Mode = "legend" Then
                cb_Type.SelectedIndex = 0
            ElseIf CurrentObject.guide_Mode = "colourbar" Then
                cb_Type.SelectedIndex = 1
            ElseIf CurrentObject.guide_Mode = "none" Then
                cb_Type.SelectedIndex = 2
            End If

            LoadContent()
            FirstLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Clearing first keeps at most one child panel in the grid; a mode of "none", or any
    ''' unrecognised mode, leaves it empty.
    ''' </summary>
    Sub LoadContent()
        grd_content.Children.Clear()
        If CurrentObject.guide_Mode <> "none" Then
            If CurrentObject.guide_Mode = "legend" Then
                Dim tPanel As New prop_guide_legend
                tPanel.CurrentObject = CurrentObject.guide_obj
                grd_content.Children.Add(tPanel)
                ' Load runs only after the child's CurrentObject is assigned and the child is in
                ' the grid.
                tPanel.Load()
            ElseIf CurrentObject.guide_Mode = "colourbar" Then
                Dim tPanel As New prop_guide_colourbar
                tPanel.CurrentObject = CurrentObject.guide_obj
                grd_content.Children.Add(tPanel)
                tPanel.Load()
            End If
        End If

    End Sub

    Private Sub cb_Scale_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            If cb_Scale.SelectedIndex = 0 Then
                CurrentObject.AES = "alpha"
            ElseIf cb_Scale.SelectedIndex = 1 Then
                CurrentObject.AES = "colour"
            ElseIf cb_Scale.SelectedIndex = 2 Then
                CurrentObject.AES = "fill"
            ElseIf cb_Scale.SelectedIndex = 3 Then
                CurrentObject.AES = "size"
            ElseIf cb_Scale.SelectedIndex = 4 Then
                CurrentObject.AES = "stroke"
            ElseIf cb_Scale.SelectedIndex = 5 Then
                CurrentObject.AES = "shape"
            ElseIf cb_Scale.SelectedIndex = 6 Then
                CurrentObject.AES = "linetype"
            End If
        End If

    End Sub

    Private Sub cb_Type_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If FirstLoad = False Then
            Dim yn As MessageBoxResult = MessageBoxResult.Yes
            ' The default of Yes skips the prompt when the mode is empty or "none", since that
            ' guide has no settings to lose.
            If CurrentObject.guide_Mode <> "" And CurrentObject.guide_Mode <> "none" Then
                yn = MessageBox.Show(
                    "Can you really change guide type?" & vbCrLf &
                    "(If you change this property, you lost all settings that are defined in current guide type.)",
                    "Warning", MessageBoxButton.YesNo, MessageBoxImage.Exclamation)

            End If

            If yn = MessageBoxResult.Yes Then
                If cb_Type.SelectedIndex = 0 Then
                    CurrentObject.guide_Mode = "legend"
                    ' A fresh object is created, so settings from the previous guide type are
                    ' dropped.
                    CurrentObject.guide_obj = New DataClass.guide_legend
                ElseIf cb_Type.SelectedIndex = 1 Then
                    CurrentObject.guide_Mode = "colourbar"
                    CurrentObject.guide_obj = New DataClass.guide_colourbar
                ElseIf cb_Type.SelectedIndex = 2 Then
                    CurrentObject.guide_Mode = "none"
                    CurrentObject.guide_obj = New DataClass.guide_none
                End If
                LoadContent()
            Else
                ' FirstLoad stops the reverted selection from asking again.
                FirstLoad = True
                Select Case True
                    ' The last removed item's text selects the index to restore. For example, text
                    ' containing "colourbar" fails this case and matches the next, setting index
                    ' 1.
                    Case e.RemovedItems(e.RemovedItems.Count - 1).ToString.Contains("legend")
                        cb_Type.SelectedIndex = 0
                    Case e.RemovedItems(e.RemovedItems.Count - 1).ToString.Contains("colourbar")
                        cb_Type.SelectedIndex = 1
                    Case e.RemovedItems(e.RemovedItems.Count - 1).ToString.Contains("none")
                        cb_Type.SelectedIndex = 2

                End Select
                FirstLoad = False
                ' guide_obj was not replaced on this path, so the child panel is rebuilt from the
                ' same object.
                LoadContent()
            End If
        End If
    End Sub
End Class
