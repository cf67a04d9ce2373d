''' <summary>
''' Property panel that edits one DataClass.Plot. The Loaded handler copies the plot's values into
''' the controls and fills the column and option pickers from the application's dataset list. It
''' also shows or collapses the background-map and interactive sections to match the plot's flags.
''' After that, each change handler writes its control's value straight back into CurrentPlot, so
''' there is no separate save step. Column pickers insert a column into their paired text box,
''' appending when Right Shift is held, and then reset to no selection. The firstLoad flag keeps
''' most handlers quiet while the first load sets controls in code, and the map section's show and
''' hide rules are repeated in the load, checkbox and location-mode handlers, so they must change
''' together.
''' </summary>
Public Class prop_Plot
    Private _CurrentPlot As DataClass.Plot
    ''' <summary>
    ''' The plot whose settings this panel edits. It must be assigned before the control loads,
    ''' because the Loaded handler reads it throughout and the change handlers write into it
    ''' directly with no null check.
    ''' </summary>
    Public Property CurrentPlot As DataClass.Plot
        Get
            Return _CurrentPlot
        End Get
        Set(ByVal value As DataClass.Plot)
            _CurrentPlot = value
        End Set
    End Property
    ''' <summary>
    ''' True only during the first pass of prop_Plot_Loaded. Guarded handlers return early while it
    ''' is True, so selections and checks made in code during loading neither write back into
    ''' CurrentPlot nor re-run layout logic. Handlers without the guard, such as the TextChanged
    ''' handlers for txt_X, txt_Group or the opts fields, still run during loading and simply write
    ''' the loaded values back.
    ''' </summary>
    Private firstLoad As Boolean = True


#Region ""
#Region "Loads"
    ''' <summary>
    ''' Copies CurrentPlot into the controls in a fixed order: dataset names, then the
    ''' background-map section, then data and aesthetic fields, then interactive fields and column
    ''' pickers. After those come the highlight colours, the option lists, the checkboxes and
    ''' finally the interactive section's visibility. Any exception stops the remaining steps and is
    ''' discarded by the empty Catch.
    ''' </summary>
    Private Sub prop_Plot_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        Try
            'Load Datasets and select Dataset
            Dim datasets As New List(Of String)
            ' Only the dataset names go into cb_Data; the dataset objects stay in
            ' My.Application.lst_DataSets and are looked up again by name whenever columns are
            ' needed.
            For p As Integer = 0 To My.Application.lst_DataSets.Count - 1
                datasets.Add(My.Application.lst_DataSets(p).Name)
            Next
            cb_Data.ItemsSource = datasets

            'define background-map options
            If CurrentPlot.IsBackgroundMap = True Then
                ' Both branches of this If set the same map values (zoom, auto zoom, map type,
                ' location mode, coordinates, bw colour) so they are already in place if the
                ' checkbox is ticked later; the branches differ mainly in which controls are
                ' visible.
                chb_IsBackgroundMap.IsChecked = True
                lbl_DefinelocationBy.Visibility = Visibility.Visible
                cb_DefineLocationBy.Visibility = Visibility.Visible
                lbl_Zoom.Visibility = Visibility.Visible
                up_Zoom.Visibility = Visibility.Visible
                chbBwColor.Visibility = Visibility.Visible
                ' lbl_Zoom is a checkbox meaning manual zoom. Checked pairs with AutoZoom False
                ' and up_Zoom enabled, and unchecked pairs with AutoZoom True and up_Zoom
                ' disabled. The lbl_Zoom handlers keep the same pairing.
                If CurrentPlot.AutoZoom = True Then
                    up_Zoom.IsEnabled = False
                    lbl_Zoom.IsChecked = False
                Else
                    up_Zoom.IsEnabled = True
                    lbl_Zoom.IsChecked = True
                End If
                up_Zoom.Value = CurrentPlot.Zoom
                lbl_MapType.Visibility = Visibility.Visible
                ' Map-type strings map to cb_MapType positions 0 to 7. The same order appears in
                ' the other branch, in chb_IsBackgroundMap_Checked and, reversed, in
                ' cb_MapType_SelectionChanged, so all four must match the combo box's item order.
                ' A value matching none of the eight strings leaves the current selection as it
                ' was.
                If CurrentPlot.MapType = "stamen terrain" Then : cb_MapType.SelectedIndex = 0
                ElseIf CurrentPlot.MapType = "stamen toner" Then : cb_MapType.SelectedIndex = 1
                ElseIf CurrentPlot.MapType = "stamen watercolor" Then : cb_MapType.SelectedIndex = 2
                ElseIf CurrentPlot.MapType = "stamen roadmap" Then : cb_MapType.SelectedIndex = 3
                ElseIf CurrentPlot.MapType = "google terrain" Then : cb_MapType.SelectedIndex = 4
                ElseIf CurrentPlot.MapType = "google satellite" Then : cb_MapType.SelectedIndex = 5
                ElseIf CurrentPlot.MapType = "google hybrid" Then : cb_MapType.SelectedIndex = 6
                ElseIf CurrentPlot.MapType = "open street map" Then : cb_MapType.SelectedIndex = 7
                End If
                cb_MapType.Visibility = Visibility.Visible

                ' The stored location mode picks the cb_DefineLocationBy index and which inputs
                ' show. Index 0 shows the address box alone, index 1 one lat/lon pair and index 2
                ' two pairs. btn_GetLocation shows only for the two coordinate modes, and an
                ' unrecognised mode string leaves all of these controls unchanged.
                If CurrentPlot.LocationDefinition = "Location / Adress" Then
                    btn_GetLocation.Visibility = Visibility.Collapsed
                    cb_DefineLocationBy.SelectedIndex = 0
                    lbl_LocationAdress.Visibility = Visibility.Visible
                    txt_LoationAdress.Visibility = Visibility.Visible
                    lbl_Lat.Visibility = Visibility.Collapsed
                    lbl_Lat2.Visibility = Visibility.Collapsed
                    lbl_Lon.Visibility = Visibility.Collapsed
                    lbl_Lon2.Visibility = Visibility.Collapsed
                    txt_Lat.Visibility = Visibility.Collapsed
                    txt_Lat2.Visibility = Visibility.Collapsed
                    txt_Lon.Visibility = Visibility.Collapsed
                    txt_Lon2.Visibility = Visibility.Collapsed
                ElseIf CurrentPlot.LocationDefinition = "Lat / Long" Then
                    cb_DefineLocationBy.SelectedIndex = 1
                    btn_GetLocation.Visibility = Visibility.Visible
                    lbl_LocationAdress.Visibility = Visibility.Collapsed
                    txt_LoationAdress.Visibility = Visibility.Collapsed
                    lbl_Lat.Visibility = Visibility.Visible
                    lbl_Lat2.Visibility = Visibility.Collapsed
                    lbl_Lon.Visibility = Visibility.Visible
                    lbl_Lon2.Visibility = Visibility.Collapsed
                    txt_Lat.Visibility = Visibility.Visible
                    txt_Lat2.Visibility = Visibility.Collapsed
                    txt_Lon.Visibility = Visibility.Visible
                    txt_Lon2.Visibility = Visibility.Collapsed
                ElseIf CurrentPlot.LocationDefinition = "Bounding Box" Then
                    cb_DefineLocationBy.SelectedIndex = 2
                    btn_GetLocation.Visibility = Visibility.Visible
                    lbl_LocationAdress.Visibility = Visibility.Collapsed
                    txt_LoationAdress.Visibility = Visibility.Collapsed
                    lbl_Lat.Visibility = Visibility.Visible
                    lbl_Lat2.Visibility = Visibility.Visible
                    lbl_Lon.Visibility = Visibility.Visible
                    lbl_Lon2.Visibility = Visibility.Visible
                    txt_Lat.Visibility = Visibility.Visible
                    txt_Lat2.Visibility = Visibility.Visible
                    txt_Lon.Visibility = Visibility.Visible
                    txt_Lon2.Visibility = Visibility.Visible
                End If
                ' All five location values are filled whatever the mode, so switching mode later
                ' reveals values that are already present.
                txt_LoationAdress.Text = CurrentPlot.LocationAdress
                txt_Lat.Text = CurrentPlot.Lat
                txt_Lat2.Text = CurrentPlot.Lat2
                txt_Lon.Text = CurrentPlot.Lon
                txt_Lon2.Text = CurrentPlot.Lon2
                If CurrentPlot.bwColor = True Then
                    chbBwColor.IsChecked = True
                Else
                    chbBwColor.IsChecked = False
                End If
            Else
                btn_GetLocation.Visibility = Visibility.Collapsed

                chb_IsBackgroundMap.IsChecked = False
                up_Zoom.Value = CurrentPlot.Zoom
                lbl_MapType.Visibility = Visibility.Collapsed
                cb_MapType.Visibility = Visibility.Collapsed
                If CurrentPlot.MapType = "stamen terrain" Then : cb_MapType.SelectedIndex = 0
                ElseIf CurrentPlot.MapType = "stamen toner" Then : cb_MapType.SelectedIndex = 1
                ElseIf CurrentPlot.MapType = "stamen watercolor" Then : cb_MapType.SelectedIndex = 2
                ElseIf CurrentPlot.MapType = "stamen roadmap" Then : cb_MapType.SelectedIndex = 3
                ElseIf CurrentPlot.MapType = "google terrain" Then : cb_MapType.SelectedIndex = 4
                ElseIf CurrentPlot.MapType = "google satellite" Then : cb_MapType.SelectedIndex = 5
                ElseIf CurrentPlot.MapType = "google hybrid" Then : cb_MapType.SelectedIndex = 6
                ElseIf CurrentPlot.MapType = "open street map" Then : cb_MapType.SelectedIndex = 7
                End If
                If CurrentPlot.LocationDefinition = "Location / Adress" Then
                    cb_DefineLocationBy.SelectedIndex = 0
                ElseIf CurrentPlot.LocationDefinition = "Lat / Long" Then
                    cb_DefineLocationBy.SelectedIndex = 1
                ElseIf CurrentPlot.LocationDefinition = "Bounding Box" Then
                    cb_DefineLocationBy.SelectedIndex = 2
                End If

                ' With no background map every location input is collapsed whatever mode is
                ' stored; the mode index set just above still makes the combo box show the stored
                ' mode once it is revealed.
                lbl_LocationAdress.Visibility = Visibility.Collapsed
                txt_LoationAdress.Visibility = Visibility.Collapsed
                lbl_Lat.Visibility = Visibility.Collapsed
                lbl_Lat2.Visibility = Visibility.Collapsed
                lbl_Lon.Visibility = Visibility.Collapsed
                lbl_Lon2.Visibility = Visibility.Collapsed
                txt_Lat.Visibility = Visibility.Collapsed
                txt_Lat2.Visibility = Visibility.Collapsed
                txt_Lon.Visibility = Visibility.Collapsed
                txt_Lon2.Visibility = Visibility.Collapsed
                txt_LoationAdress.Text = CurrentPlot.LocationAdress
                txt_Lat.Text = CurrentPlot.Lat
                txt_Lat2.Text = CurrentPlot.Lat2
                txt_Lon.Text = CurrentPlot.Lon
                txt_Lon2.Text = CurrentPlot.Lon2
                lbl_DefinelocationBy.Visibility = Visibility.Collapsed
                lbl_Zoom.Visibility = Visibility.Collapsed
                cb_DefineLocationBy.Visibility = Visibility.Collapsed
                up_Zoom.Visibility = Visibility.Collapsed
                If CurrentPlot.AutoZoom = True Then
                    up_Zoom.IsEnabled = False
                    lbl_Zoom.IsChecked = False
                Else
                    up_Zoom.IsEnabled = True
                    lbl_Zoom.IsChecked = True
                End If
                chbBwColor.Visibility = Visibility.Collapsed
                If CurrentPlot.bwColor = True Then
                    chbBwColor.IsChecked = True
                Else
                    chbBwColor.IsChecked = False
                End If
            End If

            'General Data and Aesthetics
            txt_Data.txt_T.Text = CurrentPlot.Data
            ' txt_Data, txt_Alpha, txt_Colour, txt_Fill and txt_Size are composite controls: their
            ' text is set through the inner txt_T box, and Obj is handed the plot itself.
            txt_Data.Obj = CurrentPlot
            ' Setting these texts fires their TextChanged handlers, which have no firstLoad guard
            ' and write the same values back into CurrentPlot; the interactive text boxes below
            ' behave the same way.
            txt_X.Text = CurrentPlot.x
            txt_Y.Text = CurrentPlot.y
            txt_Group.Text = CurrentPlot.Group
            txt_Alpha.Obj = CurrentPlot
            txt_Alpha.txt_T.Text = CurrentPlot.Alpha
            txt_Colour.Obj = CurrentPlot
            txt_Colour.txt_T.Text = CurrentPlot.Colour
            txt_Fill.Obj = CurrentPlot
            txt_Fill.txt_T.Text = CurrentPlot.Fill
            txt_Size.Obj = CurrentPlot
            txt_Size.txt_T.Text = CurrentPlot.Size
            'Interactive Options
            txt_frame.Text = CurrentPlot.iFrame
            txt_Text.Text = CurrentPlot.iText
            txt_ids.Text = CurrentPlot.iIds
            txt_tooltip.Text = CurrentPlot.tooltip

            'Load the columns of the dataset
            For p As Integer = 0 To My.Application.lst_DataSets.Count - 1
                ' Finds the dataset whose name equals CurrentPlot.Data and offers its columns in
                ' every column picker. If no name matches, or the match has no Columns, the
                ' pickers keep whatever ItemsSource they had before.
                If My.Application.lst_DataSets(p).Name = CurrentPlot.Data Then
                    If IsNothing(My.Application.lst_DataSets(p).Columns) Then Exit For
                    ' One list is built and shared by all ten pickers; nothing here changes it
                    ' after it is built. Each ItemsSource is cleared before reassigning so the
                    ' picker drops its old items.
                    Dim columns As New List(Of String)
                    For o As Integer = 0 To My.Application.lst_DataSets(p).Columns.Count - 1
                        columns.Add(My.Application.lst_DataSets(p).Columns(o))
                    Next
                    'Refreshes and populates columns to selector controls (namely comboboxes)
                    cb_X.ItemsSource = Nothing : cb_X.ItemsSource = columns
                    cb_Y.ItemsSource = Nothing : cb_Y.ItemsSource = columns
                    cb_Alpha.ItemsSource = Nothing : cb_Alpha.ItemsSource = columns
                    cb_Colour.ItemsSource = Nothing : cb_Colour.ItemsSource = columns
                    cb_Fill.ItemsSource = Nothing : cb_Fill.ItemsSource = columns
                    cb_Size.ItemsSource = Nothing : cb_Size.ItemsSource = columns
                    cb_Group.ItemsSource = Nothing : cb_Group.ItemsSource = columns
                    cb_frame.ItemsSource = Nothing : cb_frame.ItemsSource = columns
                    cb_Text.ItemsSource = Nothing : cb_Text.ItemsSource = columns
                    cb_ids.ItemsSource = Nothing : cb_ids.ItemsSource = columns

                    ' Exit For stops at the first matching name, so when two datasets share a name
                    ' only the first one's columns are offered.
                    Exit For
                End If
            Next

            'Highlight selected controls
            txt_X.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            ' The main mapping fields are all painted one fixed highlight colour; each line builds
            ' its own brush from the same hex string, so changing the colour means changing every
            ' line.
            txt_Y.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            txt_Alpha.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            txt_Colour.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            txt_Fill.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            txt_Size.txt_T.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            txt_Group.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            txt_frame.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            txt_Text.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))
            txt_ids.Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFE5EDFD"), Color))

            'Populates combo box with aesthetics
            Dim tempTooltippList As New List(Of String)
            ' Aesthetic names offered by cb_tooltip. The 35 entries are sorted before binding so
            ' the picker lists them alphabetically, and cb_tooltip_SelectionChanged quotes the
            ' chosen name into the tooltip expression.
            tempTooltippList.Add("x") : tempTooltippList.Add("xend") : tempTooltippList.Add("xmax") : tempTooltippList.Add("xmin")
            tempTooltippList.Add("y") : tempTooltippList.Add("yend") : tempTooltippList.Add("ymax") : tempTooltippList.Add("ymin")
            tempTooltippList.Add("z") : tempTooltippList.Add("xintercept") : tempTooltippList.Add("yintercept")
            tempTooltippList.Add("slope") : tempTooltippList.Add("intercept") : tempTooltippList.Add("lower")
            tempTooltippList.Add("middle") : tempTooltippList.Add("upper") : tempTooltippList.Add("alpha")
            tempTooltippList.Add("colour") : tempTooltippList.Add("fill") : tempTooltippList.Add("size")
            tempTooltippList.Add("stroke") : tempTooltippList.Add("lineheight") : tempTooltippList.Add("shape")
            tempTooltippList.Add("linetype") : tempTooltippList.Add("family") : tempTooltippList.Add("fontface")
            tempTooltippList.Add("hjust") : tempTooltippList.Add("vjust") : tempTooltippList.Add("angle")

            tempTooltippList.Add("weight") : tempTooltippList.Add("width") : tempTooltippList.Add("radius")
            tempTooltippList.Add("text") : tempTooltippList.Add("frame") : tempTooltippList.Add("ids")
            tempTooltippList.Sort()
            cb_tooltip.ItemsSource = tempTooltippList
            Dim tempModes As New List(Of String)
            tempModes.Add("immediate") : tempModes.Add("next") : tempModes.Add("afterall")
            ' 36 easing names: nine base curves, each also in -in, -out and -in-out forms. Both
            ' this list and the three modes are sorted before binding, so the display order is
            ' alphabetical, not insertion order.
            Dim tempEasing As New List(Of String)
            tempEasing.Add("linear") : tempEasing.Add("quad") : tempEasing.Add("cubic") : tempEasing.Add("sin") : tempEasing.Add("exp")
            tempEasing.Add("circle") : tempEasing.Add("elastic") : tempEasing.Add("back") : tempEasing.Add("bounce")
            tempEasing.Add("linear-in") : tempEasing.Add("quad-in") : tempEasing.Add("cubic-in") : tempEasing.Add("sin-in")
            tempEasing.Add("exp-in") : tempEasing.Add("circle-in") : tempEasing.Add("elastic-in") : tempEasing.Add("back-in")
            tempEasing.Add("bounce-in") : tempEasing.Add("linear-out") : tempEasing.Add("quad-out") : tempEasing.Add("cubic-out")
            tempEasing.Add("sin-out") : tempEasing.Add("exp-out") : tempEasing.Add("circle-out") : tempEasing.Add("elastic-out")
            tempEasing.Add("back-out") : tempEasing.Add("bounce-out") : tempEasing.Add("linear-in-out") : tempEasing.Add("quad-in-out")
            tempEasing.Add("cubic-in-out") : tempEasing.Add("sin-in-out") : tempEasing.Add("exp-in-out") : tempEasing.Add("circle-in-out")
            tempEasing.Add("elastic-in-out") : tempEasing.Add("back-in-out") : tempEasing.Add("bounce-in-out")
            tempEasing.Sort()
            tempModes.Sort()
            'Set sources of easing&mode combo boxes
            txt_opts_easing.ItemsSource = tempEasing
            txt_opts_mode.ItemsSource = tempModes
            ' Setting SelectedItem fires the easing and mode SelectionChanged handlers, which have
            ' no firstLoad guard and store the selected item back into CurrentPlot. A stored value
            ' that is not in the list is not selected.
            txt_opts_easing.SelectedItem = CurrentPlot.opts_easing
            txt_opts_mode.SelectedItem = CurrentPlot.opts_mode
            txt_opts_frame.Text = CurrentPlot.opts_frame
            txt_opts_transitions.Text = CurrentPlot.opts_transition

            'Set redraw and dynamic ticks checboxes
            If CurrentPlot.opts_redraw = True Then
                chb_opts_redraw.IsChecked = True
            Else
                chb_opts_redraw.IsChecked = False
            End If
            If CurrentPlot.dynamicTicks = True Then
                chb_DynamicTicks.IsChecked = True
            Else
                chb_DynamicTicks.IsChecked = False
            End If

            'set interactive checkbox and thus all other interactive controls
            If CurrentPlot.IsInteractive = True Then
                chb_IsInteractive.IsChecked = True
            Else
                chb_IsInteractive.IsChecked = False
            End If
            ' Setting IsChecked to the value it already has raises neither Checked nor Unchecked,
            ' so the interactive visibility is applied explicitly here instead of relying on those
            ' handlers.
            SetInteractiveControlsVisibility()
            ' firstLoad is cleared only after every step above has run. If an exception leaves the
            ' Try early it stays True, and the guarded handlers keep ignoring input. Later Loaded
            ' events run with firstLoad False, so their changes in code also pass through the
            ' handlers.
            If firstLoad = True Then : firstLoad = False
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "X / Y"
    ''' <summary>
    ''' Picking a dataset puts its name in txt_Data and reloads every column picker from that
    ''' dataset's columns. The selection is then reset to -1 so the same dataset can be picked
    ''' again. That reset re-enters this handler, and the &lt;= -1 check makes it exit at once.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If firstLoad = False Then
                If cb_Data.SelectedIndex <= -1 Then Exit Sub
                txt_Data.txt_T.Text = cb_Data.SelectedItem

                'Find the correct dataset
                Dim columns As New List(Of String)
                For p As Integer = 0 To My.Application.lst_DataSets.Count - 1
                    If My.Application.lst_DataSets(p).Name = cb_Data.SelectedItem Then
                        ' A dataset without Columns leaves the pickers on their previous lists
                        ' even though txt_Data already shows the new name.
                        If IsNothing(My.Application.lst_DataSets(p).Columns) Then Exit For
                        For o As Integer = 0 To My.Application.lst_DataSets(p).Columns.Count - 1
                            columns.Add(My.Application.lst_DataSets(p).Columns(o))
                        Next

                        'Refreshes and populates columns to selector controls (namely comboboxes)
                        cb_X.ItemsSource = Nothing : cb_X.ItemsSource = columns
                        cb_Y.ItemsSource = Nothing : cb_Y.ItemsSource = columns
                        cb_Alpha.ItemsSource = Nothing : cb_Alpha.ItemsSource = columns
                        cb_Colour.ItemsSource = Nothing : cb_Colour.ItemsSource = columns
                        cb_Fill.ItemsSource = Nothing : cb_Fill.ItemsSource = columns
                        cb_Size.ItemsSource = Nothing : cb_Size.ItemsSource = columns
                        cb_Group.ItemsSource = Nothing : cb_Group.ItemsSource = columns
                        cb_ids.ItemsSource = Nothing : cb_ids.ItemsSource = columns
                        cb_frame.ItemsSource = Nothing : cb_frame.ItemsSource = columns
                        cb_Text.ItemsSource = Nothing : cb_Text.ItemsSource = columns

                        Exit For
                    End If
                Next

                'Resets selection index
                cb_Data.SelectedIndex = -1
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Inserts the chosen column into txt_X. With Right Shift held it is appended with no
    ''' separator; otherwise it replaces the text. For example, txt_X holding a and column b picked
    ''' with Right Shift gives ab. Only the right Shift key is checked. Resetting SelectedIndex to
    ''' -1 re-enters this handler, where the guard exits at once.
    ''' </summary>
    Private Sub cb_X_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If firstLoad = False Then
                If cb_X.SelectedIndex <= -1 Then Exit Sub

                'adds object to the x text
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_X.Text = txt_X.Text & cb_X.SelectedItem
                Else
                    txt_X.Text = cb_X.SelectedItem
                End If

                'Resets selection index
                cb_X.SelectedIndex = -1
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same insert-then-reset pattern as cb_X_SelectionChanged, applied to txt_Y.
    ''' </summary>
    Private Sub cb_Y_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If firstLoad = False Then
                If cb_Y.SelectedIndex <= -1 Then Exit Sub

                'adds object to the y text
                If Keyboard.IsKeyDown(Key.RightShift) Then
                    txt_Y.Text = txt_Y.Text & cb_Y.SelectedItem
                Else
                    txt_Y.Text = cb_Y.SelectedItem
                End If

                'Resets selection index
                cb_Y.SelectedIndex = -1
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs on every keystroke and also while loading, since it has no firstLoad guard, so
    ''' CurrentPlot.x always mirrors the box text.
    ''' </summary>
    Private Sub txt_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.x = txt_X.Text
    End Sub
    Private Sub txt_Y_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.y = txt_Y.Text
    End Sub


#End Region

#Region "IsBackgroundMap Checkboxes"
    ''' <summary>
    ''' Ticking the map checkbox records IsBackgroundMap and rebuilds the map layout from
    ''' CurrentPlot, repeating the visible branch of the Loaded handler. Values are read from the
    ''' plot rather than kept from the controls, so the plot stays the source of truth.
    ''' </summary>
    Private Sub chb_IsBackgroundMap_Checked(sender As Object, e As RoutedEventArgs)
        Try
            If firstLoad = False Then
                CurrentPlot.IsBackgroundMap = True
                lbl_DefinelocationBy.Visibility = Visibility.Visible
                cb_DefineLocationBy.Visibility = Visibility.Visible
                lbl_Zoom.Visibility = Visibility.Visible
                up_Zoom.Visibility = Visibility.Visible
                chbBwColor.Visibility = Visibility.Visible
                ' Setting up_Zoom.Value here fires up_Zoom_ValueChanged, which stores the same
                ' value back because firstLoad is already False.
                up_Zoom.Value = CurrentPlot.Zoom
                If CurrentPlot.AutoZoom = True Then
                    up_Zoom.IsEnabled = False : lbl_Zoom.IsChecked = False
                Else
                    up_Zoom.IsEnabled = True : lbl_Zoom.IsChecked = True
                End If
                lbl_MapType.Visibility = Visibility.Visible
                cb_MapType.Visibility = Visibility.Visible
                If CurrentPlot.MapType = "stamen terrain" Then : cb_MapType.SelectedIndex = 0
                ElseIf CurrentPlot.MapType = "stamen toner" Then : cb_MapType.SelectedIndex = 1
                ElseIf CurrentPlot.MapType = "stamen watercolor" Then : cb_MapType.SelectedIndex = 2
                ElseIf CurrentPlot.MapType = "stamen roadmap" Then : cb_MapType.SelectedIndex = 3
                ElseIf CurrentPlot.MapType = "google terrain" Then : cb_MapType.SelectedIndex = 4
                ElseIf CurrentPlot.MapType = "google satellite" Then : cb_MapType.SelectedIndex = 5
                ElseIf CurrentPlot.MapType = "google hybrid" Then : cb_MapType.SelectedIndex = 6
                ElseIf CurrentPlot.MapType = "open street map" Then : cb_MapType.SelectedIndex = 7
                End If
                If CurrentPlot.LocationDefinition = "Location / Adress" Then
                    cb_DefineLocationBy.SelectedIndex = 0
                    btn_GetLocation.Visibility = Visibility.Collapsed
                    lbl_LocationAdress.Visibility = Visibility.Visible
                    txt_LoationAdress.Visibility = Visibility.Visible
                    lbl_Lat.Visibility = Visibility.Collapsed
                    lbl_Lat2.Visibility = Visibility.Collapsed
                    lbl_Lon.Visibility = Visibility.Collapsed
                    lbl_Lon2.Visibility = Visibility.Collapsed
                    txt_Lat.Visibility = Visibility.Collapsed
                    txt_Lat2.Visibility = Visibility.Collapsed
                    txt_Lon.Visibility = Visibility.Collapsed
                    txt_Lon2.Visibility = Visibility.Collapsed
                ElseIf CurrentPlot.LocationDefinition = "Lat / Long" Then
                    cb_DefineLocationBy.SelectedIndex = 1
                    btn_GetLocation.Visibility = Visibility.Visible
                    lbl_LocationAdress.Visibility = Visibility.Collapsed
                    txt_LoationAdress.Visibility = Visibility.Collapsed
                    lbl_Lat.Visibility = Visibility.Visible
                    lbl_Lat2.Visibility = Visibility.Collapsed
                    lbl_Lon.Visibility = Visibility.Visible
                    lbl_Lon2.Visibility = Visibility.Collapsed
                    txt_Lat.Visibility = Visibility.Visible
                    txt_Lat2.Visibility = Visibility.Collapsed
                    txt_Lon.Visibility = Visibility.Visible
                    txt_Lon2.Visibility = Visibility.Collapsed
                ElseIf CurrentPlot.LocationDefinition = "Bounding Box" Then
                    btn_GetLocation.Visibility = Visibility.Visible
                    cb_DefineLocationBy.SelectedIndex = 2
                    lbl_LocationAdress.Visibility = Visibility.Collapsed
                    txt_LoationAdress.Visibility = Visibility.Collapsed
                    lbl_Lat.Visibility = Visibility.Visible
                    lbl_Lat2.Visibility = Visibility.Visible
                    lbl_Lon.Visibility = Visibility.Visible
                    lbl_Lon2.Visibility = Visibility.Visible
                    txt_Lat.Visibility = Visibility.Visible
                    txt_Lat2.Visibility = Visibility.Visible
                    txt_Lon.Visibility = Visibility.Visible
                    txt_Lon2.Visibility = Visibility.Visible
                End If
                txt_LoationAdress.Text = CurrentPlot.LocationAdress
                txt_Lat.Text = CurrentPlot.Lat
                txt_Lat2.Text = CurrentPlot.Lat2
                txt_Lon.Text = CurrentPlot.Lon
                txt_Lon2.Text = CurrentPlot.Lon2
                If CurrentPlot.bwColor = True Then
                    chbBwColor.IsChecked = True
                Else
                    chbBwColor.IsChecked = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Unticking hides the whole map section but leaves the stored map settings on CurrentPlot
    ''' untouched, so ticking again restores them. The guard keeps the Loaded handler's IsChecked =
    ''' False from reaching this code on first load.
    ''' </summary>
    Private Sub chb_IsBackgroundMap_Unchecked(sender As Object, e As RoutedEventArgs)
        Try
            If firstLoad = False Then
                CurrentPlot.IsBackgroundMap = False
                btn_GetLocation.Visibility = Visibility.Collapsed
                lbl_DefinelocationBy.Visibility = Visibility.Collapsed
                cb_DefineLocationBy.Visibility = Visibility.Collapsed
                lbl_Zoom.Visibility = Visibility.Collapsed
                up_Zoom.Visibility = Visibility.Collapsed
                chbBwColor.Visibility = Visibility.Collapsed
                lbl_MapType.Visibility = Visibility.Collapsed
                lbl_LocationAdress.Visibility = Visibility.Collapsed
                txt_LoationAdress.Visibility = Visibility.Collapsed
                lbl_Lat.Visibility = Visibility.Collapsed
                lbl_Lat2.Visibility = Visibility.Collapsed
                lbl_Lon.Visibility = Visibility.Collapsed
                lbl_Lon2.Visibility = Visibility.Collapsed
                txt_Lat.Visibility = Visibility.Collapsed
                txt_Lat2.Visibility = Visibility.Collapsed
                txt_Lon.Visibility = Visibility.Collapsed
                txt_Lon2.Visibility = Visibility.Collapsed
                cb_MapType.Visibility = Visibility.Collapsed
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "IsBackgroundMap Controls"
    ''' <summary>
    ''' Stores the chosen mode as one of three exact strings, which the Loaded and checkbox handlers
    ''' compare against, and shows the matching inputs. Reassigning the same SelectedIndex inside a
    ''' branch does not raise the event again because the value is unchanged. Index -1 or any index
    ''' above 2 matches no branch and changes nothing.
    ''' </summary>
    Private Sub cb_DefineLocationBy_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If firstLoad = False Then
                If cb_DefineLocationBy.SelectedIndex = 0 Then
                    CurrentPlot.LocationDefinition = "Location / Adress"
                    cb_DefineLocationBy.SelectedIndex = 0
                    lbl_LocationAdress.Visibility = Visibility.Visible
                    txt_LoationAdress.Visibility = Visibility.Visible
                    btn_GetLocation.Visibility = Visibility.Collapsed
                    lbl_Lat.Visibility = Visibility.Collapsed
                    lbl_Lat2.Visibility = Visibility.Collapsed
                    lbl_Lon.Visibility = Visibility.Collapsed
                    lbl_Lon2.Visibility = Visibility.Collapsed
                    txt_Lat.Visibility = Visibility.Collapsed
                    txt_Lat2.Visibility = Visibility.Collapsed
                    txt_Lon.Visibility = Visibility.Collapsed
                    txt_Lon2.Visibility = Visibility.Collapsed
                ElseIf cb_DefineLocationBy.SelectedIndex = 1 Then
                    CurrentPlot.LocationDefinition = "Lat / Long"
                    cb_DefineLocationBy.SelectedIndex = 1
                    btn_GetLocation.Visibility = Visibility.Visible
                    lbl_LocationAdress.Visibility = Visibility.Collapsed
                    txt_LoationAdress.Visibility = Visibility.Collapsed
                    lbl_Lat.Visibility = Visibility.Visible
                    lbl_Lat2.Visibility = Visibility.Collapsed
                    lbl_Lon.Visibility = Visibility.Visible
                    lbl_Lon2.Visibility = Visibility.Collapsed
                    txt_Lat.Visibility = Visibility.Visible
                    txt_Lat2.Visibility = Visibility.Collapsed
                    txt_Lon.Visibility = Visibility.Visible
                    txt_Lon2.Visibility = Visibility.Collapsed
                ElseIf cb_DefineLocationBy.SelectedIndex = 2 Then
                    CurrentPlot.LocationDefinition = "Bounding Box"
                    cb_DefineLocationBy.SelectedIndex = 2
                    btn_GetLocation.Visibility = Visibility.Visible
                    lbl_LocationAdress.Visibility = Visibility.Collapsed
                    txt_LoationAdress.Visibility = Visibility.Collapsed
                    lbl_Lat.Visibility = Visibility.Visible
                    lbl_Lat2.Visibility = Visibility.Visible
                    lbl_Lon.Visibility = Visibility.Visible
                    lbl_Lon2.Visibility = Visibility.Visible
                    txt_Lat.Visibility = Visibility.Visible
                    txt_Lat2.Visibility = Visibility.Visible
                    txt_Lon.Visibility = Visibility.Visible
                    txt_Lon2.Visibility = Visibility.Visible
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The address is stored only after the first load; during it the box is being filled from
    ''' CurrentPlot anyway.
    ''' </summary>
    Private Sub txt_LoationAdress_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then
            CurrentPlot.LocationAdress = txt_LoationAdress.Text
        End If
    End Sub
    ''' <summary>
    ''' TryParse writes its result into CurrentPlot.Lat through Visual Basic's copy-back for
    ''' properties passed ByRef. Text that fails to parse, including an empty box, therefore stores
    ''' 0. Parsing uses the current culture, so 12.5 parses as 12.5 only where the period is the
    ''' decimal separator.
    ''' </summary>
    Private Sub txt_Lat_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then Double.TryParse(txt_Lat.Text, CurrentPlot.Lat)
    End Sub
    ''' <summary>
    ''' Same parse-or-zero rule as txt_Lat_TextChanged, for the first longitude.
    ''' </summary>
    Private Sub txt_Lon_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then Double.TryParse(txt_Lon.Text, CurrentPlot.Lon)
    End Sub
    ''' <summary>
    ''' Same parse-or-zero rule, for the second latitude used by the bounding box.
    ''' </summary>
    Private Sub txt_Lat2_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then Double.TryParse(txt_Lat2.Text, CurrentPlot.Lat2)
    End Sub
    ''' <summary>
    ''' Same parse-or-zero rule, for the second longitude used by the bounding box.
    ''' </summary>
    Private Sub txt_Lon2_TextChanged(sender As Object, e As TextChangedEventArgs)
        If firstLoad = False Then Double.TryParse(txt_Lon2.Text, CurrentPlot.Lon2)
    End Sub
    ''' <summary>
    ''' Inverse of the index table used when loading: positions 0 to 7 become the stored map-type
    ''' strings. Any other index, including -1, leaves MapType unchanged.
    ''' </summary>
    Private Sub cb_MapType_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If firstLoad = False Then
                If cb_MapType.SelectedIndex = 0 Then : CurrentPlot.MapType = "stamen terrain"
                ElseIf cb_MapType.SelectedIndex = 1 Then : CurrentPlot.MapType = "stamen toner"
                ElseIf cb_MapType.SelectedIndex = 2 Then : CurrentPlot.MapType = "stamen watercolor"
                ElseIf cb_MapType.SelectedIndex = 3 Then : CurrentPlot.MapType = "stamen roadmap"
                ElseIf cb_MapType.SelectedIndex = 4 Then : CurrentPlot.MapType = "google terrain"
                ElseIf cb_MapType.SelectedIndex = 5 Then : CurrentPlot.MapType = "google satellite"
                ElseIf cb_MapType.SelectedIndex = 6 Then : CurrentPlot.MapType = "google hybrid"
                ElseIf cb_MapType.SelectedIndex = 7 Then : CurrentPlot.MapType = "open street map"
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Stores every zoom change after the first load; btn_GetLocation_Click and the map checkbox
    ''' also reach this handler by setting up_Zoom.Value.
    ''' </summary>
    Private Sub up_Zoom_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        If firstLoad = False Then CurrentPlot.Zoom = up_Zoom.Value
    End Sub
    Private Sub chbBwColor_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentPlot.bwColor = True
    End Sub
    Private Sub chbBwColor_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then CurrentPlot.bwColor = False
    End Sub
    ''' <summary>
    ''' Checking lbl_Zoom switches to manual zoom and enables up_Zoom, and unchecking does the
    ''' reverse. Only AutoZoom changes here; Zoom keeps its last value.
    ''' </summary>
    Private Sub lbl_Zoom_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentPlot.AutoZoom = False : up_Zoom.IsEnabled = True
        End If
    End Sub
    Private Sub lbl_Zoom_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentPlot.AutoZoom = True : up_Zoom.IsEnabled = False
        End If
    End Sub
    ''' <summary>
    ''' Enter in the data field runs the plot through the main window's plot definition, passing
    ''' Nothing for both sender and event arguments. Application.Current.MainWindow must be a
    ''' MainWindow for the CType to succeed.
    ''' </summary>
    Private Sub txt_Data_KeyUp(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            CType(Application.Current.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Opens win_OnlineMap modally and copies the picked coordinates into the text boxes only if
    ''' its isApply flag is set after it closes. Their TextChanged handlers then parse the values
    ''' into CurrentPlot. Lat / Long mode takes the centre point, and any other mode takes the two
    ''' bounding-box corners. Zoom is copied only when manual zoom is on, so plots with AutoZoom
    ''' keep their stored zoom.
    ''' </summary>
    Private Sub btn_GetLocation_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim win As New win_OnlineMap
            win.ShowDialog()
            If win.isApply = True Then
                If CurrentPlot.LocationDefinition = "Lat / Long" Then
                    txt_Lat.Text = win.txt_c_Lat.Text
                    txt_Lon.Text = win.txt_c_Lon.Text
                    If CurrentPlot.AutoZoom = False Then
                        ' CInt raises an exception if the label content is not numeric; the Catch
                        ' then ends the handler, but the coordinates set just before stay in
                        ' place.
                        up_Zoom.Value = CInt(win.lbl_zoom.Content)
                    End If
                Else
                    txt_Lat.Text = win.txt_b_lat_1.Text
                    txt_Lon.Text = win.txt_b_lon_1.Text
                    txt_Lat2.Text = win.txt_b_lat_2.Text
                    txt_Lon2.Text = win.txt_b_lon_2.Text
                    If CurrentPlot.AutoZoom = False Then
                        up_Zoom.Value = CInt(win.lbl_zoom.Content)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "General Grammar"
    ''' <summary>
    ''' No firstLoad guard: Group tracks the box on every change, including while loading.
    ''' </summary>
    Private Sub txt_Group_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.Group = txt_Group.Text
    End Sub
    ''' <summary>
    ''' Same insert-then-reset pattern as the X and Y pickers, for txt_Group; these pickers do the
    ''' same work without a Try block.
    ''' </summary>
    Private Sub cb_Group_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Group.SelectedIndex <= -1 Then Exit Sub

            'adds object to the group text
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_Group.Text = txt_Group.Text & cb_Group.SelectedItem
            Else
                txt_Group.Text = cb_Group.SelectedItem
            End If

            'Resets selection index
            cb_Group.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Writes the chosen column into txt_Alpha's inner txt_T box, appending when Right Shift is
    ''' held; Colour, Fill and Size below follow the same pattern with their own controls.
    ''' </summary>
    Private Sub cb_Alpha_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Alpha.SelectedIndex <= -1 Then Exit Sub

            'adds object to the alpha text
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_Alpha.txt_T.Text = txt_Alpha.txt_T.Text & cb_Alpha.SelectedItem
            Else
                txt_Alpha.txt_T.Text = cb_Alpha.SelectedItem
            End If

            'Resets selection index
            cb_Alpha.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as cb_Alpha_SelectionChanged, for the colour field's inner text box.
    ''' </summary>
    Private Sub cb_Colour_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Colour.SelectedIndex <= -1 Then Exit Sub

            'adds object to the colour text
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_Colour.txt_T.Text = txt_Colour.txt_T.Text & cb_Colour.SelectedItem
            Else
                txt_Colour.txt_T.Text = cb_Colour.SelectedItem
            End If

            'Resets selection index
            cb_Colour.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as cb_Alpha_SelectionChanged, for the fill field's inner text box.
    ''' </summary>
    Private Sub cb_Fill_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Fill.SelectedIndex <= -1 Then Exit Sub

            'adds object to the fill text
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_Fill.txt_T.Text = txt_Fill.txt_T.Text & cb_Fill.SelectedItem
            Else
                txt_Fill.txt_T.Text = cb_Fill.SelectedItem
            End If

            'Resets selection index
            cb_Fill.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as cb_Alpha_SelectionChanged, for the size field's inner text box.
    ''' </summary>
    Private Sub cb_Size_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Size.SelectedIndex <= -1 Then Exit Sub

            'adds object to the size text
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_Size.txt_T.Text = txt_Size.txt_T.Text & cb_Size.SelectedItem
            Else
                txt_Size.txt_T.Text = cb_Size.SelectedItem
            End If

            'Resets selection index
            cb_Size.SelectedIndex = -1
        End If
    End Sub
#End Region

#Region "Interactive"
    ''' <summary>
    ''' Stores the interactive text field on every change, including during loading.
    ''' </summary>
    Private Sub txt_Text_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.iText = txt_Text.Text
    End Sub

    ''' <summary>
    ''' Unlike most checkbox handlers these have no firstLoad guard, so the Loaded handler's
    ''' IsChecked assignment also stores the flag and applies visibility whenever the value actually
    ''' changes.
    ''' </summary>
    Private Sub chb_IsInteractive_Checked(sender As Object, e As RoutedEventArgs)
        CurrentPlot.IsInteractive = True
        SetInteractiveControlsVisibility()
    End Sub
    Private Sub chb_IsInteractive_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentPlot.IsInteractive = False
        SetInteractiveControlsVisibility()
    End Sub
    ''' <summary>
    ''' Shows or collapses the whole interactive group as one unit: the frame, ids, text and tooltip
    ''' rows, dynamic ticks, and the opts fields with their images. Only CurrentPlot.IsInteractive
    ''' drives it, and a control added to this section needs a line in both branches.
    ''' </summary>
    Private Sub SetInteractiveControlsVisibility()
        If CurrentPlot.IsInteractive = True Then
            lbl_Frame.Visibility = Visibility.Visible : txt_frame.Visibility = Visibility.Visible : img_frame.Visibility = Visibility.Visible : cb_frame.Visibility = Visibility.Visible
            lbl_ids.Visibility = Visibility.Visible : txt_ids.Visibility = Visibility.Visible : img_ids.Visibility = Visibility.Visible : cb_ids.Visibility = Visibility.Visible
            lbl_Text.Visibility = Visibility.Visible : txt_Text.Visibility = Visibility.Visible : img_Text.Visibility = Visibility.Visible : cb_Text.Visibility = Visibility.Visible

            lbl_tooltip.Visibility = Visibility.Visible : txt_tooltip.Visibility = Visibility.Visible : cb_tooltip.Visibility = Visibility.Visible : img_tooltip.Visibility = Visibility.Visible
            chb_DynamicTicks.Visibility = Visibility.Visible : img_DynamicTicks.Visibility = Visibility.Visible
            lbl_opts_easing.Visibility = Visibility.Visible : lbl_opts_frame.Visibility = Visibility.Visible : lbl_opts_mode.Visibility = Visibility.Visible : lbl_opts_transitions.Visibility = Visibility.Visible
            chb_opts_redraw.Visibility = Visibility.Visible : txt_opts_easing.Visibility = Visibility.Visible : txt_opts_frame.Visibility = Visibility.Visible : txt_opts_mode.Visibility = Visibility.Visible
            txt_opts_transitions.Visibility = Visibility.Visible : img_opts_easing.Visibility = Visibility.Visible : img_opts_frame.Visibility = Visibility.Visible : img_opts_mode.Visibility = Visibility.Visible
            img_opts_redraw.Visibility = Visibility.Visible : img_opts_transitions.Visibility = Visibility.Visible
        Else
            lbl_Frame.Visibility = Visibility.Collapsed : txt_frame.Visibility = Visibility.Collapsed : img_frame.Visibility = Visibility.Collapsed : cb_frame.Visibility = Visibility.Collapsed
            lbl_ids.Visibility = Visibility.Collapsed : txt_ids.Visibility = Visibility.Collapsed : img_ids.Visibility = Visibility.Collapsed : cb_ids.Visibility = Visibility.Collapsed
            lbl_Text.Visibility = Visibility.Collapsed : txt_Text.Visibility = Visibility.Collapsed : img_Text.Visibility = Visibility.Collapsed : cb_Text.Visibility = Visibility.Collapsed

            lbl_tooltip.Visibility = Visibility.Collapsed : txt_tooltip.Visibility = Visibility.Collapsed : cb_tooltip.Visibility = Visibility.Collapsed : img_tooltip.Visibility = Visibility.Collapsed
            chb_DynamicTicks.Visibility = Visibility.Collapsed : img_DynamicTicks.Visibility = Visibility.Collapsed
            lbl_opts_easing.Visibility = Visibility.Collapsed : lbl_opts_frame.Visibility = Visibility.Collapsed : lbl_opts_mode.Visibility = Visibility.Collapsed : lbl_opts_transitions.Visibility = Visibility.Collapsed
            chb_opts_redraw.Visibility = Visibility.Collapsed : txt_opts_easing.Visibility = Visibility.Collapsed : txt_opts_frame.Visibility = Visibility.Collapsed : txt_opts_mode.Visibility = Visibility.Collapsed
            txt_opts_transitions.Visibility = Visibility.Collapsed : img_opts_easing.Visibility = Visibility.Collapsed : img_opts_frame.Visibility = Visibility.Collapsed : img_opts_mode.Visibility = Visibility.Collapsed
            img_opts_redraw.Visibility = Visibility.Collapsed : img_opts_transitions.Visibility = Visibility.Collapsed
        End If
    End Sub
    Private Sub txt_frame_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.iFrame = txt_frame.Text
    End Sub
    ''' <summary>
    ''' Same insert-then-reset pattern, for txt_Text.
    ''' </summary>
    Private Sub cb_Text_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_Text.SelectedIndex <= -1 Then Exit Sub

            'adds object to the i_text text
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_Text.Text = txt_Text.Text & cb_Text.SelectedItem
            Else
                txt_Text.Text = cb_Text.SelectedItem
            End If

            'Resets selection index
            cb_Text.SelectedIndex = -1
        End If
    End Sub
    ''' <summary>
    ''' Same insert-then-reset pattern, for txt_frame.
    ''' </summary>
    Private Sub cb_frame_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_frame.SelectedIndex <= -1 Then Exit Sub

            'adds object to the i_frame text
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_frame.Text = txt_frame.Text & cb_frame.SelectedItem
            Else
                txt_frame.Text = cb_frame.SelectedItem
            End If

            'Resets selection index
            cb_frame.SelectedIndex = -1
        End If
    End Sub
    Private Sub txt_ids_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.iIds = txt_ids.Text
    End Sub
    ''' <summary>
    ''' Same insert-then-reset pattern, for txt_ids.
    ''' </summary>
    Private Sub cb_ids_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_ids.SelectedIndex <= -1 Then Exit Sub

            'adds object to the i_ids text
            If Keyboard.IsKeyDown(Key.RightShift) Then
                txt_ids.Text = txt_ids.Text & cb_ids.SelectedItem
            Else
                txt_ids.Text = cb_ids.SelectedItem
            End If

            'Resets selection index
            cb_ids.SelectedIndex = -1
        End If
    End Sub

#End Region

#Region "Tooltip"
    ''' <summary>
    ''' Dynamic ticks is stored only after the first load; the Loaded handler sets the checkbox from
    ''' the plot, so nothing needs writing then.
    ''' </summary>
    Private Sub chb_DynamicTicks_Checked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentPlot.dynamicTicks = True
        End If
    End Sub
    Private Sub chb_DynamicTicks_Unchecked(sender As Object, e As RoutedEventArgs)
        If firstLoad = False Then
            CurrentPlot.dynamicTicks = False
        End If
    End Sub
    ''' <summary>
    ''' The value includes its double quotes, which is the exact form cb_tooltip_SelectionChanged
    ''' checks for when deciding to start a new list.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        'Replaces all Text with "All"
        txt_tooltip.Text = """All"""
    End Sub
    ''' <summary>
    ''' NULL is likewise one of the values that the next tooltip pick replaces instead of extending.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        'Replaces all text with "NULL"
        txt_tooltip.Text = "NULL"
    End Sub
    ''' <summary>
    ''' Builds a c(...) list of quoted aesthetic names. An empty box, "All" or NULL is replaced, so
    ''' picking x gives c("x"). Otherwise one trailing ")" is removed and the new name appended, so
    ''' c("x") plus y gives c("x", "y"). Text not ending in ")" keeps all its characters, so abc
    ''' plus y gives abc, "y"). Names already present are not checked for.
    ''' </summary>
    Private Sub cb_tooltip_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If firstLoad = False Then
            If cb_tooltip.SelectedIndex = -1 Then Exit Sub

            'adds object to the ggplot#tooltip# box
            If txt_tooltip.Text = "" Or txt_tooltip.Text = """All""" Or txt_tooltip.Text = "NULL" Then
                txt_tooltip.Text = "c(""" & cb_tooltip.SelectedItem & """" & ")"
            Else
                Dim tempString As String = txt_tooltip.Text
                If tempString.EndsWith(")") Then tempString = tempString.Substring(0, tempString.Length - 1)
                tempString = tempString & ", """ & cb_tooltip.SelectedItem & """" & ")"
                txt_tooltip.Text = tempString
            End If

            'Resets selection index
            cb_tooltip.SelectedIndex = -1

        End If
    End Sub
    ''' <summary>
    ''' Preset that fills the tooltip with text, x and y in the same c(...) form, ready to be
    ''' extended by further picks.
    ''' </summary>
    Private Sub MenuItem_Click_2(sender As Object, e As RoutedEventArgs)
        txt_tooltip.Text = "c(""text"", ""x"", ""y"")"
    End Sub
#End Region

#Region "Opts"
    ''' <summary>
    ''' The opts handlers have no firstLoad guard, so they also run while the Loaded handler fills
    ''' the controls and write the loaded values back.
    ''' </summary>
    Private Sub txt_opts_frame_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.opts_frame = txt_opts_frame.Text
    End Sub
    Private Sub txt_opts_transitions_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.opts_transition = txt_opts_transitions.Text
    End Sub
    Private Sub txt_opts_easing_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' When the selection is cleared SelectedItem is Nothing, and that is stored as it is.
        CurrentPlot.opts_easing = txt_opts_easing.SelectedItem
    End Sub
    Private Sub chb_opts_redraw_Checked(sender As Object, e As RoutedEventArgs)
        CurrentPlot.opts_redraw = True
    End Sub
    Private Sub chb_opts_redraw_Unchecked(sender As Object, e As RoutedEventArgs)
        CurrentPlot.opts_redraw = False
    End Sub
    Private Sub txt_opts_mode_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        CurrentPlot.opts_mode = txt_opts_mode.SelectedItem
    End Sub

    ''' <summary>
    ''' Every tooltip edit reaches CurrentPlot through this handler, whether it is typed, picked
    ''' from cb_tooltip or set by a menu preset.
    ''' </summary>
    Private Sub txt_tooltip_TextChanged(sender As Object, e As TextChangedEventArgs)
        CurrentPlot.tooltip = txt_tooltip.Text
    End Sub

#End Region
#End Region
End Class
