' Shows an editor for the data-processing step the user picks in lst_DataObjects. The selection
' handler reads the chosen item and maps its runtime type name to a property panel class. It gives
' that panel the item through CurrentObject and mounts the panel as the single child of
' cDataProperties. Both controls are shared state of the cPlotDefinition user control, and once a
' selection exists the host is cleared first, so at most one panel is mounted at a time. Several
' step types reuse one panel class, and any exception during this work is shown in an error box
' instead of leaving the event.
#Region " Imports "
Imports System.Windows.Forms


Imports System.Data.OleDb
Imports System.Windows
Imports System.Management
Imports Xceed
Imports Xceed.Wpf.AvalonDock.Layout
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports unvell.ReoGrid
Imports FastColoredTextBoxNS
#End Region

Partial Public Class cPlotDefinition
    Inherits System.Windows.Controls.UserControl


#Region " Data "
    ''' <summary>
    ''' Runs when the selection of the step list changes. Neither sender nor e is read, so the added
    ''' and removed items carried in e are ignored. The handler works only from the list's current
    ''' selection, so the outcome depends only on what is selected now.
    ''' </summary>
    Private Sub lst_DataObjects_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)

        ' A failed CType or a throwing panel constructor ends up in the Catch before Child is
        ' assigned, which shows the message. The panel stays cleared.
        Try

            ' When the list has nothing selected, SelectedItem is Nothing. This test comes before
            ' the clear below, so in that case the return leaves whichever panel was last mounted
            ' still showing in cDataProperties.
            If IsNothing(lst_DataObjects.SelectedItem) Then
                Exit Sub
            End If
            ' The clear happens once a selection exists and before the count check, so every later
            ' path starts from an empty host. A multi-selection, an item whose type name has no
            ' case, or a failure caught below all leave cDataProperties blank rather than showing
            ' an earlier step's editor.
            cDataProperties.Child = Nothing
            ' Only a single selected step gets an editor. With SelectedItems.Count of 2 or more,
            ' SelectedItem still holds one of the selected items, but nothing is built for it and
            ' the host stays empty after the clear above.
            If lst_DataObjects.SelectedItems.Count = 1 Then
                ' Matching is on the item's ToString, which for a nested class using Object's
                ' default is the full type name with a plus between outer and inner class, for
                ' example Norvetix.DataProcClass+CSV. Lowercasing makes the comparison ignore
                ' case, so every key below must be written in lowercase. Renaming or moving a step
                ' class, or giving it its own ToString, makes it match no case, and the panel then
                ' stays empty.
                Select Case lst_DataObjects.SelectedItem.ToString.ToLower
                    ' The lowered type name is computed once, then compared by plain equality with
                    ' each key from the top, and the first equal key wins. Every key here is
                    ' distinct, so the order of the cases does not change which panel is chosen.
                    ' Each case builds a new panel instance on every selection, so no panel state
                    ' carries over from one selected step to the next; what a panel shows can only
                    ' come from the object it is given.
                    Case Is = "norvetix.dataprocclass+from_console"
                        Dim properties = New prop_from_console()
                        ' The CType to the concrete nested class matches the class whose name was
                        ' just compared, so for a real from_console step the cast succeeds. If
                        ' some other type's ToString produced this same text, the cast would throw
                        ' InvalidCastException, which goes to the Catch.
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.from_console)
                        ' The panel gets its CurrentObject before it is placed in the host, so it
                        ' is already bound to the step when it enters the visual tree. The other
                        ' cases keep this same order: create, assign, mount.
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+csv"
                        Dim properties = New prop_csv()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.CSV)
                        cDataProperties.Child = properties
                    ' The create step is handed over as the untyped SelectedItem with no CType,
                    ' and the same prop_create panel also serves the custom step below, so that
                    ' panel receives two different step classes. Any conversion needed happens at
                    ' the CurrentObject assignment, and a failure there lands in the Catch with
                    ' the host left empty.
                    Case Is = "norvetix.dataprocclass+create"
                        Dim properties = New prop_create()
                        properties.CurrentObject = lst_DataObjects.SelectedItem

                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+database"
                        Dim properties = New prop_database()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.Database)
                        cDataProperties.Child = properties
                    ' A custom step reuses prop_create, so selecting one shows the same editor as
                    ' a create step, fed the custom object uncast.
                    Case Is = "norvetix.dataprocclass+custom"
                        Dim properties = New prop_create()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    ' Tracing an excel step: its ToString ends in +excel, lowering leaves that
                    ' unchanged, the text equals this key, and the cast to DataProcClass.excel
                    ' succeeds, so a prop_excel bound to that step is mounted.
                    Case Is = "norvetix.dataprocclass+excel"
                        Dim properties = New prop_excel()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.excel)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+dbf"
                        Dim properties = New prop_dbf()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.dbf)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+maps"
                        Dim properties = New prop_maps()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.maps)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_sql"
                        Dim properties = New prop_data_sql()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_sql)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_r"
                        Dim properties = New prop_data_r()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_r)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_gather"
                        Dim properties = New prop_data_gather()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_gather)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_spread"
                        Dim properties = New prop_data_spread()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_spread)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_unite"
                        Dim properties = New prop_data_unite()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_unite)
                        cDataProperties.Child = properties
                    ' Because the match is exact equality, data_separate does not also catch
                    ' data_separate_rows in the next case, even though one key begins with the
                    ' other. Each gets its own panel class.
                    Case Is = "norvetix.dataprocclass+data_separate"
                        Dim properties = New prop_data_separate()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_separate)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_separate_rows"
                        Dim properties = New prop_data_separate_rows()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_separate_rows)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_drop_na"
                        Dim properties = New prop_data_drop_na()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_drop_na)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_replace_na"
                        Dim properties = New prop_data_replace_na()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_replace_na)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_fill_na"
                        Dim properties = New prop_data_fill_na()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_fill_na)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_complete"
                        Dim properties = New prop_data_complete()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_complete)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_select"
                        Dim properties = New prop_data_select()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_select)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_rename"
                        Dim properties = New prop_data_rename()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_rename)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_arrange"
                        Dim properties = New prop_data_arrange()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_arrange)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_distinct"
                        Dim properties = New prop_data_distinct()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_distinct)
                        cDataProperties.Child = properties

                    ' data_sample_n and data_sample_frac share prop_data_sample and are both
                    ' passed uncast. For a data_sample_frac step, the lowered name fails this key
                    ' and equals the next one, so it gets a prop_data_sample built exactly as for
                    ' data_sample_n.
                    Case Is = "norvetix.dataprocclass+data_sample_n"
                        Dim properties = New prop_data_sample()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_sample_frac"
                        Dim properties = New prop_data_sample()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_slice"
                        Dim properties = New prop_data_slice()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_slice)
                        cDataProperties.Child = properties
                    ' data_top_n is served by prop_top_n, whose name lacks the data_ prefix. This
                    ' mapping cannot be derived from the key text and must be kept by hand.
                    Case Is = "norvetix.dataprocclass+data_top_n"
                        Dim properties = New prop_top_n()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_top_n)
                        cDataProperties.Child = properties
                    ' data_head and data_tail share prop_data_head, each passed uncast, so that
                    ' one panel handles both step classes.
                    Case Is = "norvetix.dataprocclass+data_head"
                        Dim properties = New prop_data_head()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    ' For a selected data_tail step, the lowered name ends in +data_tail and
                    ' equals this key. A prop_data_head is therefore built and given the tail step
                    ' as its CurrentObject.
                    Case Is = "norvetix.dataprocclass+data_tail"
                        Dim properties = New prop_data_head()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_filter"
                        Dim properties = New prop_data_filter()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_filter)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_group_by"
                        Dim properties = New prop_data_group_by()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_group_by)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_summarize"
                        Dim properties = New prop_data_summarize()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_summarize)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_summarize_at"
                        Dim properties = New prop_data_summarize_at()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_summarize_at)
                        cDataProperties.Child = properties
                    ' data_mutate and data_transmute both open prop_data_mutate with the item
                    ' passed uncast. Changing how that panel treats CurrentObject affects both
                    ' step types.
                    Case Is = "norvetix.dataprocclass+data_mutate"
                        Dim properties = New prop_data_mutate()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_transmute"
                        Dim properties = New prop_data_mutate()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    ' data_join is cast to its own class. Its prop_data_join panel is separate
                    ' from the panel shared by the set and bind operations that follow.
                    Case Is = "norvetix.dataprocclass+data_join"
                        Dim properties = New prop_data_join()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_join)
                        cDataProperties.Child = properties

                    ' prop_data_intersect is reused for five step types: data_intersect,
                    ' data_union, data_union_all, data_bind_rows and data_bind_cols, each passed
                    ' uncast. data_setdiff, placed among them, is the exception, with its own
                    ' typed panel.
                    Case Is = "norvetix.dataprocclass+data_intersect"
                        Dim properties = New prop_data_intersect()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties

                    Case Is = "norvetix.dataprocclass+data_union"
                        Dim properties = New prop_data_intersect()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_union_all"
                        Dim properties = New prop_data_intersect()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_setdiff"
                        Dim properties = New prop_data_setdiff()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.data_setdiff)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_bind_rows"
                        Dim properties = New prop_data_intersect()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+data_bind_cols"
                        Dim properties = New prop_data_intersect()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties

                    Case Is = "norvetix.dataprocclass+date_parse"
                        Dim properties = New prop_date_parse()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.date_parse)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+date_component"
                        Dim properties = New prop_date_component()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.date_component)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+date_make"
                        Dim properties = New prop_date_make()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.date_make)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+date_update"
                        Dim properties = New prop_date_update()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.date_update)
                        cDataProperties.Child = properties
                    ' date_round, date_floor and date_ceiling all open prop_date_ceiling with the
                    ' item uncast. The panel receives nothing but CurrentObject, so which of the
                    ' three operations it is editing can only be told from the step object itself.
                    Case Is = "norvetix.dataprocclass+date_round"
                        Dim properties = New prop_date_ceiling()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+date_floor"
                        Dim properties = New prop_date_ceiling()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+date_ceiling"
                        Dim properties = New prop_date_ceiling()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+date_add"
                        Dim properties = New prop_date_add()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.date_add)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+date_rollback"
                        Dim properties = New prop_date_rollback()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.date_rollback)
                        cDataProperties.Child = properties
                    ' The key and panel names differ here: a date_set_timezone step opens
                    ' prop_date_force_tz. No naming pattern links them, so renaming either class
                    ' means editing this case by hand.
                    Case Is = "norvetix.dataprocclass+date_set_timezone"
                        Dim properties = New prop_date_force_tz()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.date_set_timezone)
                        cDataProperties.Child = properties

                    Case Is = "norvetix.dataprocclass+factor"
                        Dim properties = New prop_factor()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_anon"
                        Dim properties = New prop_factor_anon()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_anon)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_collapse"
                        Dim properties = New prop_factor_collapse()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_collapse)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_drop"
                        Dim properties = New prop_factor_drop()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_drop)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_expand"
                        Dim properties = New prop_factor_expand()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_expand)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_explicit_na"
                        Dim properties = New prop_factor_explicit_na()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_explicit_na)
                        cDataProperties.Child = properties
                    ' factor_infreq and factor_inorder share prop_factor_inorder, both passed
                    ' uncast.
                    Case Is = "norvetix.dataprocclass+factor_infreq"
                        Dim properties = New prop_factor_inorder()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_inorder"
                        Dim properties = New prop_factor_inorder()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_lump"
                        Dim properties = New prop_factor_lump()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_lump)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_other"
                        Dim properties = New prop_factor_other()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_other)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_recode"
                        Dim properties = New prop_factor_recode()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_recode)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_relevel"
                        Dim properties = New prop_factor_relevel()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_relevel)
                        cDataProperties.Child = properties
                    ' factor_reorder and factor_reorder2 share prop_reorder. The longer key is its
                    ' own equality test and is not caught by the shorter one.
                    Case Is = "norvetix.dataprocclass+factor_reorder"
                        Dim properties = New prop_reorder()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_reorder2"
                        Dim properties = New prop_reorder()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_rev"
                        Dim properties = New prop_factor_rev()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_rev)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_shuffle"
                        Dim properties = New prop_factor_shuffle()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_shuffle)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+factor_shift"
                        Dim properties = New prop_factor_shift()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.factor_shift)
                        cDataProperties.Child = properties

                    ' The key ends in an underscore, so only a nested class named exactly string_
                    ' matches. string_c, string_count and the other string steps are not caught by
                    ' it, because Select Case compares whole strings. The prop_string panel built
                    ' here is reused below for string_length and for several numeric steps.
                    Case Is = "norvetix.dataprocclass+string_"
                        Dim properties = New prop_string()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_c"
                        Dim properties = New prop_string_c()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_c)
                        cDataProperties.Child = properties
                    ' string_count, string_detect and string_extract all open prop_string_count
                    ' with the item uncast, so one panel serves three step classes.
                    Case Is = "norvetix.dataprocclass+string_count"
                        Dim properties = New prop_string_count()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_detect"
                        Dim properties = New prop_string_count()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_extract"
                        Dim properties = New prop_string_count()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    ' string_length reuses the generic prop_string panel rather than a panel of
                    ' its own.
                    Case Is = "norvetix.dataprocclass+string_length"
                        Dim properties = New prop_string()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_locate"
                        Dim properties = New prop_string_locate()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_locate)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_pad"
                        Dim properties = New prop_string_pad()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_pad)
                        cDataProperties.Child = properties
                    ' string_replace_na is listed before string_replace. With equality matching
                    ' the order is irrelevant, and each key maps to its own typed panel.
                    Case Is = "norvetix.dataprocclass+string_replace_na"
                        Dim properties = New prop_string_replace_na()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_replace_na)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_replace"
                        Dim properties = New prop_string_replace()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_replace)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_sub"
                        Dim properties = New prop_string_sub()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_sub)
                        cDataProperties.Child = properties
                    ' string_to_lower, string_to_upper and string_to_title share
                    ' prop_string_to_lower. The panel can tell which conversion applies only from
                    ' the object it is given.
                    Case Is = "norvetix.dataprocclass+string_to_lower"
                        Dim properties = New prop_string_to_lower()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_to_upper"
                        Dim properties = New prop_string_to_lower()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_to_title"
                        Dim properties = New prop_string_to_lower()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_trim"
                        Dim properties = New prop_string_trim()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_trim)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_trunc"
                        Dim properties = New prop_string_trunc()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_trunc)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+string_word"
                        Dim properties = New prop_string_word()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.string_word)
                        cDataProperties.Child = properties

                    ' numeric, numeric_ceiling, numeric_floor and numeric_trunc all reuse
                    ' prop_string uncast, the same panel as string_ and string_length.
                    ' numeric_round below gets its own typed panel instead.
                    Case Is = "norvetix.dataprocclass+numeric"
                        Dim properties = New prop_string()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+numeric_ceiling"
                        Dim properties = New prop_string()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+numeric_floor"
                        Dim properties = New prop_string()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+numeric_trunc"
                        Dim properties = New prop_string()
                        properties.CurrentObject = lst_DataObjects.SelectedItem
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+numeric_round"
                        Dim properties = New prop_numeric_round()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.numeric_round)
                        cDataProperties.Child = properties
                    Case Is = "norvetix.dataprocclass+numeric_math"
                        Dim properties = New prop_numeric_math()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.numeric_math)
                        cDataProperties.Child = properties
                    ' The key must equal the lowered class name letter for letter, so it is
                    ' written exactly as the numeric_recsale class is named.
                    Case Is = "norvetix.dataprocclass+numeric_recsale"
                        Dim properties = New prop_numeric_recsale()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.numeric_recsale)
                        cDataProperties.Child = properties
                    ' numeric_cut is the last key and there is no Case Else. A step of any other
                    ' type, such as a step class with no case here, passes through silently and
                    ' leaves the host empty with no message.
                    Case Is = "norvetix.dataprocclass+numeric_cut"
                        Dim properties = New prop_numeric_cut()
                        properties.CurrentObject = CType(lst_DataObjects.SelectedItem, DataProcClass.numeric_cut)
                        cDataProperties.Child = properties

                End Select
            End If
        Catch ex As Exception
            ' Only ex.Message is shown, in a modal box. The handler returns once it is dismissed,
            ' and the list's selection is not changed back, so the failing step stays selected
            ' with an empty host until another selection is made.
            System.Windows.MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

#End Region

End Class
