Imports System.Windows.Controls.Primitives
Imports Microsoft.Win32
Imports System.Windows.Media
Imports System
Imports System.Windows.Markup
Imports System.Linq.Expressions
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class c_geom_aes 
    Inherits UserControl


    ''' <summary>
    ''' Rebuilds the panel from m_geom in four steps: the picker lists, the current values, the
    ''' mapped-field highlights, and then which fields the geometry uses. Each call assigns
    ''' ItemsSource and Text again, so the result depends on the layer and data sets at the time of
    ''' the call.
    ''' </summary>
    Public Sub RefreshGUI()

        'LOADS DATA
        Dim arrayList_DataSet As New List(Of String)

        ' Names keep the order of lst_DataSets. An empty lst_DataSets gives empty name pickers,
        ' and both column loops below do nothing.
        For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
            arrayList_DataSet.Add(My.Application.lst_DataSets(i).Name)
        Next


        ' By default the column lists come from the plot-level data set, two parents up. In Visual
        ' Basic a Nothing string compares equal to "", so Nothing also skips this block.
        If m_geom.parent.parent.Data <> "" Then
            ' Reading m_geom.parent.parent.Data needs m_geom and both parent links to be set. A
            ' Nothing anywhere along that chain throws NullReferenceException before any control
            ' has been touched. The names are compared with =, so under Visual Basic's default
            ' Option Compare Binary, "Sales" and "sales" count as different data sets.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                ' Only the first data set with this name is used, because of the Exit For below.
                ' Later data sets with the same name are ignored.
                If My.Application.lst_DataSets(i).Name = m_geom.parent.parent.Data Then

                    ' Exit For leaves every combo box with the ItemsSource it already had, from an
                    ' earlier refresh or from the plot-level pass. This method never clears
                    ' ItemsSource, so the same is true when no data set name matches.
                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                    ' A new list is made for each match, so lists handed to the combo boxes by an
                    ' earlier refresh are replaced rather than changed in place. Example: a data
                    ' set with columns a and b gives the list a, b, followed by the calculated
                    ' stat names.
                    Dim arrayList_FineGroups As New List(Of String)

                    ' Columns are copied one by one in index order, with duplicates and empty
                    ' names kept. The pickers show them in exactly this order.
                    For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        arrayList_FineGroups.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next

                    ' Calculated stat names are added only when the data set has at least one
                    ' column. A data set with zero columns gives an empty list with no stat
                    ' entries.
                    If arrayList_FineGroups.Count > 0 Then
                        ' Stat names always come after every column name. A column whose name
                        ' equals one of the stat values therefore appears twice in the picker.
                        arrayList_FineGroups.AddRange(Me.GetCalculatedStatValues)
                    End If


                    ' Every column combo box gets this same List instance. A List raises no change
                    ' notifications, so adding to it later would not update the combo boxes; only
                    ' a new ItemsSource assignment shows a change.
                    cb_group.ItemsSource = arrayList_FineGroups

                    ' The order of these assignments has no effect, because each one only points
                    ' another combo box at the same list. A combo box left out of this block keeps
                    ' whatever items it had before the call.
                    cb_x.ItemsSource = arrayList_FineGroups
                    cb_xend.ItemsSource = arrayList_FineGroups
                    cb_xmax.ItemsSource = arrayList_FineGroups
                    cb_xmin.ItemsSource = arrayList_FineGroups
                    ' cb_xintercept, cb_yintercept, cb_slope and cb_intercept also have their
                    ' visibility set by the mapped-flag pass further down. The used-flag pass then
                    ' has the last word on them.
                    cb_xintercept.ItemsSource = arrayList_FineGroups
                    cb_yintercept.ItemsSource = arrayList_FineGroups
                    cb_slope.ItemsSource = arrayList_FineGroups
                    cb_intercept.ItemsSource = arrayList_FineGroups
                    ' The y-axis pickers mirror the x-axis ones above. Every one of them gets the
                    ' same columns-plus-stats list, so no picker is narrowed to columns that suit
                    ' its field.
                    cb_y.ItemsSource = arrayList_FineGroups
                    cb_yend.ItemsSource = arrayList_FineGroups
                    cb_ymax.ItemsSource = arrayList_FineGroups
                    cb_ymin.ItemsSource = arrayList_FineGroups
                    cb_z.ItemsSource = arrayList_FineGroups

                    'IMAGE
                    cb_lower.ItemsSource = arrayList_FineGroups
                    ' lower, middle and upper are handled in all three later passes: checkbox,
                    ' highlight and used flag. Their text boxes are plain ones, so the highlight
                    ' goes on the text box itself.
                    cb_middle.ItemsSource = arrayList_FineGroups
                    cb_upper.ItemsSource = arrayList_FineGroups

                    ' These aesthetic pickers pair with composite controls further down
                    ' (txt_alpha, txt_color and so on). cb_lineheight is the exception, because
                    ' its text box is a plain one.
                    cb_alpha.ItemsSource = arrayList_FineGroups
                    cb_color.ItemsSource = arrayList_FineGroups
                    cb_fill.ItemsSource = arrayList_FineGroups
                    cb_size.ItemsSource = arrayList_FineGroups
                    cb_stroke.ItemsSource = arrayList_FineGroups
                    cb_shape.ItemsSource = arrayList_FineGroups
                    ' cb_lineheight sits among the composite aesthetics but belongs to a plain
                    ' text box. cb_linetype pairs with the composite txt_linetype.
                    cb_lineheight.ItemsSource = arrayList_FineGroups
                    cb_linetype.ItemsSource = arrayList_FineGroups
                    'text

                    cb_label.ItemsSource = arrayList_FineGroups
                    ' In this text group, cb_weigth pairs with txt_weigth, which reads
                    ' m_geom.weight. cb_heigth pairs with txt_height, whose flags are named
                    ' height.
                    cb_family.ItemsSource = arrayList_FineGroups
                    cb_fontface.ItemsSource = arrayList_FineGroups
                    cb_hjust.ItemsSource = arrayList_FineGroups
                    cb_vjust.ItemsSource = arrayList_FineGroups
                    cb_angle.ItemsSource = arrayList_FineGroups
                    cb_weigth.ItemsSource = arrayList_FineGroups
                    cb_width.ItemsSource = arrayList_FineGroups
                    cb_heigth.ItemsSource = arrayList_FineGroups
                    cb_radius.ItemsSource = arrayList_FineGroups

                    'maps
                    cb_Text.ItemsSource = arrayList_FineGroups
                    ' The map-group pickers for frame, text and ids list data columns. Their
                    ' values come from the i-prefixed members of m_geom.
                    cb_frame.ItemsSource = arrayList_FineGroups
                    cb_ids.ItemsSource = arrayList_FineGroups

                    ' cb_mapID lists columns. cb_map, by contrast, is filled later from the data
                    ' set names.
                    cb_mapID.ItemsSource = arrayList_FineGroups

                    'contour
                    cb_x0.ItemsSource = arrayList_FineGroups
                    ' The contour pickers x0, y0 and r, and the spine pickers after them, get
                    ' their visibility from the highlight pass and the used-flag pass alone. None
                    ' of them has a checkbox state set in this method.
                    cb_y0.ItemsSource = arrayList_FineGroups
                    cb_r.ItemsSource = arrayList_FineGroups
                    'spine
                    cb_r0.ItemsSource = arrayList_FineGroups
                    ' cb_explode is the picker for the last row handled in the used-flag pass.
                    ' That row is also where the method returns early.
                    cb_explode.ItemsSource = arrayList_FineGroups
                    cb_start.ItemsSource = arrayList_FineGroups
                    cb_end.ItemsSource = arrayList_FineGroups
                    cb_scale.ItemsSource = arrayList_FineGroups

                    ' The rel_min_height and min_height pickers pair with txt_rel_min_height and
                    ' txt_min_height. txt_min_height reads its value from m_geom.min_heigth.
                    cb_rel_min_height.ItemsSource = arrayList_FineGroups
                    cb_min_height.ItemsSource = arrayList_FineGroups
                    cb_min_width.ItemsSource = arrayList_FineGroups
                    cb_area.ItemsSource = arrayList_FineGroups

                    ' subgroup and conds are the last pickers filled in this pass. They get the
                    ' same shared list as all the others.
                    cb_subgroup.ItemsSource = arrayList_FineGroups
                    cb_conds.ItemsSource = arrayList_FineGroups

                    ' Leaving the loop here sends control straight to the layer-level check. That
                    ' check may replace every one of these ItemsSource values again.
                    Exit For
                End If
            Next

        End If

        ' The layer's own data set is checked second. When it is set and found with columns, its
        ' lists replace the ones taken from the plot's data set. When it is set but not found, or
        ' its Columns is Nothing, the plot's lists stay in place.
        If Not m_geom.Data = "" Then
            ' Because this pass runs after the plot-level one, a match here wins. Example: the
            ' plot's Data is A with columns a1 and a2, and the layer's Data is B with column b1.
            ' The pickers end with b1 followed by the stat names, and a1 and a2 are gone.
            For i As Integer = 0 To My.Application.lst_DataSets.Count - 1
                ' As in the plot-level pass, only the first data set whose Name equals m_geom.Data
                ' is used.
                If My.Application.lst_DataSets(i).Name = m_geom.Data Then

                    If IsNothing(My.Application.lst_DataSets(i).Columns) Then Exit For

                    ' This list is separate from the plot-level one. Once these combo boxes are
                    ' reassigned, they no longer refer to the plot-level list at all.
                    Dim arrayList_FineGroups As New List(Of String)

                    ' If the layer's data set has Columns set but zero entries, this list stays
                    ' empty and still replaces the plot-level list. Every column picker is then
                    ' left empty, even when the plot's data set had columns.
                    For j As Integer = 0 To My.Application.lst_DataSets(i).Columns.Count - 1
                        arrayList_FineGroups.Add(My.Application.lst_DataSets(i).Columns(j))
                    Next
                    'CALCULATED STATS
                    If arrayList_FineGroups.Count > 0 Then
                        arrayList_FineGroups.AddRange(Me.GetCalculatedStatValues)
                    End If


                    ' As in the plot-level pass, every combo box below shares this one list
                    ' instance.
                    cb_group.ItemsSource = arrayList_FineGroups

                    ' This block has to name the same combo boxes as the plot-level block. A
                    ' picker present only in the plot block keeps the plot's columns when the
                    ' layer has its own data set. A picker present only here keeps stale items
                    ' when only the plot's data set is set.
                    cb_x.ItemsSource = arrayList_FineGroups
                    cb_xend.ItemsSource = arrayList_FineGroups
                    cb_xmax.ItemsSource = arrayList_FineGroups
                    cb_xmin.ItemsSource = arrayList_FineGroups
                    cb_xintercept.ItemsSource = arrayList_FineGroups

                    cb_yintercept.ItemsSource = arrayList_FineGroups
                    cb_slope.ItemsSource = arrayList_FineGroups
                    cb_intercept.ItemsSource = arrayList_FineGroups

                    cb_y.ItemsSource = arrayList_FineGroups
                    cb_yend.ItemsSource = arrayList_FineGroups
                    cb_ymax.ItemsSource = arrayList_FineGroups
                    cb_ymin.ItemsSource = arrayList_FineGroups
                    ' cb_z follows the same pattern. When both passes match, z shows only the
                    ' layer's columns.
                    cb_z.ItemsSource = arrayList_FineGroups

                    cb_lower.ItemsSource = arrayList_FineGroups
                    cb_middle.ItemsSource = arrayList_FineGroups
                    cb_upper.ItemsSource = arrayList_FineGroups

                    cb_alpha.ItemsSource = arrayList_FineGroups
                    cb_color.ItemsSource = arrayList_FineGroups
                    cb_fill.ItemsSource = arrayList_FineGroups
                    cb_size.ItemsSource = arrayList_FineGroups
                    ' shape and stroke are assigned in the opposite order to the plot-level block.
                    ' That has no effect, since each line is an independent assignment.
                    cb_shape.ItemsSource = arrayList_FineGroups
                    cb_stroke.ItemsSource = arrayList_FineGroups
                    cb_lineheight.ItemsSource = arrayList_FineGroups
                    cb_linetype.ItemsSource = arrayList_FineGroups

                    cb_label.ItemsSource = arrayList_FineGroups
                    cb_family.ItemsSource = arrayList_FineGroups
                    cb_fontface.ItemsSource = arrayList_FineGroups
                    cb_hjust.ItemsSource = arrayList_FineGroups
                    cb_vjust.ItemsSource = arrayList_FineGroups
                    cb_angle.ItemsSource = arrayList_FineGroups
                    cb_weigth.ItemsSource = arrayList_FineGroups
                    cb_width.ItemsSource = arrayList_FineGroups
                    cb_heigth.ItemsSource = arrayList_FineGroups
                    cb_radius.ItemsSource = arrayList_FineGroups

                    cb_Text.ItemsSource = arrayList_FineGroups
                    cb_frame.ItemsSource = arrayList_FineGroups
                    cb_ids.ItemsSource = arrayList_FineGroups

                    ' As above, cb_mapID gets column names, not data set names.
                    cb_mapID.ItemsSource = arrayList_FineGroups

                    cb_x0.ItemsSource = arrayList_FineGroups
                    cb_y0.ItemsSource = arrayList_FineGroups
                    cb_r.ItemsSource = arrayList_FineGroups
                    cb_r0.ItemsSource = arrayList_FineGroups
                    cb_explode.ItemsSource = arrayList_FineGroups
                    cb_start.ItemsSource = arrayList_FineGroups
                    cb_end.ItemsSource = arrayList_FineGroups
                    cb_scale.ItemsSource = arrayList_FineGroups

                    cb_rel_min_height.ItemsSource = arrayList_FineGroups
                    cb_min_height.ItemsSource = arrayList_FineGroups
                    cb_min_width.ItemsSource = arrayList_FineGroups
                    cb_area.ItemsSource = arrayList_FineGroups

                    cb_subgroup.ItemsSource = arrayList_FineGroups
                    cb_conds.ItemsSource = arrayList_FineGroups

                    ' This Exit For ends the layer-level search after its first matching name,
                    ' just as the plot-level pass does.
                    Exit For
                End If
            Next

        End If

        ' The data set and map pickers list data set names, not columns, and share one names list.
        ' They are filled even when no data set matched above.
        cb_Data.ItemsSource = arrayList_DataSet
        ' cb_Data and cb_map are the only pickers built from arrayList_DataSet. They are filled on
        ' every call, whatever happened in the two column passes.
        cb_map.ItemsSource = arrayList_DataSet

        'FILLS DATA
        Me.txt_Data.txt_T.Text = m_geom.Data
        ' txt_Data is a composite control: its inner txt_T shows the value, and Obj receives the
        ' m_geom object itself. The same two-step pattern repeats for the other composite fields
        ' below. Plain text boxes only get Text.
        Me.txt_Data.Obj = m_geom


        ' Values are copied into the text boxes once. This method sets up no bindings, so later
        ' changes to m_geom appear only after another refresh.
        Me.txt_group.Text = m_geom.group
        Me.txt_x.Text = m_geom.x
        Me.txt_xend.Text = m_geom.xend
        Me.txt_xmax.Text = m_geom.xmax
        Me.txt_xmin.Text = m_geom.xmin
        ' Among the positional fields, only xintercept, yintercept, slope and intercept get a
        ' highlight later in this method. group, x, xend, xmax, xmin, y, yend, ymax, ymin and z
        ' never have their Background set here.
        Me.txt_xintercept.Text = m_geom.xintercept

        Me.txt_yintercept.Text = m_geom.yintercept
        Me.txt_slope.Text = m_geom.slope
        Me.txt_intercept.Text = m_geom.intercept

        Me.txt_y.Text = m_geom.y
        Me.txt_yend.Text = m_geom.yend
        Me.txt_ymax.Text = m_geom.ymax
        Me.txt_ymin.Text = m_geom.ymin
        ' txt_z is the last plain positional field. Its picker's visibility is decided only in the
        ' used-flag pass.
        Me.txt_z.Text = m_geom.z

        'image
        Me.txt_lower.Text = m_geom.lower
        ' lower, middle and upper are plain text boxes. No Obj is assigned, and their highlight
        ' later goes directly on them.
        Me.txt_middle.Text = m_geom.middle
        Me.txt_upper.Text = m_geom.upper

        ' Obj is set again on every call, even if it already holds the same object. So after
        ' m_geom is replaced, a refresh points every composite field's Obj at the new object.
        Me.txt_alpha.txt_T.Text = m_geom.alpha
        Me.txt_alpha.Obj = m_geom

        Me.txt_color.txt_T.Text = m_geom.colour
        Me.txt_color.Obj = m_geom

        Me.txt_fill.txt_T.Text = m_geom.fill
        Me.txt_fill.Obj = m_geom

        ' size and stroke follow the alpha pattern: text first, then Obj. Both get their highlight
        ' on the inner txt_T.
        Me.txt_size.txt_T.Text = m_geom.size
        Me.txt_size.Obj = m_geom

        Me.txt_stroke.txt_T.Text = m_geom.stroke
        Me.txt_stroke.Obj = m_geom

        ' txt_lineheight is a plain text box among composite ones. It gets no Obj, and its
        ' highlight later goes on the control itself.
        Me.txt_lineheight.Text = m_geom.lineheight

        Me.txt_shape.txt_T.Text = m_geom.shape
        Me.txt_shape.Obj = m_geom

        Me.txt_linetype.txt_T.Text = m_geom.linetype
        Me.txt_linetype.Obj = m_geom
        'text

        Me.txt_label.txt_T.Text = m_geom.label
        Me.txt_label.Obj = m_geom

        Me.txt_family.txt_T.Text = m_geom.family
        Me.txt_family.Obj = m_geom

        Me.txt_fontface.txt_T.Text = m_geom.fontface
        Me.txt_fontface.Obj = m_geom

        Me.txt_hjust.txt_T.Text = m_geom.hjust
        Me.txt_hjust.Obj = m_geom

        Me.txt_vjust.txt_T.Text = m_geom.vjust
        Me.txt_vjust.Obj = m_geom

        ' txt_angle is plain, although its neighbours are composite. Its highlight below is set on
        ' txt_angle directly.
        Me.txt_angle.Text = m_geom.angle

        ' txt_weigth reads m_geom.weight, while its picker and flags use the weigth spelling
        ' (cb_weigth, g_isAES_weigth, g_isUsed_weigth). A search for one spelling will not find
        ' the other.
        Me.txt_weigth.txt_T.Text = m_geom.weight
        Me.txt_weigth.Obj = m_geom

        Me.txt_width.txt_T.Text = m_geom.width
        Me.txt_width.Obj = m_geom

        ' txt_height pairs with the combo box cb_heigth and the image img_heigth, while its flags
        ' are g_isAES_height and g_isUsed_height. The spelling is not the same across these
        ' controls.
        Me.txt_height.txt_T.Text = m_geom.height
        Me.txt_height.Obj = m_geom

        ' txt_radius is plain. Its row is the last one in the text group.
        Me.txt_radius.Text = m_geom.radius

        'maps

        Me.txt_frame.Text = m_geom.iframe
        Me.txt_Text.Text = m_geom.itext

        Me.txt_ids.Text = m_geom.iids
        ' txt_map holds a data set name, not a column. Its picker cb_map is filled from the data
        ' set names list, not from the column lists.
        Me.txt_map.Text = m_geom.map

        ' txt_mapID shows mapId. Its picker cb_mapID lists data columns.
        Me.txt_mapID.Text = m_geom.mapId

        'spine
        Me.txt_scale.Text = m_geom.scale

        Me.txt_rel_min_height.Text = m_geom.rel_min_height
        ' The property read here is min_heigth, while the control and both flags use min_height.
        Me.txt_min_height.Text = m_geom.min_heigth
        Me.txt_min_width.Text = m_geom.min_width
        Me.txt_area.Text = m_geom.area

        ' subgroup and conds are plain text boxes. Both are handled in the highlight pass and the
        ' used-flag pass.
        Me.txt_subgroup.Text = m_geom.subgroup
        Me.txt_conds.Text = m_geom.conds

        ' The contour and spine values x0, y0, r, r0, explode and start are copied as plain text.
        Me.txt_x0.Text = m_geom.x0
        Me.txt_y0.Text = m_geom.y0
        Me.txt_r.Text = m_geom.r
        Me.txt_r0.Text = m_geom.r0
        Me.txt_explode.Text = m_geom.explode
        Me.txt_start.Text = m_geom.start

        ' The member read here is _end, while the controls and flags are named end (txt_end,
        ' cb_end, g_isAES_end).
        Me.txt_end.Text = m_geom._end

        ' In this pass each field's checkbox follows its mapped flag, and the column picker is
        ' shown only when the field is mapped to a data column. Mapped fields also get the
        ' highlight background.
        Me.lbl_xintercept.IsChecked = m_geom.g_isAES_xintercept
        ' This mapped-flag pass covers only some fields. For group, x, y and the other plain
        ' positional fields, picker visibility is set only in the used-flag pass, which can show a
        ' picker but never hides one while the field is used. So cb_x keeps its previous
        ' visibility when x is used but not mapped.
        If m_geom.g_isAES_xintercept = True Then
            ' The used-flag pass that follows can still collapse this picker. Example: with
            ' g_isAES_alpha True and g_isUsed_alpha False, cb_alpha is Visible after this pass and
            ' Collapsed once the method ends.
            Me.cb_xintercept.Visibility = Visibility.Visible
            ' The colour string uses WPF's #AARRGGBB form with FF alpha, so the brush is opaque.
            ' ConvertFromString returns Object, and passing it to the brush constructor relies on
            ' Visual Basic's implicit conversion to Color, which Option Strict Off allows.
            Me.txt_xintercept.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            ' The Else branch changes only the picker's visibility. Background is not touched, so
            ' a brush set by an earlier refresh stays on the text box.
            Me.cb_xintercept.Visibility = Visibility.Collapsed
        End If
        ' IsChecked is assigned the flag value in both cases, True and False, unlike Background,
        ' which is set only when the flag is True.
        Me.lbl_yintercept.IsChecked = m_geom.g_isAES_yintercept
        If m_geom.g_isAES_yintercept = True Then
            Me.cb_yintercept.Visibility = Visibility.Visible
            Me.txt_yintercept.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_yintercept.Visibility = Visibility.Collapsed
        End If
        Me.lbl_slope.IsChecked = m_geom.g_isAES_slope
        If m_geom.g_isAES_slope = True Then
            Me.cb_slope.Visibility = Visibility.Visible
            Me.txt_slope.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_slope.Visibility = Visibility.Collapsed
        End If
        ' intercept follows the same four-step pattern as slope: checkbox, picker, highlight,
        ' collapse.
        Me.lbl_intercept.IsChecked = m_geom.g_isAES_intercept
        If m_geom.g_isAES_intercept = True Then
            Me.cb_intercept.Visibility = Visibility.Visible
            Me.txt_intercept.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_intercept.Visibility = Visibility.Collapsed
        End If

        'image
        Me.lbl_lower.IsChecked = m_geom.g_isAES_lower
        ' lower, middle and upper use the plain-text-box form of the highlight.
        If m_geom.g_isAES_lower = True Then
            Me.cb_lower.Visibility = Visibility.Visible
            Me.txt_lower.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_lower.Visibility = Visibility.Collapsed
        End If
        Me.lbl_middle.IsChecked = m_geom.g_isAES_middle
        If m_geom.g_isAES_middle = True Then
            Me.cb_middle.Visibility = Visibility.Visible
            Me.txt_middle.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_middle.Visibility = Visibility.Collapsed
        End If
        Me.lbl_upper.IsChecked = m_geom.g_isAES_upper
        If m_geom.g_isAES_upper = True Then
            Me.cb_upper.Visibility = Visibility.Visible
            Me.txt_upper.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_upper.Visibility = Visibility.Collapsed
        End If


        ' alpha begins the composite aesthetics. Their checkbox and picker follow the flag in the
        ' same way as the plain fields.
        Me.lbl_alpha.IsChecked = m_geom.g_isAES_alpha
        If m_geom.g_isAES_alpha = True Then
            Me.cb_alpha.Visibility = Visibility.Visible
            ' For composite fields the highlight goes on the inner txt_T text box, not on the
            ' outer control.
            Me.txt_alpha.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_alpha.Visibility = Visibility.Collapsed
        End If
        Me.lbl_color.IsChecked = m_geom.g_isAES_color
        If m_geom.g_isAES_color = True Then
            Me.cb_color.Visibility = Visibility.Visible
            Me.txt_color.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_color.Visibility = Visibility.Collapsed
        End If
        Me.lbl_fill.IsChecked = m_geom.g_isAES_fill
        If m_geom.g_isAES_fill = True Then
            Me.cb_fill.Visibility = Visibility.Visible
            Me.txt_fill.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_fill.Visibility = Visibility.Collapsed
        End If
        Me.lbl_size.IsChecked = m_geom.g_isAES_size
        If m_geom.g_isAES_size = True Then
            Me.cb_size.Visibility = Visibility.Visible
            Me.txt_size.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_size.Visibility = Visibility.Collapsed
        End If
        Me.lbl_stroke.IsChecked = m_geom.g_isAES_stroke
        If m_geom.g_isAES_stroke = True Then
            Me.cb_stroke.Visibility = Visibility.Visible
            Me.txt_stroke.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_stroke.Visibility = Visibility.Collapsed
        End If
        ' lineheight uses the plain form here: the brush goes on txt_lineheight itself, not on an
        ' inner txt_T.
        Me.lbl_lineheight.IsChecked = m_geom.g_isAES_lineheight
        If m_geom.g_isAES_lineheight = True Then
            Me.cb_lineheight.Visibility = Visibility.Visible
            Me.txt_lineheight.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_lineheight.Visibility = Visibility.Collapsed
        End If
        Me.lbl_shape.IsChecked = m_geom.g_isAES_shape
        If m_geom.g_isAES_shape = True Then
            Me.cb_shape.Visibility = Visibility.Visible
            Me.txt_shape.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_shape.Visibility = Visibility.Collapsed
        End If
        Me.lbl_linetype.IsChecked = m_geom.g_isAES_linetype
        If m_geom.g_isAES_linetype = True Then
            Me.cb_linetype.Visibility = Visibility.Visible
            Me.txt_linetype.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_linetype.Visibility = Visibility.Collapsed
        End If
        'text
        Me.lbl_label.IsChecked = m_geom.g_isAES_label
        If m_geom.g_isAES_label = True Then
            Me.cb_label.Visibility = Visibility.Visible
            Me.txt_label.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_label.Visibility = Visibility.Collapsed
        End If
        Me.lbl_family.IsChecked = m_geom.g_isAES_family
        If m_geom.g_isAES_family = True Then
            Me.cb_family.Visibility = Visibility.Visible
            Me.txt_family.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_family.Visibility = Visibility.Collapsed
        End If
        Me.lbl_fontface.IsChecked = m_geom.g_isAES_fontface
        If m_geom.g_isAES_fontface = True Then
            Me.cb_fontface.Visibility = Visibility.Visible
            Me.txt_fontface.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_fontface.Visibility = Visibility.Collapsed
        End If
        Me.lbl_hjust.IsChecked = m_geom.g_isAES_hjust
        If m_geom.g_isAES_hjust = True Then
            Me.cb_hjust.Visibility = Visibility.Visible
            Me.txt_hjust.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_hjust.Visibility = Visibility.Collapsed
        End If
        Me.lbl_vjust.IsChecked = m_geom.g_isAES_vjust
        If m_geom.g_isAES_vjust = True Then
            Me.cb_vjust.Visibility = Visibility.Visible
            Me.txt_vjust.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_vjust.Visibility = Visibility.Collapsed
        End If
        ' angle is plain, so its brush goes on txt_angle directly.
        Me.lbl_angle.IsChecked = m_geom.g_isAES_angle
        If m_geom.g_isAES_angle = True Then
            Me.cb_angle.Visibility = Visibility.Visible
            Me.txt_angle.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_angle.Visibility = Visibility.Collapsed
        End If
        Me.lbl_weigth.IsChecked = m_geom.g_isAES_weigth
        If m_geom.g_isAES_weigth = True Then
            Me.cb_weigth.Visibility = Visibility.Visible
            Me.txt_weigth.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_weigth.Visibility = Visibility.Collapsed
        End If
        Me.lbl_width.IsChecked = m_geom.g_isAES_width
        If m_geom.g_isAES_width = True Then
            Me.cb_width.Visibility = Visibility.Visible
            Me.txt_width.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_width.Visibility = Visibility.Collapsed
        End If
        ' The height flag controls the combo box cb_heigth and the composite txt_height.
        Me.lbl_height.IsChecked = m_geom.g_isAES_height
        If m_geom.g_isAES_height = True Then
            Me.cb_heigth.Visibility = Visibility.Visible
            Me.txt_height.txt_T.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_heigth.Visibility = Visibility.Collapsed
        End If
        Me.lbl_radius.IsChecked = m_geom.g_isAES_radius
        If m_geom.g_isAES_radius = True Then
            Me.cb_radius.Visibility = Visibility.Visible
            Me.txt_radius.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_radius.Visibility = Visibility.Collapsed
        End If

        'maps
        Me.lbl_Frame.IsChecked = m_geom.g_isAES_frame
        ' The frame checkbox is named lbl_Frame, with a capital F. In the used-flag pass it is the
        ' same control that gets hidden.
        If m_geom.g_isAES_frame = True Then
            Me.cb_frame.Visibility = Visibility.Visible
            Me.txt_frame.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_frame.Visibility = Visibility.Collapsed
        End If
        Me.lbl_Text.IsChecked = m_geom.g_isAES_text
        If m_geom.g_isAES_text = True Then
            Me.cb_Text.Visibility = Visibility.Visible
            Me.txt_Text.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_Text.Visibility = Visibility.Collapsed
        End If
        ' ids is the last field with a checkbox here. map and mapId have no entry in this pass, so
        ' cb_map and cb_mapID are only ever shown or hidden by the used-flag pass.
        Me.lbl_ids.IsChecked = m_geom.g_isAES_ids
        If m_geom.g_isAES_ids = True Then
            Me.cb_ids.Visibility = Visibility.Visible
            Me.txt_ids.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_ids.Visibility = Visibility.Collapsed
        End If

        'spine
        If m_geom.g_isAES_scale = True Then
            ' From scale onward, no lbl_ control gets IsChecked in this pass. Only picker
            ' visibility and the highlight follow the flag.
            Me.cb_scale.Visibility = Visibility.Visible
            Me.txt_scale.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_scale.Visibility = Visibility.Collapsed
        End If

        ' rel_min_height, min_height and min_width all use plain text boxes. Each has its
        ' highlight set directly on that text box.
        If m_geom.g_isAES_rel_min_height = True Then
            Me.cb_rel_min_height.Visibility = Visibility.Visible
            Me.txt_rel_min_height.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_rel_min_height.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isAES_min_height = True Then
            Me.cb_min_height.Visibility = Visibility.Visible
            Me.txt_min_height.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_min_height.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isAES_min_width = True Then
            Me.cb_min_width.Visibility = Visibility.Visible
            Me.txt_min_width.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_min_width.Visibility = Visibility.Collapsed
        End If
        ' area follows the same pattern: show the picker and highlight when mapped, and collapse
        ' only the picker otherwise.
        If m_geom.g_isAES_area = True Then
            Me.cb_area.Visibility = Visibility.Visible
            Me.txt_area.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_area.Visibility = Visibility.Collapsed
        End If

        ' subgroup and conds repeat the pattern. In the used-flag pass their rows collapse fully
        ' when unused.
        If m_geom.g_isAES_subgroup = True Then
            Me.cb_subgroup.Visibility = Visibility.Visible
            Me.txt_subgroup.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_subgroup.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isAES_conds = True Then
            Me.cb_conds.Visibility = Visibility.Visible
            Me.txt_conds.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_conds.Visibility = Visibility.Collapsed
        End If

        ' x0, y0 and r are the contour fields, handled here in that order.
        If m_geom.g_isAES_x0 = True Then
            Me.cb_x0.Visibility = Visibility.Visible
            Me.txt_x0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_x0.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isAES_y0 = True Then
            Me.cb_y0.Visibility = Visibility.Visible
            Me.txt_y0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_y0.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isAES_r = True Then
            Me.cb_r.Visibility = Visibility.Visible
            Me.txt_r.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_r.Visibility = Visibility.Collapsed
        End If
        ' start and end come before r0 and explode in this pass. That order has no effect, since
        ' every block is independent.
        If m_geom.g_isAES_start = True Then
            Me.cb_start.Visibility = Visibility.Visible
            Me.txt_start.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_start.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isAES_end = True Then
            Me.cb_end.Visibility = Visibility.Visible
            Me.txt_end.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_end.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isAES_r0 = True Then
            Me.cb_r0.Visibility = Visibility.Visible
            Me.txt_r0.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_r0.Visibility = Visibility.Collapsed
        End If
        ' explode is the last field in the highlight pass. Its row is also the last one handled in
        ' the used-flag pass below.
        If m_geom.g_isAES_explode = True Then
            Me.cb_explode.Visibility = Visibility.Visible
            Me.txt_explode.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFE5EDFD"))
        Else
            Me.cb_explode.Visibility = Visibility.Collapsed
        End If

        'CHECK IF ITS USED BY THE GEOM AND IF ITS REQUIRES
        If m_geom.g_isUsed_group = True Then
            ' This used-flag pass runs last and decides each row. When the field is used, the
            ' image, text box and label are shown, and the picker is shown only if the field is
            ' mapped. When it is not used, all four collapse, overriding anything set earlier in
            ' this method.
            Me.img_group.Visibility = Visibility.Visible
            Me.txt_group.Visibility = Visibility.Visible
            Me.lbl_group.Visibility = Visibility.Visible

            ' The inner If has no Else. Because group has no entry in the highlight pass, a group
            ' that is used but not mapped leaves cb_group at whatever visibility it had before.
            If m_geom.g_isAES_group = True Then Me.cb_group.Visibility = Visibility.Visible
        Else
            Me.img_group.Visibility = Visibility.Collapsed
            Me.txt_group.Visibility = Visibility.Collapsed
            Me.lbl_group.Visibility = Visibility.Collapsed
            Me.cb_group.Visibility = Visibility.Collapsed
        End If

        ' x and the other plain positional rows behave like group. Their picker is never collapsed
        ' while the field is used.
        If m_geom.g_isUsed_x = True Then
            Me.img_x.Visibility = Visibility.Visible
            Me.txt_x.Visibility = Visibility.Visible
            Me.lbl_x.Visibility = Visibility.Visible

            If m_geom.g_isAES_x = True Then Me.cb_x.Visibility = Visibility.Visible
        Else
            Me.img_x.Visibility = Visibility.Collapsed
            Me.txt_x.Visibility = Visibility.Collapsed
            Me.lbl_x.Visibility = Visibility.Collapsed
            Me.cb_x.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_xend = True Then
            Me.img_xend.Visibility = Visibility.Visible
            Me.txt_xend.Visibility = Visibility.Visible
            Me.lbl_xend.Visibility = Visibility.Visible

            If m_geom.g_isAES_xend = True Then Me.cb_xend.Visibility = Visibility.Visible
        Else
            Me.img_xend.Visibility = Visibility.Collapsed
            Me.txt_xend.Visibility = Visibility.Collapsed
            Me.lbl_xend.Visibility = Visibility.Collapsed
            Me.cb_xend.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_xmax = True Then
            Me.img_xmax.Visibility = Visibility.Visible
            Me.txt_xmax.Visibility = Visibility.Visible
            Me.lbl_xmax.Visibility = Visibility.Visible

            If m_geom.g_isAES_xmax = True Then Me.cb_xmax.Visibility = Visibility.Visible
        Else
            Me.img_xmax.Visibility = Visibility.Collapsed
            Me.txt_xmax.Visibility = Visibility.Collapsed
            Me.lbl_xmax.Visibility = Visibility.Collapsed
            Me.cb_xmax.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_xmin = True Then
            Me.img_xmin.Visibility = Visibility.Visible
            Me.txt_xmin.Visibility = Visibility.Visible
            Me.lbl_xmin.Visibility = Visibility.Visible

            If m_geom.g_isAES_xmin = True Then Me.cb_xmin.Visibility = Visibility.Visible
        Else
            Me.img_xmin.Visibility = Visibility.Collapsed
            Me.txt_xmin.Visibility = Visibility.Collapsed
            Me.lbl_xmin.Visibility = Visibility.Collapsed
            Me.cb_xmin.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_xintercept = True Then
            Me.img_xintercept.Visibility = Visibility.Visible
            Me.txt_xintercept.Visibility = Visibility.Visible
            Me.lbl_xintercept.Visibility = Visibility.Visible

            ' For xintercept, the highlight pass has already collapsed cb_xintercept when it is
            ' unmapped. Here the inner If only needs to show it.
            If m_geom.g_isAES_xintercept = True Then Me.cb_xintercept.Visibility = Visibility.Visible
        Else
            Me.img_xintercept.Visibility = Visibility.Collapsed
            Me.txt_xintercept.Visibility = Visibility.Collapsed
            Me.lbl_xintercept.Visibility = Visibility.Collapsed
            Me.cb_xintercept.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_yintercept = True Then
            Me.img_yintercept.Visibility = Visibility.Visible
            Me.txt_yintercept.Visibility = Visibility.Visible
            Me.lbl_yintercept.Visibility = Visibility.Visible

            If m_geom.g_isAES_yintercept = True Then Me.cb_yintercept.Visibility = Visibility.Visible
        Else
            Me.img_yintercept.Visibility = Visibility.Collapsed
            Me.txt_yintercept.Visibility = Visibility.Collapsed
            Me.lbl_yintercept.Visibility = Visibility.Collapsed
            Me.cb_yintercept.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_slope = True Then
            Me.img_slope.Visibility = Visibility.Visible
            Me.txt_slope.Visibility = Visibility.Visible
            Me.lbl_slope.Visibility = Visibility.Visible

            If m_geom.g_isAES_slope = True Then Me.cb_slope.Visibility = Visibility.Visible
        Else
            Me.img_slope.Visibility = Visibility.Collapsed
            Me.txt_slope.Visibility = Visibility.Collapsed
            Me.lbl_slope.Visibility = Visibility.Collapsed
            Me.cb_slope.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_intercept = True Then
            Me.img_intercept.Visibility = Visibility.Visible
            Me.txt_intercept.Visibility = Visibility.Visible
            Me.lbl_intercept.Visibility = Visibility.Visible

            If m_geom.g_isAES_intercept = True Then Me.cb_intercept.Visibility = Visibility.Visible
        Else
            Me.img_intercept.Visibility = Visibility.Collapsed
            Me.txt_intercept.Visibility = Visibility.Collapsed
            Me.lbl_intercept.Visibility = Visibility.Collapsed
            Me.cb_intercept.Visibility = Visibility.Collapsed
        End If

        ' y, yend, ymax, ymin and z repeat the group pattern. None of them has a highlight-pass
        ' entry to collapse an unmapped picker.
        If m_geom.g_isUsed_y = True Then
            Me.img_y.Visibility = Visibility.Visible
            Me.txt_y.Visibility = Visibility.Visible
            Me.lbl_y.Visibility = Visibility.Visible

            If m_geom.g_isAES_y = True Then Me.cb_y.Visibility = Visibility.Visible
        Else
            Me.img_y.Visibility = Visibility.Collapsed
            Me.txt_y.Visibility = Visibility.Collapsed
            Me.lbl_y.Visibility = Visibility.Collapsed
            Me.cb_y.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_yend = True Then
            Me.img_yend.Visibility = Visibility.Visible
            Me.txt_yend.Visibility = Visibility.Visible
            Me.lbl_yend.Visibility = Visibility.Visible

            If m_geom.g_isAES_yend = True Then Me.cb_yend.Visibility = Visibility.Visible
        Else
            Me.img_yend.Visibility = Visibility.Collapsed
            Me.txt_yend.Visibility = Visibility.Collapsed
            Me.lbl_yend.Visibility = Visibility.Collapsed
            Me.cb_yend.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_ymax = True Then
            Me.img_ymax.Visibility = Visibility.Visible
            Me.txt_ymax.Visibility = Visibility.Visible
            Me.lbl_ymax.Visibility = Visibility.Visible

            If m_geom.g_isAES_ymax = True Then Me.cb_ymax.Visibility = Visibility.Visible
        Else
            Me.img_ymax.Visibility = Visibility.Collapsed
            Me.txt_ymax.Visibility = Visibility.Collapsed
            Me.lbl_ymax.Visibility = Visibility.Collapsed
            Me.cb_ymax.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_ymin = True Then
            Me.img_ymin.Visibility = Visibility.Visible
            Me.txt_ymin.Visibility = Visibility.Visible
            Me.lbl_ymin.Visibility = Visibility.Visible

            If m_geom.g_isAES_ymin = True Then Me.cb_ymin.Visibility = Visibility.Visible
        Else
            Me.img_ymin.Visibility = Visibility.Collapsed
            Me.txt_ymin.Visibility = Visibility.Collapsed
            Me.lbl_ymin.Visibility = Visibility.Collapsed
            Me.cb_ymin.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_z = True Then
            Me.img_z.Visibility = Visibility.Visible
            Me.txt_z.Visibility = Visibility.Visible
            Me.lbl_z.Visibility = Visibility.Visible

            If m_geom.g_isAES_z = True Then Me.cb_z.Visibility = Visibility.Visible
        Else
            Me.img_z.Visibility = Visibility.Collapsed
            Me.txt_z.Visibility = Visibility.Collapsed
            Me.lbl_z.Visibility = Visibility.Collapsed
            Me.cb_z.Visibility = Visibility.Collapsed
        End If

        'IMAGE
        If m_geom.g_isUsed_lower = True Then
            ' For lower, middle and upper, both passes agree. An unmapped picker is collapsed in
            ' the highlight pass, and an unused row is collapsed here.
            Me.img_lower.Visibility = Visibility.Visible
            Me.txt_lower.Visibility = Visibility.Visible
            Me.lbl_lower.Visibility = Visibility.Visible

            If m_geom.g_isAES_lower = True Then Me.cb_lower.Visibility = Visibility.Visible
        Else
            Me.img_lower.Visibility = Visibility.Collapsed
            Me.txt_lower.Visibility = Visibility.Collapsed
            Me.lbl_lower.Visibility = Visibility.Collapsed
            Me.cb_lower.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_middle = True Then
            Me.img_middle.Visibility = Visibility.Visible
            Me.txt_middle.Visibility = Visibility.Visible
            Me.lbl_middle.Visibility = Visibility.Visible

            If m_geom.g_isAES_middle = True Then Me.cb_middle.Visibility = Visibility.Visible
        Else
            Me.img_middle.Visibility = Visibility.Collapsed
            Me.txt_middle.Visibility = Visibility.Collapsed
            Me.lbl_middle.Visibility = Visibility.Collapsed
            Me.cb_middle.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_upper = True Then
            Me.img_upper.Visibility = Visibility.Visible
            Me.txt_upper.Visibility = Visibility.Visible
            Me.lbl_upper.Visibility = Visibility.Visible

            If m_geom.g_isAES_upper = True Then Me.cb_upper.Visibility = Visibility.Visible
        Else
            Me.img_upper.Visibility = Visibility.Collapsed
            Me.txt_upper.Visibility = Visibility.Collapsed
            Me.lbl_upper.Visibility = Visibility.Collapsed
            Me.cb_upper.Visibility = Visibility.Collapsed
        End If


        ' For composite fields, the outer control's Visibility is set. Collapsing it also hides
        ' its inner txt_T.
        If m_geom.g_isUsed_alpha = True Then
            Me.img_alpha.Visibility = Visibility.Visible
            Me.txt_alpha.Visibility = Visibility.Visible
            Me.lbl_alpha.Visibility = Visibility.Visible

            If m_geom.g_isAES_alpha = True Then Me.cb_alpha.Visibility = Visibility.Visible
        Else
            Me.img_alpha.Visibility = Visibility.Collapsed
            Me.txt_alpha.Visibility = Visibility.Collapsed
            Me.lbl_alpha.Visibility = Visibility.Collapsed
            Me.cb_alpha.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_color = True Then
            Me.img_color.Visibility = Visibility.Visible
            Me.txt_color.Visibility = Visibility.Visible
            Me.lbl_color.Visibility = Visibility.Visible

            If m_geom.g_isAES_color = True Then Me.cb_color.Visibility = Visibility.Visible
        Else
            Me.img_color.Visibility = Visibility.Collapsed
            Me.txt_color.Visibility = Visibility.Collapsed
            Me.lbl_color.Visibility = Visibility.Collapsed
            Me.cb_color.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_fill = True Then
            Me.img_fill.Visibility = Visibility.Visible
            Me.txt_fill.Visibility = Visibility.Visible
            Me.lbl_fill.Visibility = Visibility.Visible

            If m_geom.g_isAES_fill = True Then Me.cb_fill.Visibility = Visibility.Visible
        Else
            Me.img_fill.Visibility = Visibility.Collapsed
            Me.txt_fill.Visibility = Visibility.Collapsed
            Me.lbl_fill.Visibility = Visibility.Collapsed
            Me.cb_fill.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_size = True Then
            Me.img_size.Visibility = Visibility.Visible
            Me.txt_size.Visibility = Visibility.Visible
            Me.lbl_size.Visibility = Visibility.Visible

            If m_geom.g_isAES_size = True Then Me.cb_size.Visibility = Visibility.Visible
        Else
            Me.img_size.Visibility = Visibility.Collapsed
            Me.txt_size.Visibility = Visibility.Collapsed
            Me.lbl_size.Visibility = Visibility.Collapsed
            Me.cb_size.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_stroke = True Then
            Me.img_stroke.Visibility = Visibility.Visible
            Me.txt_stroke.Visibility = Visibility.Visible
            Me.lbl_stroke.Visibility = Visibility.Visible

            If m_geom.g_isAES_stroke = True Then Me.cb_stroke.Visibility = Visibility.Visible
        Else
            Me.img_stroke.Visibility = Visibility.Collapsed
            Me.txt_stroke.Visibility = Visibility.Collapsed
            Me.lbl_stroke.Visibility = Visibility.Collapsed
            Me.cb_stroke.Visibility = Visibility.Collapsed
        End If
        ' The lineheight row is handled the same way as the composite rows around it, because only
        ' visibility is set here.
        If m_geom.g_isUsed_lineheight = True Then
            Me.img_lineheight.Visibility = Visibility.Visible
            Me.txt_lineheight.Visibility = Visibility.Visible
            Me.lbl_lineheight.Visibility = Visibility.Visible

            If m_geom.g_isAES_lineheight = True Then Me.cb_lineheight.Visibility = Visibility.Visible
        Else
            Me.img_lineheight.Visibility = Visibility.Collapsed
            Me.txt_lineheight.Visibility = Visibility.Collapsed
            Me.lbl_lineheight.Visibility = Visibility.Collapsed
            Me.cb_lineheight.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_shape = True Then
            Me.img_shape.Visibility = Visibility.Visible
            Me.txt_shape.Visibility = Visibility.Visible
            Me.lbl_shape.Visibility = Visibility.Visible

            If m_geom.g_isAES_shape = True Then Me.cb_shape.Visibility = Visibility.Visible
        Else
            Me.img_shape.Visibility = Visibility.Collapsed
            Me.txt_shape.Visibility = Visibility.Collapsed
            Me.lbl_shape.Visibility = Visibility.Collapsed
            Me.cb_shape.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_linetype = True Then
            Me.img_linetype.Visibility = Visibility.Visible
            Me.txt_linetype.Visibility = Visibility.Visible
            Me.lbl_linetype.Visibility = Visibility.Visible

            If m_geom.g_isAES_linetype = True Then Me.cb_linetype.Visibility = Visibility.Visible
        Else
            Me.img_linetype.Visibility = Visibility.Collapsed
            Me.txt_linetype.Visibility = Visibility.Collapsed
            Me.lbl_linetype.Visibility = Visibility.Collapsed
            Me.cb_linetype.Visibility = Visibility.Collapsed
        End If
        'text
        If m_geom.g_isUsed_label = True Then
            Me.img_label.Visibility = Visibility.Visible
            Me.txt_label.Visibility = Visibility.Visible
            Me.lbl_label.Visibility = Visibility.Visible

            If m_geom.g_isAES_label = True Then Me.cb_label.Visibility = Visibility.Visible
        Else
            Me.img_label.Visibility = Visibility.Collapsed
            Me.txt_label.Visibility = Visibility.Collapsed
            Me.lbl_label.Visibility = Visibility.Collapsed
            Me.cb_label.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_family = True Then
            Me.img_family.Visibility = Visibility.Visible
            Me.txt_family.Visibility = Visibility.Visible
            Me.lbl_family.Visibility = Visibility.Visible

            If m_geom.g_isAES_family = True Then Me.cb_family.Visibility = Visibility.Visible
        Else
            Me.img_family.Visibility = Visibility.Collapsed
            Me.txt_family.Visibility = Visibility.Collapsed
            Me.lbl_family.Visibility = Visibility.Collapsed
            Me.cb_family.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_fontface = True Then
            Me.img_fontface.Visibility = Visibility.Visible
            Me.txt_fontface.Visibility = Visibility.Visible
            Me.lbl_fontface.Visibility = Visibility.Visible

            If m_geom.g_isAES_fontface = True Then Me.cb_fontface.Visibility = Visibility.Visible
        Else
            Me.img_fontface.Visibility = Visibility.Collapsed
            Me.txt_fontface.Visibility = Visibility.Collapsed
            Me.lbl_fontface.Visibility = Visibility.Collapsed
            Me.cb_fontface.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_hjust = True Then
            Me.img_hjust.Visibility = Visibility.Visible
            Me.txt_hjust.Visibility = Visibility.Visible
            Me.lbl_hjust.Visibility = Visibility.Visible

            If m_geom.g_isAES_hjust = True Then Me.cb_hjust.Visibility = Visibility.Visible
        Else
            Me.img_hjust.Visibility = Visibility.Collapsed
            Me.txt_hjust.Visibility = Visibility.Collapsed
            Me.lbl_hjust.Visibility = Visibility.Collapsed
            Me.cb_hjust.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_vjust = True Then
            Me.img_vjust.Visibility = Visibility.Visible
            Me.txt_vjust.Visibility = Visibility.Visible
            Me.lbl_vjust.Visibility = Visibility.Visible

            If m_geom.g_isAES_vjust = True Then Me.cb_vjust.Visibility = Visibility.Visible
        Else
            Me.img_vjust.Visibility = Visibility.Collapsed
            Me.txt_vjust.Visibility = Visibility.Collapsed
            Me.lbl_vjust.Visibility = Visibility.Collapsed
            Me.cb_vjust.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_angle = True Then
            Me.img_angle.Visibility = Visibility.Visible
            Me.txt_angle.Visibility = Visibility.Visible
            Me.lbl_angle.Visibility = Visibility.Visible

            If m_geom.g_isAES_angle = True Then Me.cb_angle.Visibility = Visibility.Visible
        Else
            Me.img_angle.Visibility = Visibility.Collapsed
            Me.txt_angle.Visibility = Visibility.Collapsed
            Me.lbl_angle.Visibility = Visibility.Collapsed
            Me.cb_angle.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_weigth = True Then
            Me.img_weigth.Visibility = Visibility.Visible
            Me.txt_weigth.Visibility = Visibility.Visible
            Me.lbl_weigth.Visibility = Visibility.Visible

            If m_geom.g_isAES_weigth = True Then Me.cb_weigth.Visibility = Visibility.Visible
        Else
            Me.img_weigth.Visibility = Visibility.Collapsed
            Me.txt_weigth.Visibility = Visibility.Collapsed
            Me.lbl_weigth.Visibility = Visibility.Collapsed
            Me.cb_weigth.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_width = True Then
            Me.img_width.Visibility = Visibility.Visible
            Me.txt_width.Visibility = Visibility.Visible
            Me.lbl_width.Visibility = Visibility.Visible

            If m_geom.g_isAES_width = True Then Me.cb_width.Visibility = Visibility.Visible
        Else
            Me.img_width.Visibility = Visibility.Collapsed
            Me.txt_width.Visibility = Visibility.Collapsed
            Me.lbl_width.Visibility = Visibility.Collapsed
            Me.cb_width.Visibility = Visibility.Collapsed
        End If
        ' The height row mixes spellings: img_heigth and cb_heigth sit beside txt_height and
        ' lbl_height. All four are driven by g_isUsed_height.
        If m_geom.g_isUsed_height = True Then
            Me.img_heigth.Visibility = Visibility.Visible
            Me.txt_height.Visibility = Visibility.Visible
            Me.lbl_height.Visibility = Visibility.Visible

            If m_geom.g_isAES_height = True Then Me.cb_heigth.Visibility = Visibility.Visible
        Else
            Me.img_heigth.Visibility = Visibility.Collapsed
            Me.txt_height.Visibility = Visibility.Collapsed
            Me.lbl_height.Visibility = Visibility.Collapsed
            Me.cb_heigth.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_radius = True Then
            Me.img_radius.Visibility = Visibility.Visible
            Me.txt_radius.Visibility = Visibility.Visible
            Me.lbl_radius.Visibility = Visibility.Visible

            If m_geom.g_isAES_radius = True Then Me.cb_radius.Visibility = Visibility.Visible
        Else
            Me.img_radius.Visibility = Visibility.Collapsed
            Me.txt_radius.Visibility = Visibility.Collapsed
            Me.lbl_radius.Visibility = Visibility.Collapsed
            Me.cb_radius.Visibility = Visibility.Collapsed
        End If

        'maps
        If m_geom.g_isUsed_frame = True Then
            ' The frame row uses lbl_Frame as its label. It is the same control whose IsChecked
            ' was set earlier.
            Me.img_frame.Visibility = Visibility.Visible
            Me.txt_frame.Visibility = Visibility.Visible
            Me.lbl_Frame.Visibility = Visibility.Visible

            If m_geom.g_isAES_frame = True Then Me.cb_frame.Visibility = Visibility.Visible
        Else
            Me.img_frame.Visibility = Visibility.Collapsed
            Me.txt_frame.Visibility = Visibility.Collapsed
            Me.lbl_Frame.Visibility = Visibility.Collapsed
            Me.cb_frame.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_text = True Then
            Me.img_Text.Visibility = Visibility.Visible
            Me.txt_Text.Visibility = Visibility.Visible
            Me.lbl_Text.Visibility = Visibility.Visible

            If m_geom.g_isAES_text = True Then Me.cb_Text.Visibility = Visibility.Visible
        Else
            Me.img_Text.Visibility = Visibility.Collapsed
            Me.txt_Text.Visibility = Visibility.Collapsed
            Me.lbl_Text.Visibility = Visibility.Collapsed
            Me.cb_Text.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_ids = True Then
            Me.img_ids.Visibility = Visibility.Visible
            Me.txt_ids.Visibility = Visibility.Visible
            Me.lbl_ids.Visibility = Visibility.Visible

            If m_geom.g_isAES_ids = True Then Me.cb_ids.Visibility = Visibility.Visible
        Else
            Me.img_ids.Visibility = Visibility.Collapsed
            Me.txt_ids.Visibility = Visibility.Collapsed
            Me.lbl_ids.Visibility = Visibility.Collapsed
            Me.cb_ids.Visibility = Visibility.Collapsed
        End If
        ' cb_map is shown only when map is both used and mapped, and no earlier step sets its
        ' visibility. So when map is used but unmapped, cb_map keeps its previous state. Its items
        ' are data set names, not columns.
        If m_geom.g_isUsed_map = True Then
            Me.img_map.Visibility = Visibility.Visible
            Me.txt_map.Visibility = Visibility.Visible
            Me.lbl_map.Visibility = Visibility.Visible

            If m_geom.g_isAES_map = True Then Me.cb_map.Visibility = Visibility.Visible
        Else
            Me.img_map.Visibility = Visibility.Collapsed
            Me.txt_map.Visibility = Visibility.Collapsed
            Me.lbl_map.Visibility = Visibility.Collapsed
            Me.cb_map.Visibility = Visibility.Collapsed
        End If
        ' cb_mapID likewise has no earlier visibility step. A used but unmapped mapId leaves it as
        ' it was.
        If m_geom.g_isUsed_mapId = True Then
            Me.img_mapID.Visibility = Visibility.Visible
            Me.txt_mapID.Visibility = Visibility.Visible
            Me.lbl_mapID.Visibility = Visibility.Visible

            If m_geom.g_isAES_mapId = True Then Me.cb_mapID.Visibility = Visibility.Visible
        Else
            Me.img_mapID.Visibility = Visibility.Collapsed
            Me.txt_mapID.Visibility = Visibility.Collapsed
            Me.lbl_mapID.Visibility = Visibility.Collapsed
            Me.cb_mapID.Visibility = Visibility.Collapsed
        End If

        'spine
        If m_geom.g_isUsed_scale = True Then
            ' The spine rows from scale onward had their pickers already collapsed in the
            ' highlight pass when unmapped. Here unused rows are hidden completely.
            Me.img_scale.Visibility = Visibility.Visible
            Me.txt_scale.Visibility = Visibility.Visible
            Me.lbl_scale.Visibility = Visibility.Visible

            If m_geom.g_isAES_scale = True Then Me.cb_scale.Visibility = Visibility.Visible
        Else
            Me.img_scale.Visibility = Visibility.Collapsed
            Me.txt_scale.Visibility = Visibility.Collapsed
            Me.lbl_scale.Visibility = Visibility.Collapsed
            Me.cb_scale.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_rel_min_height = True Then
            Me.img_rel_min_height.Visibility = Visibility.Visible
            Me.txt_rel_min_height.Visibility = Visibility.Visible
            Me.lbl_rel_min_height.Visibility = Visibility.Visible

            If m_geom.g_isAES_rel_min_height = True Then Me.cb_rel_min_height.Visibility = Visibility.Visible
        Else
            Me.img_rel_min_height.Visibility = Visibility.Collapsed
            Me.txt_rel_min_height.Visibility = Visibility.Collapsed
            Me.lbl_rel_min_height.Visibility = Visibility.Collapsed
            Me.cb_rel_min_height.Visibility = Visibility.Collapsed
        End If
        If m_geom.g_isUsed_min_height = True Then
            Me.img_min_height.Visibility = Visibility.Visible
            Me.txt_min_height.Visibility = Visibility.Visible
            Me.lbl_min_height.Visibility = Visibility.Visible

            If m_geom.g_isAES_min_height = True Then Me.cb_min_height.Visibility = Visibility.Visible
        Else
            Me.img_min_height.Visibility = Visibility.Collapsed
            Me.txt_min_height.Visibility = Visibility.Collapsed
            Me.lbl_min_height.Visibility = Visibility.Collapsed
            Me.cb_min_height.Visibility = Visibility.Collapsed
        End If

        ' Visual Basic ignores case in identifiers, so g_isUSed_min_width refers to the same
        ' member however its letters are capitalised.
        If m_geom.g_isUSed_min_width = True Then
            Me.img_min_width.Visibility = Visibility.Visible
            Me.txt_min_width.Visibility = Visibility.Visible
            Me.lbl_min_width.Visibility = Visibility.Visible

            If m_geom.g_isAES_min_width = True Then Me.cb_min_width.Visibility = Visibility.Visible
        Else
            Me.img_min_width.Visibility = Visibility.Collapsed
            Me.txt_min_width.Visibility = Visibility.Collapsed
            Me.lbl_min_width.Visibility = Visibility.Collapsed
            Me.cb_min_width.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_area = True Then
            Me.img_area.Visibility = Visibility.Visible
            Me.txt_area.Visibility = Visibility.Visible
            Me.lbl_area.Visibility = Visibility.Visible

            If m_geom.g_isAES_area = True Then Me.cb_area.Visibility = Visibility.Visible
        Else
            Me.img_area.Visibility = Visibility.Collapsed
            Me.txt_area.Visibility = Visibility.Collapsed
            Me.lbl_area.Visibility = Visibility.Collapsed
            Me.cb_area.Visibility = Visibility.Collapsed
        End If


        ' subgroup and conds rows follow the standard show-or-collapse pattern.
        If m_geom.g_isUsed_subgroup = True Then
            Me.img_subgroup.Visibility = Visibility.Visible
            Me.txt_subgroup.Visibility = Visibility.Visible
            Me.lbl_subgroup.Visibility = Visibility.Visible

            If m_geom.g_isAES_subgroup = True Then Me.cb_subgroup.Visibility = Visibility.Visible
        Else
            Me.img_subgroup.Visibility = Visibility.Collapsed
            Me.txt_subgroup.Visibility = Visibility.Collapsed
            Me.lbl_subgroup.Visibility = Visibility.Collapsed
            Me.cb_subgroup.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_conds = True Then
            Me.img_conds.Visibility = Visibility.Visible
            Me.txt_conds.Visibility = Visibility.Visible
            Me.lbl_conds.Visibility = Visibility.Visible

            If m_geom.g_isAES_conds = True Then Me.cb_conds.Visibility = Visibility.Visible
        Else
            Me.img_conds.Visibility = Visibility.Collapsed
            Me.txt_conds.Visibility = Visibility.Collapsed
            Me.lbl_conds.Visibility = Visibility.Collapsed
            Me.cb_conds.Visibility = Visibility.Collapsed
        End If

        ' The contour rows x0, y0 and r follow, then start, end and r0 before explode.
        If m_geom.g_isUsed_x0 = True Then
            Me.img_x0.Visibility = Visibility.Visible
            Me.txt_x0.Visibility = Visibility.Visible
            Me.lbl_x0.Visibility = Visibility.Visible

            If m_geom.g_isAES_x0 = True Then Me.cb_x0.Visibility = Visibility.Visible
        Else
            Me.img_x0.Visibility = Visibility.Collapsed
            Me.txt_x0.Visibility = Visibility.Collapsed
            Me.lbl_x0.Visibility = Visibility.Collapsed
            Me.cb_x0.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_y0 = True Then
            Me.img_y0.Visibility = Visibility.Visible
            Me.txt_y0.Visibility = Visibility.Visible
            Me.lbl_y0.Visibility = Visibility.Visible

            If m_geom.g_isAES_y0 = True Then Me.cb_y0.Visibility = Visibility.Visible
        Else
            Me.img_y0.Visibility = Visibility.Collapsed
            Me.txt_y0.Visibility = Visibility.Collapsed
            Me.lbl_y0.Visibility = Visibility.Collapsed
            Me.cb_y0.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_r = True Then
            Me.img_r.Visibility = Visibility.Visible
            Me.txt_r.Visibility = Visibility.Visible
            Me.lbl_r.Visibility = Visibility.Visible

            If m_geom.g_isAES_r = True Then Me.cb_r.Visibility = Visibility.Visible
        Else
            Me.img_r.Visibility = Visibility.Collapsed
            Me.txt_r.Visibility = Visibility.Collapsed
            Me.lbl_r.Visibility = Visibility.Collapsed
            Me.cb_r.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_start = True Then
            Me.img_start.Visibility = Visibility.Visible
            Me.txt_start.Visibility = Visibility.Visible
            Me.lbl_start.Visibility = Visibility.Visible

            If m_geom.g_isAES_start = True Then Me.cb_start.Visibility = Visibility.Visible
        Else
            Me.img_start.Visibility = Visibility.Collapsed
            Me.txt_start.Visibility = Visibility.Collapsed
            Me.lbl_start.Visibility = Visibility.Collapsed
            Me.cb_start.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_end = True Then
            Me.img_end.Visibility = Visibility.Visible
            Me.txt_end.Visibility = Visibility.Visible
            Me.lbl_end.Visibility = Visibility.Visible

            If m_geom.g_isAES_end = True Then Me.cb_end.Visibility = Visibility.Visible
        Else
            Me.img_end.Visibility = Visibility.Collapsed
            Me.txt_end.Visibility = Visibility.Collapsed
            Me.lbl_end.Visibility = Visibility.Collapsed
            Me.cb_end.Visibility = Visibility.Collapsed
        End If

        If m_geom.g_isUsed_r0 = True Then
            Me.img_r0.Visibility = Visibility.Visible
            Me.txt_r0.Visibility = Visibility.Visible
            Me.lbl_r0.Visibility = Visibility.Visible

            If m_geom.g_isAES_r0 = True Then Me.cb_r0.Visibility = Visibility.Visible
        Else
            Me.img_r0.Visibility = Visibility.Collapsed
            Me.txt_r0.Visibility = Visibility.Collapsed
            Me.lbl_r0.Visibility = Visibility.Collapsed
            Me.cb_r0.Visibility = Visibility.Collapsed
        End If

        ' explode is the only row whose not-used branch sits after End If instead of in an Else.
        ' The early exit inside this block is what separates the two branches.
        If m_geom.g_isUsed_explode = True Then
            Me.img_explode.Visibility = Visibility.Visible
            Me.txt_explode.Visibility = Visibility.Visible
            Me.lbl_explode.Visibility = Visibility.Visible

            If m_geom.g_isAES_explode = True Then Me.cb_explode.Visibility = Visibility.Visible
            ' Exit Sub turns the four lines after End If into the unused branch for explode. Any
            ' step appended at the end of this method will run only when the layer does not use
            ' explode.
            Exit Sub
        End If
        ' These lines run only when g_isUsed_explode is False. They hide the whole explode row,
        ' including a cb_explode that the highlight pass made Visible because explode was mapped.
        Me.img_explode.Visibility = Visibility.Collapsed
        Me.txt_explode.Visibility = Visibility.Collapsed
        Me.lbl_explode.Visibility = Visibility.Collapsed
        Me.cb_explode.Visibility = Visibility.Collapsed

    End Sub

End Class
