' Turns a text key into a new data-processing step and appends it to the dataset currently
' selected in the main window's plot definition. The key picks one of several classes in
' DataProcClass, grouped as table-level steps, date and time steps, factor steps, string steps and
' numeric steps. Each step is built with the current dataset as its constructor argument and then
' added to that same dataset's Objects list. After the append, the plot is reloaded and the new
' step's parent is set to the dataset. If no dataset is selected, or anything in these steps
' throws, the user gets an error message box and no exception reaches the caller.
Imports GMap.NET
Imports GMap.NET.WindowsPresentation
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.Reflection

Imports Xceed.Wpf.AvalonDock
Imports Xceed.Wpf.AvalonDock.Controls
Imports Xceed.Wpf.AvalonDock.Layout
Imports System.Management
Imports System.Windows.Threading
Imports Xceed.Wpf.AvalonDock.Layout.Serialization
Imports System.Data.Odbc
Imports System.Data
Imports FastColoredTextBoxNS
Imports unvell.ReoGrid
Imports System.Data.SqlClient

Partial Module Functions
    ''' <summary>
    ''' Функция добавления обработки в набор данных
    ''' </summary>
    ''' <param name="GeomType"></param>
    Public Sub AddProcToDataset(ByVal GeomType As String)
        ' Any exception thrown inside this block is caught below and its message is shown to the
        ' user.
        Try
            ' The cast assumes the application's main window is MainWindow. Any other window type
            ' raises an exception, which the Catch reports.
            Dim plot As cPlotDefinition = CType(My.Application.MainWindow, MainWindow).myPlotDefinition
            ' When currentDataSet is Nothing, no dataset is selected. The message below is then
            ' the only effect: nothing is constructed, nothing is appended, and LoadPlot is not
            ' called.
            If IsNothing(plot.currentDataSet) = True Then
                MessageBox.Show("Select or create dataset.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Else
                ' Every branch follows the same pattern: construct the step with
                ' plot.currentDataSet and append it to plot.currentDataSet.Objects. The new step
                ' therefore always lands at the end of that list, which the parent assignment
                ' after End Select relies on. A key that matches no Case adds nothing, and
                ' execution simply continues after End Select. A new step type needs both its
                ' class and a Case here carrying the exact key that callers pass.
                Select Case GeomType
                    ' In this block each key is the same text as the DataProcClass class it
                    ' creates. For example, "data_filter" produces DataProcClass.data_filter, so
                    ' the key list can be checked directly against the class names.
                    Case "data_sql"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_sql(plot.currentDataSet))
                    Case "data_r"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_r(plot.currentDataSet))
                    Case "data_gather"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_gather(plot.currentDataSet))
                    Case "data_spread"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_spread(plot.currentDataSet))
                    Case "data_unite"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_unite(plot.currentDataSet))
                    Case "data_separate"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_separate(plot.currentDataSet))
                    Case "data_separate_rows"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_separate_rows(plot.currentDataSet))
                    Case "data_drop_na"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_drop_na(plot.currentDataSet))
                    Case "data_replace_na"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_replace_na(plot.currentDataSet))
                    Case "data_fill_na"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_fill_na(plot.currentDataSet))
                    Case "data_complete"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_complete(plot.currentDataSet))
                    Case "data_select"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_select(plot.currentDataSet))
                    Case "data_rename"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_rename(plot.currentDataSet))
                    Case "data_arrange"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_arrange(plot.currentDataSet))
                    Case "data_distinct"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_distinct(plot.currentDataSet))
                    Case "data_sample_n"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_sample_n(plot.currentDataSet))
                    Case "data_sample_frac"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_sample_frac(plot.currentDataSet))
                    Case "data_slice"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_slice(plot.currentDataSet))
                    Case "data_top_n"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_top_n(plot.currentDataSet))
                    Case "data_head"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_head(plot.currentDataSet))
                    Case "data_tail"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_tail(plot.currentDataSet))
                    Case "data_filter"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_filter(plot.currentDataSet))
                    Case "data_group_by"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_group_by(plot.currentDataSet))
                    Case "data_ungroup"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_ungroup(plot.currentDataSet))
                    ' "data_summarize" and "data_summarize_at" are separate keys. Case compares
                    ' the whole string, so neither branch catches the other even though one key is
                    ' a prefix of the other.
                    Case "data_summarize"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_summarize(plot.currentDataSet))
                    Case "data_summarize_at"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_summarize_at(plot.currentDataSet))
                    Case "data_transpose"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_transpose(plot.currentDataSet))
                    Case "data_mutate"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_mutate(plot.currentDataSet))
                    Case "data_transmute"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_transmute(plot.currentDataSet))
                    Case "data_join"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_join(plot.currentDataSet))
                    Case "data_intersect"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_intersect(plot.currentDataSet))
                    Case "data_union"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_union(plot.currentDataSet))
                    ' The same whole-string rule keeps "data_union" and "data_union_all" apart.
                    ' Each reaches only its own branch.
                    Case "data_union_all"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_union_all(plot.currentDataSet))
                    Case "data_setdiff"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_setdiff(plot.currentDataSet))
                    Case "data_bind_cols"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_bind_cols(plot.currentDataSet))
                    Case "data_bind_rows"
                        plot.currentDataSet.Objects.Add(New DataProcClass.data_bind_rows(plot.currentDataSet))

                    'Дата и время
                    Case "date_parse"
                        ' As in the table block, each date key spells its class name exactly.
                        ' Adding a date step means adding a class and a Case with identical text.
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_parse(plot.currentDataSet))
                    Case "date_component"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_component(plot.currentDataSet))
                    Case "date_make"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_make(plot.currentDataSet))
                    Case "date_update"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_update(plot.currentDataSet))
                    Case "date_round"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_round(plot.currentDataSet))
                    Case "date_floor"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_floor(plot.currentDataSet))
                    Case "date_ceiling"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_ceiling(plot.currentDataSet))
                    Case "date_add"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_add(plot.currentDataSet))
                    Case "date_rollback"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_rollback(plot.currentDataSet))
                    Case "date_set_timezone"
                        plot.currentDataSet.Objects.Add(New DataProcClass.date_set_timezone(plot.currentDataSet))

                    'Факторы
                    Case "factor"
                        ' "factor" is a prefix of every other key in this block. Because Case
                        ' matches whole strings, only the exact text "factor" reaches this branch,
                        ' and "factor_lump" for example falls through to its own Case.
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor(plot.currentDataSet))
                    Case "factor_anon"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_anon(plot.currentDataSet))
                    Case "factor_collapse"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_collapse(plot.currentDataSet))
                    Case "factor_drop"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_drop(plot.currentDataSet))
                    Case "factor_expand"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_expand(plot.currentDataSet))
                    Case "factor_explicit_na"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_explicit_na(plot.currentDataSet))
                    Case "factor_infreq"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_infreq(plot.currentDataSet))
                    Case "factor_inorder"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_inorder(plot.currentDataSet))
                    Case "factor_lump"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_lump(plot.currentDataSet))
                    Case "factor_other"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_other(plot.currentDataSet))
                    Case "factor_recode"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_recode(plot.currentDataSet))
                    Case "factor_relevel"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_relevel(plot.currentDataSet))
                    Case "factor_reorder"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_reorder(plot.currentDataSet))
                    ' "factor_reorder2" is its own key and class, distinct from "factor_reorder"
                    ' above. The trailing digit must be present in the caller's key to reach this
                    ' branch.
                    Case "factor_reorder2"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_reorder2(plot.currentDataSet))
                    Case "factor_rev"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_rev(plot.currentDataSet))
                    Case "factor_shift"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_shift(plot.currentDataSet))
                    Case "factor_shuffle"
                        plot.currentDataSet.Objects.Add(New DataProcClass.factor_shuffle(plot.currentDataSet))

                    'Строки
                    Case "string"
                        ' Unlike the other keys, "string" does not equal its class name. It
                        ' creates DataProcClass.string_, since a bare name String would collide
                        ' with the Visual Basic String keyword. Callers still pass "string"
                        ' without the underscore.
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_(plot.currentDataSet))
                    Case "string_c"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_c(plot.currentDataSet))
                    Case "string_count"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_count(plot.currentDataSet))
                    Case "string_detect"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_detect(plot.currentDataSet))
                    Case "string_extract"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_extract(plot.currentDataSet))
                    Case "string_length"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_length(plot.currentDataSet))
                    Case "string_locate"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_locate(plot.currentDataSet))
                    Case "string_pad"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_pad(plot.currentDataSet))
                    ' "string_replace_na" and "string_replace" are separate keys despite the
                    ' shared prefix. Each builds its own class.
                    Case "string_replace_na"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_replace_na(plot.currentDataSet))
                    Case "string_replace"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_replace(plot.currentDataSet))
                    Case "string_sub"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_sub(plot.currentDataSet))
                    Case "string_to_lower"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_to_lower(plot.currentDataSet))
                    Case "string_to_title"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_to_title(plot.currentDataSet))
                    Case "string_to_upper"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_to_upper(plot.currentDataSet))
                    Case "string_trim"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_trim(plot.currentDataSet))
                    Case "string_trunc"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_trunc(plot.currentDataSet))
                    Case "string_word"
                        plot.currentDataSet.Objects.Add(New DataProcClass.string_word(plot.currentDataSet))

                    'Числа
                    Case "numeric"
                        ' "numeric" is matched only as the whole text. The other numeric_ keys
                        ' below each have their own branch.
                        plot.currentDataSet.Objects.Add(New DataProcClass.numeric(plot.currentDataSet))
                    Case "numeric_ceiling"
                        plot.currentDataSet.Objects.Add(New DataProcClass.numeric_ceiling(plot.currentDataSet))
                    Case "numeric_floor"
                        plot.currentDataSet.Objects.Add(New DataProcClass.numeric_floor(plot.currentDataSet))
                    Case "numeric_trunc"
                        plot.currentDataSet.Objects.Add(New DataProcClass.numeric_trunc(plot.currentDataSet))
                    Case "numeric_round"
                        plot.currentDataSet.Objects.Add(New DataProcClass.numeric_round(plot.currentDataSet))
                    Case "numeric_math"
                        plot.currentDataSet.Objects.Add(New DataProcClass.numeric_math(plot.currentDataSet))
                    Case "numeric_rescale"
                        ' Here the key text and the class name are not identical. The key
                        ' "numeric_rescale" creates DataProcClass.numeric_recsale, so a search for
                        ' the key will not turn up the class and the reverse is also true.
                        plot.currentDataSet.Objects.Add(New DataProcClass.numeric_recsale(plot.currentDataSet))
                    Case "numeric_cut"
                        plot.currentDataSet.Objects.Add(New DataProcClass.numeric_cut(plot.currentDataSet))

                End Select
                ' LoadPlot is called with Nothing only after the Select has run. It runs before
                ' the parent assignment below, so during this call the newly appended step still
                ' has whatever parent its constructor left.
                plot.LoadPlot(Nothing)

                ' Count - 1 is the index of the last element, which after a matched Case is the
                ' step just appended. For example, with 3 steps already in Objects, the new step
                ' sits at index 3, Count is 4, and 4 - 1 = 3 selects it. If no Case matched, this
                ' reassigns parent on the step that was already last. If the list is empty, the
                ' index is -1, which throws, and the Catch reports it.
                plot.currentDataSet.Objects(plot.currentDataSet.Objects.Count - 1).parent = plot.currentDataSet
            End If

        Catch ex As Exception
            ' Only ex.Message is shown. The exception is neither rethrown nor logged here, so
            ' failures in the Try block, including the main-window cast, an unknown-key index
            ' error or a constructor error, end as a message box and the caller returns normally.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

End Module
