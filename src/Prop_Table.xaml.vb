Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input

''' <summary>
''' Property editor for one DataClass.Table. prop_Table_Loaded copies the table's values into the
''' controls once. The change handlers write each edit straight back into that same table object.
''' Two menu handlers save the table to a binary file or copy the theme values of a saved table back
''' into it. Most handlers read or write CurrentTable, so that field must be set before the control
''' loads or the user touches it.
''' </summary>
Public Class prop_Table
    ''' <summary>
    ''' The table being edited. Edits go into this object itself, not into a copy, and the file-load
    ''' handler overwrites its theme fields in place, so any other holder of the same reference sees
    ''' every change. This class only reads the field and never assigns it, so the owner must set it
    ''' before the Loaded event. If it is Nothing, prop_Table_Loaded stops at the first use and the
    ''' form stays mostly unfilled.
    ''' </summary>
    Public CurrentTable As DataClass.Table
    ''' <summary>
    ''' True until prop_Table_Loaded has filled every control. It limits that fill to one run and
    ''' makes cb_Data_SelectionChanged ignore selections during setup. It also tells the file-load
    ''' handler whether the justification menus still need trimming. It turns False only at the very
    ''' end of the fill, so an exception part way through leaves it True and the next Loaded event
    ''' repeats the whole fill.
    ''' </summary>
    Private firstLoad As Boolean = True

    ''' <summary>
    ''' Only builds the controls declared in markup; no table is bound here. CurrentTable is
    ''' supplied by the owner after construction and is first read when the Loaded event fires.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Copies each displayed value of CurrentTable into its control and gives each composite editor
    ''' the table plus the name of the field it shows. WPF can raise Loaded again when a control
    ''' re-enters the visual tree, for example after a tab switch. The firstLoad guard therefore
    ''' makes this work run once per instance, so later Loaded events do not overwrite what the user
    ''' has typed since.
    ''' </summary>
    Private Sub prop_Table_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Any exception ends the fill silently through the Catch at the bottom. Controls set
        ' before the failing step keep their new values, and the rest keep whatever they held
        ' before.
        Try

            ' Skipped on every later Loaded event, so the context menus below are trimmed only
            ' once and edited values are not reset from the table.
            If firstLoad Then

                ' Names of the application's data sets, in list order. With no data sets the loop
                ' below runs zero times and cb_Data opens with no entries.
                Dim curList As List(Of String) = New List(Of String)

                ' Reads lst_DataSets by index from 0 to Count - 1; with three data sets the
                ' indices are 0, 1 and 2, and each Name is appended in that order.
                For II = 0 To My.Application.lst_DataSets.Count - 1 Step 1
                    curList.Add(My.Application.lst_DataSets(II).Name)
                Next

                ' The list is built only during this single fill, so data sets added afterwards do
                ' not show up in cb_Data for the life of this instance.
                cb_Data.ItemsSource = curList

                    ' txt_Data is a composite editor whose inner text box txt_T holds the value.
                    ' cb_Data_SelectionChanged later writes a chosen data set name into that same
                    ' inner box.
                    txt_Data.txt_T.Text = CurrentTable.Data
                    ' Each composite editor is given the table through Obj. Most also get a Mode
                    ' string spelled exactly like the table member they show, but txt_Data
                    ' receives no Mode here.
                    txt_Data.Obj = CurrentTable

                    ' rows and cols use plain text boxes. Their TextChanged handlers copy the text
                    ' back into CurrentTable.rows and CurrentTable.cols.
                    txt_rows.Text = CurrentTable.rows

                    txt_cols.Text = CurrentTable.cols


                    ' Padding and base size are plain text boxes too, and the table values are put
                    ' into Text directly with no formatting.
                    txt_padding.Text = CurrentTable.m_theme__padding

                    txt_base_size.Text = CurrentTable.m_theme__base_size

                    ' Base colour and family use the composite editor: the value goes into txt_T,
                    ' the table into Obj, and the field name, as a string, into Mode.
                    txt_base_colour.txt_T.Text = CurrentTable.m_theme__base_colour
                    txt_base_colour.Obj = CurrentTable
                    txt_base_colour.Mode = "m_theme__base_colour"

                    txt_base_family.txt_T.Text = CurrentTable.m_theme__base_family
                    txt_base_family.Obj = CurrentTable
                    txt_base_family.mode = "m_theme__base_family"

                    ' m_theme__parse

                    If CurrentTable.m_theme__parse Then
                        ' The Boolean field maps one-to-one onto the check box. Setting IsChecked
                        ' from code raises Checked or Unchecked only when the state actually
                        ' changes.
                        cb_Parse.IsChecked = True
                    Else
                        cb_Parse.IsChecked = False
                    End If

                    ' m_theme_core_padding

                    txt_theme_core_padding.Text = CurrentTable.m_theme_core_padding

                    ' m_theme_core_fg_params_parse

                    If CurrentTable.m_theme_core_fg_params_parse Then
                        ' Same one-to-one mapping for the core section's parse flag, whose
                        ' counterparts are cb__theme_core_parse_Checked and
                        ' cb__theme_core_parse_Unchecked.
                        cb__theme_core_parse.IsChecked = True
                    Else
                        cb__theme_core_parse.IsChecked = False
                    End If

                    ' m_theme_core_fg_params_col

                    txt_theme_core_fg_params_col.txt_T.Text = CurrentTable.m_theme_core_fg_params_col
                    ' The core block follows one pattern. Padding, line width, font size,
                    ' lineheight, rotation, x and y use plain text boxes. Both colours, fill, both
                    ' alphas, line type, font family, font face, hjust and vjust use composite
                    ' editors, each given the table and its own field name.
                    txt_theme_core_fg_params_col.Obj = CurrentTable
                    txt_theme_core_fg_params_col.Mode = "m_theme_core_fg_params_col"

                    ' m_theme_core_bg_params_col

                    txt_theme_core_bg_params_col.txt_T.Text = CurrentTable.m_theme_core_bg_params_col
                    ' Foreground and background colours are separate fields with separate editors,
                    ' so changing one leaves the other untouched.
                    txt_theme_core_bg_params_col.Obj = CurrentTable
                    txt_theme_core_bg_params_col.Mode = "m_theme_core_bg_params_col"

                    ' m_theme_core_bg_params_fill

                    txt_theme_core_bg_params_fill.txt_T.Text = CurrentTable.m_theme_core_bg_params_fill
                    txt_theme_core_bg_params_fill.Obj = CurrentTable
                    txt_theme_core_bg_params_fill.Mode = "m_theme_core_bg_params_fill"

                    ' m_theme_core_bg_params_alpha

                    txt_theme_core_bg_params_alpha.txt_T.Text = CurrentTable.m_theme_core_bg_params_alpha
                    ' Background and foreground alpha are likewise kept apart, each editor naming
                    ' its own field through Mode.
                    txt_theme_core_bg_params_alpha.Obj = CurrentTable
                    txt_theme_core_bg_params_alpha.Mode = "m_theme_core_bg_params_alpha"

                    ' m_theme_core_fg_params_alpha

                    txt_theme_core_fg_params_alpha.txt_T.Text = CurrentTable.m_theme_core_fg_params_alpha
                    txt_theme_core_fg_params_alpha.Obj = CurrentTable
                    txt_theme_core_fg_params_alpha.Mode = "m_theme_core_fg_params_alpha"

                    ' m_theme_core_bg_params_lty

                    txt_theme_core_bg_params_lty.txt_T.Text = CurrentTable.m_theme_core_bg_params_lty
                    ' Line type uses a composite editor. Line width, set just below, is a plain
                    ' text box written back by txt_theme_core_bg_params_lwd_TextChanged.
                    txt_theme_core_bg_params_lty.Obj = CurrentTable
                    txt_theme_core_bg_params_lty.mode = "m_theme_core_bg_params_lty"

                    ' m_theme_core_bg_params_lwd

                    txt_theme_core_bg_params_lwd.Text = CurrentTable.m_theme_core_bg_params_lwd

                    ' m_theme_core_fg_params_fontsize

                    txt_theme_core_fg_params_fontsize.Text = CurrentTable.m_theme_core_fg_params_fontsize

                    ' m_theme_core_fg_params_fontfamily

                    txt_theme_core_fg_params_fontfamily.txt_T.Text = CurrentTable.m_theme_core_fg_params_fontfamily
                    ' Font family and font face each carry their own Mode string, so both editors
                    ' share one table object but stay tied to different fields.
                    txt_theme_core_fg_params_fontfamily.Obj = CurrentTable
                    txt_theme_core_fg_params_fontfamily.mode = "m_theme_core_fg_params_fontfamily"

                    ' m_theme_core_fg_params_fontface

                    txt_theme_core_fg_params_fontface.txt_T.Text = CurrentTable.m_theme_core_fg_params_fontface
                    txt_theme_core_fg_params_fontface.Obj = CurrentTable
                    txt_theme_core_fg_params_fontface.mode = "m_theme_core_fg_params_fontface"

                    ' m_theme_core_fg_params_lineheight

                    txt_theme_core_fg_params_lineheight.Text = CurrentTable.m_theme_core_fg_params_lineheight

                    ' m_theme_core_fg_params_rot

                    txt_theme_core_fg_params_rot.Text = CurrentTable.m_theme_core_fg_params_rot

                    ' m_theme_core_fg_params_hjust

                    txt_theme_core_fg_params_hjust.txt_T.Text = CurrentTable.m_theme_core_fg_params_hjust
                    ' The hjust editor, like the vjust editor below it, then loses the last three
                    ' entries of its inner text box's context menu.
                    txt_theme_core_fg_params_hjust.Obj = CurrentTable
                    txt_theme_core_fg_params_hjust.mode = "m_theme_core_fg_params_hjust"

                    ' The menu is taken from the editor's inner text box. If that box has no
                    ' context menu, the next line throws and the Catch ends the whole fill.
                    Dim curContextMenu As ContextMenu = txt_theme_core_fg_params_hjust.txt_T.ContextMenu

                    ' Each RemoveAt recomputes Count - 1, so three calls strip the last three
                    ' items. A menu of 8 items loses indices 7, 6 and 5 and keeps 0 to 4. A menu
                    ' with fewer than three items throws ArgumentOutOfRangeException, which ends
                    ' the fill while firstLoad is still True.
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)

                    ' m_theme_core_fg_params_vjust

                    txt_theme_core_fg_params_vjust.txt_T.Text = CurrentTable.m_theme_core_fg_params_vjust
                    txt_theme_core_fg_params_vjust.Obj = CurrentTable
                    txt_theme_core_fg_params_vjust.mode = "m_theme_core_fg_params_vjust"

                    ' curContextMenu is reused for every editor and must be reassigned before each
                    ' trim. Without that, the previous editor's menu would lose three more items.
                    curContextMenu = txt_theme_core_fg_params_vjust.txt_T.ContextMenu

                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)

                    ' m_theme_core_fg_params_x

                    txt_theme_core_fg_params_x.Text = CurrentTable.m_theme_core_fg_params_x

                    ' m_theme_core_fg_params_y

                    txt_theme_core_fg_params_y.Text = CurrentTable.m_theme_core_fg_params_y

                    ' m_theme_colhead_padding

                    txt_theme_colhead_padding.Text = CurrentTable.m_theme_colhead_padding

                    ' m_theme_colhead_fg_params_parse

                    If CurrentTable.m_theme_colhead_fg_params_parse Then
                        ' Column header parse flag, mapped onto its check box the same way as the
                        ' core flag.
                        cb__theme_colhead_parse.IsChecked = True
                    Else
                        cb__theme_colhead_parse.IsChecked = False
                    End If

                    ' m_theme_colhead_fg_params_col

                    txt_theme_colhead_fg_params_col.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_col
                    ' The column header block repeats the core block field for field, using
                    ' colhead members and controls. A field added to one block needs matching
                    ' lines in the other two and in the file-load copy list.
                    txt_theme_colhead_fg_params_col.Obj = CurrentTable
                    txt_theme_colhead_fg_params_col.Mode = "m_theme_colhead_fg_params_col"

                    ' m_theme_colhead_bg_params_col

                    txt_theme_colhead_bg_params_col.txt_T.Text = CurrentTable.m_theme_colhead_bg_params_col
                    ' Background colour for column headers, with its own editor and field name.
                    txt_theme_colhead_bg_params_col.Obj = CurrentTable
                    txt_theme_colhead_bg_params_col.Mode = "m_theme_colhead_bg_params_col"

                    ' m_theme_colhead_bg_params_fill

                    txt_theme_colhead_bg_params_fill.txt_T.Text = CurrentTable.m_theme_colhead_bg_params_fill
                    txt_theme_colhead_bg_params_fill.Obj = CurrentTable
                    txt_theme_colhead_bg_params_fill.Mode = "m_theme_colhead_bg_params_fill"

                    ' m_theme_colhead_bg_params_alpha

                    txt_theme_colhead_bg_params_alpha.txt_T.Text = CurrentTable.m_theme_colhead_bg_params_alpha
                    ' Column header alpha values, background then foreground, each bound to its
                    ' own field.
                    txt_theme_colhead_bg_params_alpha.Obj = CurrentTable
                    txt_theme_colhead_bg_params_alpha.Mode = "m_theme_colhead_bg_params_alpha"

                    ' m_theme_colhead_fg_params_alpha

                    txt_theme_colhead_fg_params_alpha.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_alpha
                    txt_theme_colhead_fg_params_alpha.Obj = CurrentTable
                    txt_theme_colhead_fg_params_alpha.Mode = "m_theme_colhead_fg_params_alpha"

                    ' m_theme_colhead_bg_params_lty

                    txt_theme_colhead_bg_params_lty.txt_T.Text = CurrentTable.m_theme_colhead_bg_params_lty
                    ' Column header line type uses a composite editor; its line width below is a
                    ' plain text box.
                    txt_theme_colhead_bg_params_lty.Obj = CurrentTable
                    txt_theme_colhead_bg_params_lty.mode = "m_theme_colhead_bg_params_lty"

                    ' m_theme_colhead_bg_params_lwd

                    txt_theme_colhead_bg_params_lwd.Text = CurrentTable.m_theme_colhead_bg_params_lwd

                    ' m_theme_colhead_fg_params_fontsize

                    txt_theme_colhead_fg_params_fontsize.Text = CurrentTable.m_theme_colhead_fg_params_fontsize

                    ' m_theme_colhead_fg_params_fontfamily

                    txt_theme_colhead_fg_params_fontfamily.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_fontfamily
                    ' Column header font family and face, each given the table and its field name.
                    txt_theme_colhead_fg_params_fontfamily.Obj = CurrentTable
                    txt_theme_colhead_fg_params_fontfamily.mode = "m_theme_colhead_fg_params_fontfamily"

                    ' m_theme_colhead_fg_params_fontface

                    txt_theme_colhead_fg_params_fontface.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_fontface
                    txt_theme_colhead_fg_params_fontface.Obj = CurrentTable
                    txt_theme_colhead_fg_params_fontface.mode = "m_theme_colhead_fg_params_fontface"

                    ' m_theme_colhead_fg_params_lineheight

                    txt_theme_colhead_fg_params_lineheight.Text = CurrentTable.m_theme_colhead_fg_params_lineheight

                    ' m_theme_colhead_fg_params_rot

                    txt_theme_colhead_fg_params_rot.Text = CurrentTable.m_theme_colhead_fg_params_rot

                    ' m_theme_colhead_fg_params_hjust

                    txt_theme_colhead_fg_params_hjust.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_hjust
                    ' Column header hjust editor, whose menu is trimmed just below.
                    txt_theme_colhead_fg_params_hjust.Obj = CurrentTable
                    txt_theme_colhead_fg_params_hjust.mode = "m_theme_colhead_fg_params_hjust"

                    ' Column header justification menus are trimmed exactly like the core ones:
                    ' the last three items each, taken from the freshly reassigned menu.
                    curContextMenu = txt_theme_colhead_fg_params_hjust.txt_T.ContextMenu

                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)

                    ' m_theme_colhead_fg_params_vjust

                    txt_theme_colhead_fg_params_vjust.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_vjust
                    txt_theme_colhead_fg_params_vjust.Obj = CurrentTable
                    txt_theme_colhead_fg_params_vjust.mode = "m_theme_colhead_fg_params_vjust"

                    ' Reassigned to the vjust editor's menu before its three items are removed.
                    curContextMenu = txt_theme_colhead_fg_params_vjust.txt_T.ContextMenu

                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)

                    ' m_theme_colhead_fg_params_x

                    txt_theme_colhead_fg_params_x.Text = CurrentTable.m_theme_colhead_fg_params_x

                    ' m_theme_colhead_fg_params_y

                    txt_theme_colhead_fg_params_y.Text = CurrentTable.m_theme_colhead_fg_params_y

                    ' m_theme_rowhead_padding

                    txt_theme_rowhead_padding.Text = CurrentTable.m_theme_rowhead_padding

                    ' m_theme_rowhead_fg_params_parse

                    If CurrentTable.m_theme_rowhead_fg_params_parse Then
                        cb__theme_rowhead_parse.IsChecked = True
                    Else
                        cb__theme_rowhead_parse.IsChecked = False
                    End If

                    ' m_theme_rowhead_fg_params_col

                    txt_theme_rowhead_fg_params_col.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_col
                    ' The row header block is the third copy of the same pattern, for row header
                    ' fields.
                    txt_theme_rowhead_fg_params_col.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_col.Mode = "m_theme_rowhead_fg_params_col"

                    ' m_theme_rowhead_bg_params_col

                    txt_theme_rowhead_bg_params_col.txt_T.Text = CurrentTable.m_theme_rowhead_bg_params_col
                    ' Row header background colour, bound by Obj and Mode like the others.
                    txt_theme_rowhead_bg_params_col.Obj = CurrentTable
                    txt_theme_rowhead_bg_params_col.Mode = "m_theme_rowhead_bg_params_col"

                    ' m_theme_rowhead_bg_params_fill

                    txt_theme_rowhead_bg_params_fill.txt_T.Text = CurrentTable.m_theme_rowhead_bg_params_fill
                    txt_theme_rowhead_bg_params_fill.Obj = CurrentTable
                    txt_theme_rowhead_bg_params_fill.Mode = "m_theme_rowhead_bg_params_fill"

                    ' m_theme_rowhead_bg_params_alpha

                    txt_theme_rowhead_bg_params_alpha.txt_T.Text = CurrentTable.m_theme_rowhead_bg_params_alpha
                    ' Row header alpha values, background then foreground.
                    txt_theme_rowhead_bg_params_alpha.Obj = CurrentTable
                    txt_theme_rowhead_bg_params_alpha.Mode = "m_theme_rowhead_bg_params_alpha"

                    ' m_theme_rowhead_fg_params_alpha

                    txt_theme_rowhead_fg_params_alpha.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_alpha
                    txt_theme_rowhead_fg_params_alpha.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_alpha.Mode = "m_theme_rowhead_fg_params_alpha"

                    ' m_theme_rowhead_bg_params_lty

                    txt_theme_rowhead_bg_params_lty.txt_T.Text = CurrentTable.m_theme_rowhead_bg_params_lty
                    ' Row header line type editor; line width follows as a plain text box.
                    txt_theme_rowhead_bg_params_lty.Obj = CurrentTable
                    txt_theme_rowhead_bg_params_lty.mode = "m_theme_rowhead_bg_params_lty"

                    ' m_theme_rowhead_bg_params_lwd

                    txt_theme_rowhead_bg_params_lwd.Text = CurrentTable.m_theme_rowhead_bg_params_lwd

                    ' m_theme_rowhead_fg_params_fontsize

                    txt_theme_rowhead_fg_params_fontsize.Text = CurrentTable.m_theme_rowhead_fg_params_fontsize

                    ' m_theme_rowhead_fg_params_fontfamily

                    txt_theme_rowhead_fg_params_fontfamily.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_fontfamily
                    ' Row header font family and face editors.
                    txt_theme_rowhead_fg_params_fontfamily.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_fontfamily.mode = "m_theme_rowhead_fg_params_fontfamily"

                    ' m_theme_rowhead_fg_params_fontface

                    txt_theme_rowhead_fg_params_fontface.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_fontface
                    txt_theme_rowhead_fg_params_fontface.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_fontface.mode = "m_theme_rowhead_fg_params_fontface"

                    ' m_theme_rowhead_fg_params_lineheight

                    txt_theme_rowhead_fg_params_lineheight.Text = CurrentTable.m_theme_rowhead_fg_params_lineheight

                    ' m_theme_rowhead_fg_params_rot

                    txt_theme_rowhead_fg_params_rot.Text = CurrentTable.m_theme_rowhead_fg_params_rot

                    ' m_theme_rowhead_fg_params_hjust

                    txt_theme_rowhead_fg_params_hjust.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_hjust
                    ' Row header hjust editor, followed by its menu trim.
                    txt_theme_rowhead_fg_params_hjust.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_hjust.mode = "m_theme_rowhead_fg_params_hjust"

                    ' Same three-item trim for the row header hjust menu.
                    curContextMenu = txt_theme_rowhead_fg_params_hjust.txt_T.ContextMenu

                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)

                    ' m_theme_rowhead_fg_params_vjust

                    txt_theme_rowhead_fg_params_vjust.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_vjust
                    txt_theme_rowhead_fg_params_vjust.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_vjust.mode = "m_theme_rowhead_fg_params_vjust"

                    ' After this last trim, each of the six justification editors (hjust and vjust
                    ' for core, colhead and rowhead) has lost three menu items exactly once.
                    curContextMenu = txt_theme_rowhead_fg_params_vjust.txt_T.ContextMenu

                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)

                    ' m_theme_rowhead_fg_params_x

                    txt_theme_rowhead_fg_params_x.Text = CurrentTable.m_theme_rowhead_fg_params_x

                    ' m_theme_rowhead_fg_params_y

                    txt_theme_rowhead_fg_params_y.Text = CurrentTable.m_theme_rowhead_fg_params_y

                    ' Reached only when every step above succeeded. From then on the Loaded guard
                    ' skips the fill, cb_Data selections take effect, and the file-load handler
                    ' leaves the context menus alone.
                    If firstLoad Then
                        firstLoad = False
                    End If

            End If
        Catch ex As Exception
            ' Errors here are swallowed without a message, so a missing table or a too-short
            ' context menu shows up only as controls left unfilled.
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Uses cb_Data as a one-shot picker: the chosen data set name is copied into txt_Data and the
    ''' selection is then cleared.
    ''' </summary>
    Private Sub cb_Data_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        ' Does nothing until the first fill has finished. Clearing SelectedIndex below raises this
        ' handler again with -1, and the > -1 test ends that second call without changes.
        If Not firstLoad AndAlso cb_Data.SelectedIndex > -1 Then
            ' The item is a name string from curList. It replaces the whole text of txt_Data
            ' rather than being inserted at the caret.
            txt_Data.txt_T.Text = CStr(cb_Data.SelectedItem())
            ' Resetting to -1 leaves the box showing no choice, so picking the same name again
            ' still raises SelectionChanged.
            cb_Data.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Lets Enter in the rows box start a plot run through the main window's plot definition.
    ''' </summary>
    Private Sub txt_rows_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        ' Tested on key release; every other key passes through with no effect here.
        If e.Key = Key.Enter Then
            ' Calls the click handler directly with Nothing for sender and arguments. The cast
            ' throws InvalidCastException if the application's main window is not a MainWindow.
            CType(My.Application.MainWindow, MainWindow).myPlotDefinition.btn_RunPlot_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies the rows text into the table on every change, so while typing CurrentTable.rows is
    ''' updated once per keystroke.
    ''' </summary>
    Private Sub txt_rows_TextChanged_1(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.rows = txt_rows.Text
    End Sub

    ''' <summary>
    ''' Context menu preset that sets the row setting to the literal text NULL.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_rows.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Row preset with two sample labels.
    ''' </summary>
    Private Sub MenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The doubled quotes are Visual Basic escapes, so the box receives c("Row_1", "Row_2")
        ' with single quote characters, and that exact text is what ends up stored.
        txt_rows.Text = "c(""Row_1"", ""Row_2"")"
    End Sub

    ''' <summary>
    ''' Same write-back as for rows, into CurrentTable.cols.
    ''' </summary>
    Private Sub txt_cols_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.cols = txt_cols.Text
    End Sub

    ''' <summary>
    ''' Column preset with the literal text NULL, mirroring the row preset.
    ''' </summary>
    Private Sub MenuItem_Click_2(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_cols.Text = "NULL"
    End Sub

    ''' <summary>
    ''' Column preset; after the doubled quotes collapse, the box holds c("Col_A", "Col_B").
    ''' </summary>
    Private Sub MenuItem_Click_3(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_cols.Text = "c(""Col_A"", ""Col_B"")"
    End Sub

    ''' <summary>
    ''' Stores the base size as the raw text of the box; nothing here checks that it is a number.
    ''' </summary>
    Private Sub txt_base_size_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme__base_size = txt_base_size.Text
    End Sub

    ''' <summary>
    ''' Preset for the overall padding. The box receives unit(c(4, 4), "mm"), and
    ''' txt_padding_TextChanged then copies that text into the table.
    ''' </summary>
    Private Sub MenuItem_Click_4(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_padding.Text = "unit(c(4, 4), ""mm"")"
    End Sub

    ''' <summary>
    ''' Writes the padding text into the table on each change, unvalidated.
    ''' </summary>
    Private Sub txt_padding_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme__padding = txt_padding.Text
    End Sub

    ''' <summary>
    ''' The table flag follows the check box in both directions, including when prop_Table_Loaded or
    ''' the file-load handler sets IsChecked from the table.
    ''' </summary>
    Private Sub cb_Parse_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentTable.m_theme__parse = True
    End Sub

    ''' <summary>
    ''' Unchecking stores False; there is no third state here.
    ''' </summary>
    Private Sub cb_Parse_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentTable.m_theme__parse = False
    End Sub

    ''' <summary>
    ''' Core padding text, copied into the table on every change.
    ''' </summary>
    Private Sub txt__theme_core_padding_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_core_padding = txt_theme_core_padding.Text
    End Sub

    ''' <summary>
    ''' Core padding preset, the same text as the overall padding preset.
    ''' </summary>
    Private Sub MenuItem_Click_5(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_theme_core_padding.Text = "unit(c(4, 4), ""mm"")"
    End Sub

    ''' <summary>
    ''' Core parse flag set from the check box.
    ''' </summary>
    Private Sub cb__theme_core_parse_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentTable.m_theme_core_fg_params_parse = True
    End Sub

    ''' <summary>
    ''' Core parse flag cleared from the check box.
    ''' </summary>
    Private Sub cb__theme_core_parse_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentTable.m_theme_core_fg_params_parse = False
    End Sub

    ''' <summary>
    ''' Core text handlers from here on each copy the box's full text into the matching core field
    ''' on every change, without conversion or validation.
    ''' </summary>
    Private Sub txt_theme_core_bg_params_lwd_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_core_bg_params_lwd = txt_theme_core_bg_params_lwd.Text
    End Sub

    ''' <summary>
    ''' Core font size is stored as text, like the other plain-box values.
    ''' </summary>
    Private Sub txt_theme_core_fg_params_fontsize_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_core_fg_params_fontsize = txt_theme_core_fg_params_fontsize.Text
    End Sub

    ''' <summary>
    ''' Writes the core lineheight box into m_theme_core_fg_params_lineheight.
    ''' </summary>
    Private Sub txt_teme_core_fg_params_lineheight_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_core_fg_params_lineheight = txt_theme_core_fg_params_lineheight.Text
    End Sub

    ''' <summary>
    ''' Core rotation text, copied unchanged.
    ''' </summary>
    Private Sub txt_theme_core_fg_params_rot_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_core_fg_params_rot = txt_theme_core_fg_params_rot.Text
    End Sub

    ''' <summary>
    ''' x and y are separate text fields, each written from its own box.
    ''' </summary>
    Private Sub txt_theme_core_fg_params_x_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_core_fg_params_x = txt_theme_core_fg_params_x.Text
    End Sub

    Private Sub txt_theme_core_fg_params_y_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_core_fg_params_y = txt_theme_core_fg_params_y.Text
    End Sub

    ''' <summary>
    ''' Column header parse flag follows its check box.
    ''' </summary>
    Private Sub cb__theme_colhead_parse_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentTable.m_theme_colhead_fg_params_parse = True
    End Sub

    Private Sub cb__theme_colhead_parse_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentTable.m_theme_colhead_fg_params_parse = False
    End Sub

    ''' <summary>
    ''' Column header padding text, copied into the table on every change.
    ''' </summary>
    Private Sub txt_theme_colhead_padding_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_colhead_padding = txt_theme_colhead_padding.Text
    End Sub

    ''' <summary>
    ''' Column header padding preset, the same text as the other padding presets.
    ''' </summary>
    Private Sub MenuItem_Click_6(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_theme_colhead_padding.Text = "unit(c(4, 4), ""mm"")"
    End Sub

    ''' <summary>
    ''' Column header text handlers: each one copies its box's full text into the matching colhead
    ''' field.
    ''' </summary>
    Private Sub txt_theme_colhead_bg_params_lwd_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_colhead_bg_params_lwd = txt_theme_colhead_bg_params_lwd.Text
    End Sub

    ''' <summary>
    ''' Column header font size, stored as text.
    ''' </summary>
    Private Sub txt_theme_colhead_fg_params_fontsize_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_colhead_fg_params_fontsize = txt_theme_colhead_fg_params_fontsize.Text
    End Sub

    Private Sub txt_theme_colhead_fg_params_lineheight_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_colhead_fg_params_lineheight = txt_theme_colhead_fg_params_lineheight.Text
    End Sub

    ''' <summary>
    ''' Column header rotation text.
    ''' </summary>
    Private Sub txt_theme_colhead_fg_params_rot_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_colhead_fg_params_rot = txt_theme_colhead_fg_params_rot.Text
    End Sub

    ''' <summary>
    ''' Column header x and y, written independently.
    ''' </summary>
    Private Sub txt_theme_colhead_fg_params_x_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_colhead_fg_params_x = txt_theme_colhead_fg_params_x.Text
    End Sub

    Private Sub txt_theme_colhead_fg_params_y_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_colhead_fg_params_y = txt_theme_colhead_fg_params_y.Text
    End Sub

    ''' <summary>
    ''' Row header parse flag follows its check box.
    ''' </summary>
    Private Sub cb__theme_rowhead_parse_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentTable.m_theme_rowhead_fg_params_parse = True
    End Sub

    Private Sub cb__theme_rowhead_parse_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CurrentTable.m_theme_rowhead_fg_params_parse = False
    End Sub

    ''' <summary>
    ''' Row header padding text, copied into the table on every change.
    ''' </summary>
    Private Sub txt_theme_rowhead_padding_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_rowhead_padding = txt_theme_rowhead_padding.Text
    End Sub

    ''' <summary>
    ''' Row header padding preset, the same text as the other padding presets.
    ''' </summary>
    Private Sub MenuItem_Click_7(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        txt_theme_rowhead_padding.Text = "unit(c(4, 4), ""mm"")"
    End Sub

    ''' <summary>
    ''' Row header text handlers: each one copies its box's full text into the matching rowhead
    ''' field.
    ''' </summary>
    Private Sub txt_theme_rowhead_bg_params_lwd_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_rowhead_bg_params_lwd = txt_theme_rowhead_bg_params_lwd.Text
    End Sub

    ''' <summary>
    ''' Row header font size, stored as text.
    ''' </summary>
    Private Sub txt_theme_rowhead_fg_params_fontsize_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_rowhead_fg_params_fontsize = txt_theme_rowhead_fg_params_fontsize.Text
    End Sub

    Private Sub txt_theme_rowhead_fg_params_lineheight_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_rowhead_fg_params_lineheight = txt_theme_rowhead_fg_params_lineheight.Text
    End Sub

    ''' <summary>
    ''' Row header rotation text.
    ''' </summary>
    Private Sub txt_theme_rowhead_fg_params_rot_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_rowhead_fg_params_rot = txt_theme_rowhead_fg_params_rot.Text
    End Sub

    ''' <summary>
    ''' Row header x and y, written independently.
    ''' </summary>
    Private Sub txt_theme_rowhead_fg_params_x_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_rowhead_fg_params_x = txt_theme_rowhead_fg_params_x.Text
    End Sub

    Private Sub txt_theme_rowhead_fg_params_y_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        CurrentTable.m_theme_rowhead_fg_params_y = txt_theme_rowhead_fg_params_y.Text
    End Sub

    ''' <summary>
    ''' Opens win_PlotMath and splices its result into the rows box in place of the current
    ''' selection.
    ''' </summary>
    Private Sub MenuItem_Click_8(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim curWin As win_PlotMath = New win_PlotMath
        Dim startLoc As Integer

        ' ShowDialog blocks until the dialog closes, so IsApply and ReturnCode are read only after
        ' the user has finished with it.
        curWin.ShowDialog()

        ' And, unlike AndAlso, evaluates both sides, so myeditor.Text is read even when IsApply is
        ' False. The check looks at the editor text, while the inserted value is ReturnCode.
        If curWin.IsApply And curWin.myeditor.Text <> "" Then
            ' The start is saved first because replacing Text below drops the current selection.
            startLoc = txt_rows.SelectionStart
            ' With text abcdef, selection start 2 and length 2, Remove drops cd and gives abef.
            ' Inserting XY at 2 then gives abXYef, and the caret lands at 2 + 2 = 4, just after
            ' XY.
            txt_rows.Text = txt_rows.Text.Remove(txt_rows.SelectionStart, txt_rows.SelectionLength)
            txt_rows.Text = txt_rows.Text.Insert(startLoc, curWin.ReturnCode)
            ' Places the caret right after the inserted code, so a second insert continues from
            ' there.
            txt_rows.SelectionStart = startLoc + curWin.ReturnCode.Length

        End If
    End Sub

    ''' <summary>
    ''' Same splice as for rows, applied to the columns box.
    ''' </summary>
    Private Sub MenuItem_Click_9(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)


        Dim curWin As win_PlotMath = New win_PlotMath
        Dim startLoc As Integer

        curWin.ShowDialog()

        ' Same two conditions as the rows version; with no selection, the length is 0 and the code
        ' is inserted at the caret.
        If curWin.IsApply And curWin.myeditor.Text <> "" Then
            startLoc = txt_cols.SelectionStart
            txt_cols.Text = txt_cols.Text.Remove(txt_cols.SelectionStart, txt_cols.SelectionLength)
            txt_cols.Text = txt_cols.Text.Insert(startLoc, curWin.ReturnCode)
            ' Caret moves to the end of the inserted code.
            txt_cols.SelectionStart = startLoc + curWin.ReturnCode.Length

        End If
    End Sub

    ''' <summary>
    ''' Saves the whole CurrentTable object to a file chosen by the user.
    ''' </summary>
    Private Sub MenuItem_Click_10(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Dim curDialog As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
            Dim curStream As System.IO.FileStream
            Dim curFormatter As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

            curDialog.Filter = ""
            ' With AddExtension left at its default, DefaultExt is appended to a name typed
            ' without an extension, so table_properties becomes table_properties.stpt.
            curDialog.DefaultExt = ".stpt"

            curDialog.CheckPathExists = True

            curDialog.FileName = "table_properties"

            curDialog.Title = "Save table properties"

            ' OverwritePrompt makes the dialog ask before an existing file is accepted, so the
            ' delete below needs no second confirmation.
            curDialog.OverwritePrompt = True

            ' This filter replaces the empty one set above, so only .stpt files are listed.
            curDialog.Filter = "Norvetix Table Properties (.stpt)|*.stpt"

            ' Nothing is written if the dialog is cancelled.
            If curDialog.ShowDialog = Forms.DialogResult.OK Then
                ' FileMode.CreateNew throws IOException when the file already exists, so an
                ' approved existing file is deleted first.
                If System.IO.File.Exists(curDialog.FileName) Then
                    System.IO.File.Delete(curDialog.FileName)
                End If

                curStream = New System.IO.FileStream(curDialog.FileName, IO.FileMode.CreateNew)

                ' BinaryFormatter writes the complete object graph of CurrentTable, including
                ' rows, cols and Data, not just the theme fields. DataClass.Table must be marked
                ' serializable, or Serialize throws and the message box reports it.
                curFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                curFormatter.Serialize(curStream, CurrentTable)

                ' Close flushes and releases the file; it is reached only when Serialize succeeds.
                curStream.Close()

            End If
        Catch ex As Exception
            ' Any failure from the dialog, the delete or the serialization is shown to the user,
            ' and nothing else happens.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a saved table and copies its theme settings into CurrentTable, then refreshes the
    ''' theme controls from the updated table.
    ''' </summary>
    Private Sub MenuItem_Click_11(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Dim curDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
            Dim curFormatter As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Dim curTable As DataClass.Table


            curDialog.Filter = ""
            curDialog.DefaultExt = ".stpt"
            curDialog.Filter = "Norvetix Table Properties (.stpt)|*.stpt"
            curDialog.Title = "Open table properties"
            curDialog.Multiselect = False
            ' CheckFileExists makes the dialog reject names of files that do not exist.
            curDialog.CheckFileExists = True

            If curDialog.ShowDialog = Forms.DialogResult.OK Then
                curFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' Binder is consulted for each type name stored in the file; SavedFileBinder
                ' decides which type gets created for it.
                curFormatter.Binder = New SavedFileBinder()
                ' Using closes the stream even when Deserialize or the cast throws.
                Using curStream As New System.IO.FileStream(curDialog.FileName, IO.FileMode.Open)
                    ' CType throws InvalidCastException if the file's root object is not a
                    ' DataClass.Table; the Catch shows that message.
                    curTable = CType(curFormatter.Deserialize(curStream), DataClass.Table)
                End Using

                ' Deserialize can return Nothing for a stream whose root is null; in that case no
                ' field is touched.
                If Not IsNothing(curTable) Then
                    ' Load Properties

                    Dim mySource As DataClass.Table = New DataClass.Table("sample")

                    mySource = curTable

                    ' Theme values are copied field by field into the existing CurrentTable rather
                    ' than replacing it. The composite editors were given this same object through
                    ' Obj, and other code may hold the reference too, so all of them keep seeing
                    ' one up-to-date table. rows, cols and Data are not copied, so loading a file
                    ' changes only the theme and keeps the table's data and labels.
                    CurrentTable.m_theme_colhead_bg_params_alpha = mySource.m_theme_colhead_bg_params_alpha
                    CurrentTable.m_theme_colhead_bg_params_col = mySource.m_theme_colhead_bg_params_col
                    CurrentTable.m_theme_colhead_bg_params_fill = mySource.m_theme_colhead_bg_params_fill
                    CurrentTable.m_theme_colhead_bg_params_lty = mySource.m_theme_colhead_bg_params_lty
                    CurrentTable.m_theme_colhead_bg_params_lwd = mySource.m_theme_colhead_bg_params_lwd
                    CurrentTable.m_theme_colhead_fg_params_alpha = mySource.m_theme_colhead_fg_params_alpha
                    CurrentTable.m_theme_colhead_fg_params_col = mySource.m_theme_colhead_fg_params_col
                    CurrentTable.m_theme_colhead_fg_params_fontface = mySource.m_theme_colhead_fg_params_fontface
                    CurrentTable.m_theme_colhead_fg_params_fontfamily = mySource.m_theme_colhead_fg_params_fontfamily
                    CurrentTable.m_theme_colhead_fg_params_fontsize = mySource.m_theme_colhead_fg_params_fontsize
                    CurrentTable.m_theme_colhead_fg_params_hjust = mySource.m_theme_colhead_fg_params_hjust
                    CurrentTable.m_theme_colhead_fg_params_lineheight = mySource.m_theme_colhead_fg_params_lineheight
                    CurrentTable.m_theme_colhead_fg_params_parse = mySource.m_theme_colhead_fg_params_parse
                    CurrentTable.m_theme_colhead_fg_params_rot = mySource.m_theme_colhead_fg_params_rot
                    CurrentTable.m_theme_colhead_fg_params_vjust = mySource.m_theme_colhead_fg_params_vjust
                    CurrentTable.m_theme_colhead_fg_params_x = mySource.m_theme_colhead_fg_params_x
                    CurrentTable.m_theme_colhead_fg_params_y = mySource.m_theme_colhead_fg_params_y
                    CurrentTable.m_theme_colhead_padding = mySource.m_theme_colhead_padding
                    ' Core theme fields, copied one by one from the loaded table.
                    CurrentTable.m_theme_core_bg_params_alpha = mySource.m_theme_core_bg_params_alpha
                    CurrentTable.m_theme_core_bg_params_col = mySource.m_theme_core_bg_params_col
                    CurrentTable.m_theme_core_bg_params_fill = mySource.m_theme_core_bg_params_fill
                    CurrentTable.m_theme_core_bg_params_lty = mySource.m_theme_core_bg_params_lty
                    CurrentTable.m_theme_core_bg_params_lwd = mySource.m_theme_core_bg_params_lwd
                    CurrentTable.m_theme_core_fg_params_alpha = mySource.m_theme_core_fg_params_alpha
                    CurrentTable.m_theme_core_fg_params_col = mySource.m_theme_core_fg_params_col
                    CurrentTable.m_theme_core_fg_params_fontface = mySource.m_theme_core_fg_params_fontface
                    CurrentTable.m_theme_core_fg_params_fontfamily = mySource.m_theme_core_fg_params_fontfamily
                    CurrentTable.m_theme_core_fg_params_fontsize = mySource.m_theme_core_fg_params_fontsize
                    CurrentTable.m_theme_core_fg_params_hjust = mySource.m_theme_core_fg_params_hjust
                    CurrentTable.m_theme_core_fg_params_lineheight = mySource.m_theme_core_fg_params_lineheight
                    CurrentTable.m_theme_core_fg_params_parse = mySource.m_theme_core_fg_params_parse
                    CurrentTable.m_theme_core_fg_params_rot = mySource.m_theme_core_fg_params_rot
                    CurrentTable.m_theme_core_fg_params_vjust = mySource.m_theme_core_fg_params_vjust
                    CurrentTable.m_theme_core_fg_params_x = mySource.m_theme_core_fg_params_x
                    CurrentTable.m_theme_core_fg_params_y = mySource.m_theme_core_fg_params_y
                    CurrentTable.m_theme_core_padding = mySource.m_theme_core_padding
                    ' Row header theme fields.
                    CurrentTable.m_theme_rowhead_bg_params_alpha = mySource.m_theme_rowhead_bg_params_alpha
                    CurrentTable.m_theme_rowhead_bg_params_col = mySource.m_theme_rowhead_bg_params_col
                    CurrentTable.m_theme_rowhead_bg_params_fill = mySource.m_theme_rowhead_bg_params_fill
                    CurrentTable.m_theme_rowhead_bg_params_lty = mySource.m_theme_rowhead_bg_params_lty
                    CurrentTable.m_theme_rowhead_bg_params_lwd = mySource.m_theme_rowhead_bg_params_lwd
                    CurrentTable.m_theme_rowhead_fg_params_alpha = mySource.m_theme_rowhead_fg_params_alpha
                    CurrentTable.m_theme_rowhead_fg_params_col = mySource.m_theme_rowhead_fg_params_col
                    CurrentTable.m_theme_rowhead_fg_params_fontface = mySource.m_theme_rowhead_fg_params_fontface
                    CurrentTable.m_theme_rowhead_fg_params_fontfamily = mySource.m_theme_rowhead_fg_params_fontfamily
                    CurrentTable.m_theme_rowhead_fg_params_fontsize = mySource.m_theme_rowhead_fg_params_fontsize
                    CurrentTable.m_theme_rowhead_fg_params_hjust = mySource.m_theme_rowhead_fg_params_hjust
                    CurrentTable.m_theme_rowhead_fg_params_lineheight = mySource.m_theme_rowhead_fg_params_lineheight
                    CurrentTable.m_theme_rowhead_fg_params_parse = mySource.m_theme_rowhead_fg_params_parse
                    CurrentTable.m_theme_rowhead_fg_params_rot = mySource.m_theme_rowhead_fg_params_rot
                    CurrentTable.m_theme_rowhead_fg_params_vjust = mySource.m_theme_rowhead_fg_params_vjust
                    CurrentTable.m_theme_rowhead_fg_params_x = mySource.m_theme_rowhead_fg_params_x
                    CurrentTable.m_theme_rowhead_fg_params_y = mySource.m_theme_rowhead_fg_params_y
                    CurrentTable.m_theme_rowhead_padding = mySource.m_theme_rowhead_padding
                    ' The five base settings close the copy list.
                    CurrentTable.m_theme__base_colour = mySource.m_theme__base_colour
                    CurrentTable.m_theme__base_family = mySource.m_theme__base_family
                    CurrentTable.m_theme__base_size = mySource.m_theme__base_size
                    CurrentTable.m_theme__padding = mySource.m_theme__padding
                    CurrentTable.m_theme__parse = mySource.m_theme__parse

                    ' Base

                    txt_base_colour.txt_T.Text = CurrentTable.m_theme__base_colour
                    ' The base composite editors get their text from the updated table; Obj and
                    ' Mode are set again to the same table and field names.
                    txt_base_colour.Obj = CurrentTable
                    txt_base_colour.Mode = "m_theme__base_colour"

                    txt_base_family.txt_T.Text = CurrentTable.m_theme__base_family
                    txt_base_family.Obj = CurrentTable
                    txt_base_family.mode = "m_theme__base_family"

                    ' m_theme__parse

                    If CurrentTable.m_theme__parse Then
                        ' Check boxes are set from the already-copied table fields, so each box
                        ' and its table flag agree afterwards.
                        cb_Parse.IsChecked = True
                    Else
                        cb_Parse.IsChecked = False
                    End If

                    ' m_theme_core_padding

                    txt_theme_core_padding.Text = CurrentTable.m_theme_core_padding

                    ' m_theme_core_fg_params_parse

                    If CurrentTable.m_theme_core_fg_params_parse Then
                        cb__theme_core_parse.IsChecked = True
                    Else
                        cb__theme_core_parse.IsChecked = False
                    End If

                    ' m_theme_core_fg_params_col

                    txt_theme_core_fg_params_col.txt_T.Text = CurrentTable.m_theme_core_fg_params_col
                    ' The refresh below walks the core, colhead and rowhead blocks in the same
                    ' order and with the same controls as prop_Table_Loaded.
                    txt_theme_core_fg_params_col.Obj = CurrentTable
                    txt_theme_core_fg_params_col.Mode = "m_theme_core_fg_params_col"

                    ' m_theme_core_bg_params_col

                    txt_theme_core_bg_params_col.txt_T.Text = CurrentTable.m_theme_core_bg_params_col
                    txt_theme_core_bg_params_col.Obj = CurrentTable
                    txt_theme_core_bg_params_col.Mode = "m_theme_core_bg_params_col"

                    ' m_theme_core_bg_params_fill

                    txt_theme_core_bg_params_fill.txt_T.Text = CurrentTable.m_theme_core_bg_params_fill
                    txt_theme_core_bg_params_fill.Obj = CurrentTable
                    txt_theme_core_bg_params_fill.Mode = "m_theme_core_bg_params_fill"

                    ' m_theme_core_bg_params_alpha

                    txt_theme_core_bg_params_alpha.txt_T.Text = CurrentTable.m_theme_core_bg_params_alpha
                    txt_theme_core_bg_params_alpha.Obj = CurrentTable
                    txt_theme_core_bg_params_alpha.Mode = "m_theme_core_bg_params_alpha"

                    ' m_theme_core_fg_params_alpha

                    txt_theme_core_fg_params_alpha.txt_T.Text = CurrentTable.m_theme_core_fg_params_alpha
                    txt_theme_core_fg_params_alpha.Obj = CurrentTable
                    txt_theme_core_fg_params_alpha.Mode = "m_theme_core_fg_params_alpha"

                    ' m_theme_core_bg_params_lty

                    txt_theme_core_bg_params_lty.txt_T.Text = CurrentTable.m_theme_core_bg_params_lty
                    txt_theme_core_bg_params_lty.Obj = CurrentTable
                    txt_theme_core_bg_params_lty.mode = "m_theme_core_bg_params_lty"

                    ' m_theme_core_bg_params_lwd

                    txt_theme_core_bg_params_lwd.Text = CurrentTable.m_theme_core_bg_params_lwd

                    ' m_theme_core_fg_params_fontsize

                    txt_theme_core_fg_params_fontsize.Text = CurrentTable.m_theme_core_fg_params_fontsize

                    ' m_theme_core_fg_params_fontfamily

                    txt_theme_core_fg_params_fontfamily.txt_T.Text = CurrentTable.m_theme_core_fg_params_fontfamily
                    txt_theme_core_fg_params_fontfamily.Obj = CurrentTable
                    txt_theme_core_fg_params_fontfamily.mode = "m_theme_core_fg_params_fontfamily"

                    ' m_theme_core_fg_params_fontface

                    txt_theme_core_fg_params_fontface.txt_T.Text = CurrentTable.m_theme_core_fg_params_fontface
                    txt_theme_core_fg_params_fontface.Obj = CurrentTable
                    txt_theme_core_fg_params_fontface.mode = "m_theme_core_fg_params_fontface"

                    ' m_theme_core_fg_params_lineheight

                    txt_theme_core_fg_params_lineheight.Text = CurrentTable.m_theme_core_fg_params_lineheight

                    ' m_theme_core_fg_params_rot

                    txt_theme_core_fg_params_rot.Text = CurrentTable.m_theme_core_fg_params_rot

                    ' m_theme_core_fg_params_hjust

                    txt_theme_core_fg_params_hjust.txt_T.Text = CurrentTable.m_theme_core_fg_params_hjust
                    txt_theme_core_fg_params_hjust.Obj = CurrentTable
                    txt_theme_core_fg_params_hjust.mode = "m_theme_core_fg_params_hjust"

                    Dim curContextMenu As ContextMenu = txt_theme_core_fg_params_hjust.txt_T.ContextMenu

                    ' prop_Table_Loaded trims these menus once; loading a file after it leaves them
                    ' as they are.
                    If firstLoad Then
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    End If

                    ' m_theme_core_fg_params_vjust

                    txt_theme_core_fg_params_vjust.txt_T.Text = CurrentTable.m_theme_core_fg_params_vjust
                    txt_theme_core_fg_params_vjust.Obj = CurrentTable
                    txt_theme_core_fg_params_vjust.mode = "m_theme_core_fg_params_vjust"

                    curContextMenu = txt_theme_core_fg_params_vjust.txt_T.ContextMenu

                    ' Same firstLoad guard for the core vjust menu.
                    If firstLoad Then
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    End If

                    ' m_theme_core_fg_params_x

                    txt_theme_core_fg_params_x.Text = CurrentTable.m_theme_core_fg_params_x

                    ' m_theme_core_fg_params_y

                    txt_theme_core_fg_params_y.Text = CurrentTable.m_theme_core_fg_params_y

                    ' m_theme_colhead_padding

                    txt_theme_colhead_padding.Text = CurrentTable.m_theme_colhead_padding

                    ' m_theme_colhead_fg_params_parse

                    If CurrentTable.m_theme_colhead_fg_params_parse Then
                        ' Column header section refresh, mirroring the core one.
                        cb__theme_colhead_parse.IsChecked = True
                    Else
                        cb__theme_colhead_parse.IsChecked = False
                    End If

                    ' m_theme_colhead_fg_params_col

                    txt_theme_colhead_fg_params_col.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_col
                    ' Column header composite editors are re-pointed at the same table and field
                    ' names.
                    txt_theme_colhead_fg_params_col.Obj = CurrentTable
                    txt_theme_colhead_fg_params_col.Mode = "m_theme_colhead_fg_params_col"

                    ' m_theme_colhead_bg_params_col

                    txt_theme_colhead_bg_params_col.txt_T.Text = CurrentTable.m_theme_colhead_bg_params_col
                    txt_theme_colhead_bg_params_col.Obj = CurrentTable
                    txt_theme_colhead_bg_params_col.Mode = "m_theme_colhead_bg_params_col"

                    ' m_theme_colhead_bg_params_fill

                    txt_theme_colhead_bg_params_fill.txt_T.Text = CurrentTable.m_theme_colhead_bg_params_fill
                    txt_theme_colhead_bg_params_fill.Obj = CurrentTable
                    txt_theme_colhead_bg_params_fill.Mode = "m_theme_colhead_bg_params_fill"

                    ' m_theme_colhead_bg_params_alpha

                    txt_theme_colhead_bg_params_alpha.txt_T.Text = CurrentTable.m_theme_colhead_bg_params_alpha
                    txt_theme_colhead_bg_params_alpha.Obj = CurrentTable
                    txt_theme_colhead_bg_params_alpha.Mode = "m_theme_colhead_bg_params_alpha"

                    ' m_theme_colhead_fg_params_alpha

                    txt_theme_colhead_fg_params_alpha.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_alpha
                    txt_theme_colhead_fg_params_alpha.Obj = CurrentTable
                    txt_theme_colhead_fg_params_alpha.Mode = "m_theme_colhead_fg_params_alpha"

                    ' m_theme_colhead_bg_params_lty

                    txt_theme_colhead_bg_params_lty.txt_T.Text = CurrentTable.m_theme_colhead_bg_params_lty
                    txt_theme_colhead_bg_params_lty.Obj = CurrentTable
                    txt_theme_colhead_bg_params_lty.mode = "m_theme_colhead_bg_params_lty"

                    ' m_theme_colhead_bg_params_lwd

                    txt_theme_colhead_bg_params_lwd.Text = CurrentTable.m_theme_colhead_bg_params_lwd

                    ' m_theme_colhead_fg_params_fontsize

                    txt_theme_colhead_fg_params_fontsize.Text = CurrentTable.m_theme_colhead_fg_params_fontsize

                    ' m_theme_colhead_fg_params_fontfamily

                    txt_theme_colhead_fg_params_fontfamily.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_fontfamily
                    txt_theme_colhead_fg_params_fontfamily.Obj = CurrentTable
                    txt_theme_colhead_fg_params_fontfamily.mode = "m_theme_colhead_fg_params_fontfamily"

                    ' m_theme_colhead_fg_params_fontface

                    txt_theme_colhead_fg_params_fontface.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_fontface
                    txt_theme_colhead_fg_params_fontface.Obj = CurrentTable
                    txt_theme_colhead_fg_params_fontface.mode = "m_theme_colhead_fg_params_fontface"

                    ' m_theme_colhead_fg_params_lineheight

                    txt_theme_colhead_fg_params_lineheight.Text = CurrentTable.m_theme_colhead_fg_params_lineheight

                    ' m_theme_colhead_fg_params_rot

                    txt_theme_colhead_fg_params_rot.Text = CurrentTable.m_theme_colhead_fg_params_rot

                    ' m_theme_colhead_fg_params_hjust

                    txt_theme_colhead_fg_params_hjust.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_hjust
                    txt_theme_colhead_fg_params_hjust.Obj = CurrentTable
                    txt_theme_colhead_fg_params_hjust.mode = "m_theme_colhead_fg_params_hjust"

                    curContextMenu = txt_theme_colhead_fg_params_hjust.txt_T.ContextMenu

                    ' Column header hjust menu, guarded the same way.
                    If firstLoad Then
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    End If

                    ' m_theme_colhead_fg_params_vjust

                    txt_theme_colhead_fg_params_vjust.txt_T.Text = CurrentTable.m_theme_colhead_fg_params_vjust
                    txt_theme_colhead_fg_params_vjust.Obj = CurrentTable
                    txt_theme_colhead_fg_params_vjust.mode = "m_theme_colhead_fg_params_vjust"

                    curContextMenu = txt_theme_colhead_fg_params_vjust.txt_T.ContextMenu

                    If firstLoad Then
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    End If

                    ' m_theme_colhead_fg_params_x

                    txt_theme_colhead_fg_params_x.Text = CurrentTable.m_theme_colhead_fg_params_x

                    ' m_theme_colhead_fg_params_y

                    txt_theme_colhead_fg_params_y.Text = CurrentTable.m_theme_colhead_fg_params_y

                    ' m_theme_rowhead_padding

                    txt_theme_rowhead_padding.Text = CurrentTable.m_theme_rowhead_padding

                    ' m_theme_rowhead_fg_params_parse

                    If CurrentTable.m_theme_rowhead_fg_params_parse Then
                        ' Row header section refresh, the last of the three blocks.
                        cb__theme_rowhead_parse.IsChecked = True
                    Else
                        cb__theme_rowhead_parse.IsChecked = False
                    End If

                    ' m_theme_rowhead_fg_params_col

                    txt_theme_rowhead_fg_params_col.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_col
                    ' Row header composite editors are re-pointed at the same table and field
                    ' names.
                    txt_theme_rowhead_fg_params_col.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_col.Mode = "m_theme_rowhead_fg_params_col"

                    ' m_theme_rowhead_bg_params_col

                    txt_theme_rowhead_bg_params_col.txt_T.Text = CurrentTable.m_theme_rowhead_bg_params_col
                    txt_theme_rowhead_bg_params_col.Obj = CurrentTable
                    txt_theme_rowhead_bg_params_col.Mode = "m_theme_rowhead_bg_params_col"

                    ' m_theme_rowhead_bg_params_fill

                    txt_theme_rowhead_bg_params_fill.txt_T.Text = CurrentTable.m_theme_rowhead_bg_params_fill
                    txt_theme_rowhead_bg_params_fill.Obj = CurrentTable
                    txt_theme_rowhead_bg_params_fill.Mode = "m_theme_rowhead_bg_params_fill"

                    ' m_theme_rowhead_bg_params_alpha

                    txt_theme_rowhead_bg_params_alpha.txt_T.Text = CurrentTable.m_theme_rowhead_bg_params_alpha
                    txt_theme_rowhead_bg_params_alpha.Obj = CurrentTable
                    txt_theme_rowhead_bg_params_alpha.Mode = "m_theme_rowhead_bg_params_alpha"

                    ' m_theme_rowhead_fg_params_alpha

                    txt_theme_rowhead_fg_params_alpha.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_alpha
                    txt_theme_rowhead_fg_params_alpha.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_alpha.Mode = "m_theme_rowhead_fg_params_alpha"

                    ' m_theme_rowhead_bg_params_lty

                    txt_theme_rowhead_bg_params_lty.txt_T.Text = CurrentTable.m_theme_rowhead_bg_params_lty
                    txt_theme_rowhead_bg_params_lty.Obj = CurrentTable
                    txt_theme_rowhead_bg_params_lty.mode = "m_theme_rowhead_bg_params_lty"

                    ' m_theme_rowhead_bg_params_lwd

                    txt_theme_rowhead_bg_params_lwd.Text = CurrentTable.m_theme_rowhead_bg_params_lwd

                    ' m_theme_rowhead_fg_params_fontsize

                    txt_theme_rowhead_fg_params_fontsize.Text = CurrentTable.m_theme_rowhead_fg_params_fontsize

                    ' m_theme_rowhead_fg_params_fontfamily

                    txt_theme_rowhead_fg_params_fontfamily.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_fontfamily
                    txt_theme_rowhead_fg_params_fontfamily.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_fontfamily.mode = "m_theme_rowhead_fg_params_fontfamily"

                    ' m_theme_rowhead_fg_params_fontface

                    txt_theme_rowhead_fg_params_fontface.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_fontface
                    txt_theme_rowhead_fg_params_fontface.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_fontface.mode = "m_theme_rowhead_fg_params_fontface"

                    ' m_theme_rowhead_fg_params_lineheight

                    txt_theme_rowhead_fg_params_lineheight.Text = CurrentTable.m_theme_rowhead_fg_params_lineheight

                    ' m_theme_rowhead_fg_params_rot

                    txt_theme_rowhead_fg_params_rot.Text = CurrentTable.m_theme_rowhead_fg_params_rot

                    ' m_theme_rowhead_fg_params_hjust

                    txt_theme_rowhead_fg_params_hjust.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_hjust
                    txt_theme_rowhead_fg_params_hjust.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_hjust.mode = "m_theme_rowhead_fg_params_hjust"

                    curContextMenu = txt_theme_rowhead_fg_params_hjust.txt_T.ContextMenu

                    ' Row header hjust menu, guarded the same way.
                    If firstLoad Then
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    End If

                    ' m_theme_rowhead_fg_params_vjust

                    txt_theme_rowhead_fg_params_vjust.txt_T.Text = CurrentTable.m_theme_rowhead_fg_params_vjust
                    txt_theme_rowhead_fg_params_vjust.Obj = CurrentTable
                    txt_theme_rowhead_fg_params_vjust.mode = "m_theme_rowhead_fg_params_vjust"

                    curContextMenu = txt_theme_rowhead_fg_params_vjust.txt_T.ContextMenu

                    If firstLoad Then
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                        curContextMenu.Items.RemoveAt(curContextMenu.Items.Count - 1)
                    End If

                    ' m_theme_rowhead_fg_params_x

                    txt_theme_rowhead_fg_params_x.Text = CurrentTable.m_theme_rowhead_fg_params_x

                    ' m_theme_rowhead_fg_params_y

                    txt_theme_rowhead_fg_params_y.Text = CurrentTable.m_theme_rowhead_fg_params_y

                End If

            End If
        Catch ex As Exception
            ' Errors from the dialog, the file, the binder or the cast are shown in a message box.
            ' If the failure happens during the refresh, fields copied before it keep their loaded
            ' values.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

End Class
