Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports System.Windows.Media.Animation
Imports WPFExtensions.Controls

Partial Public Class cPlotDefinition
    Inherits UserControl

    ''' <summary>
    ''' Rebuilds the side panel for the current selection. It resets all panels, then shows the one
    ''' matching the single selected item or data set, fills its name label and property editor, and
    ''' rebuilds that panel's context menu listing every item and data set. Each call starts from
    ''' the reset state, so it can be called after any change to the selection or to the lists.
    ''' </summary>
    Public Sub RefreshPanel()
        ' Any exception ends the refresh with no message and leaves the panel partly built. For
        ' example, a Name of Nothing leaves that label's Content as Nothing, so its ToString call
        ' in the escaping block throws and the labels after it stay unescaped.
        Try
            ' Every panel is collapsed and every name label emptied first, so at most one panel is
            ' visible after the branches run. The empty string also keeps Content non-null for the
            ' ToString calls at the end on the labels of panels that were not chosen.
            myGrd.Visibility = Windows.Visibility.Collapsed
            ' Emptying the label also keeps the underscore doubling at the end from compounding.
            ' Suppose an earlier refresh had left "a__b" in this label and it were not reset. The
            ' next pass would turn it into "a____b". After the reset, only a branch below can
            ' write a raw name back into it.
            lbl_PlotName.Content = ""
            ' Only the plot object list is unbound in the reset. lst_DataObjects keeps whatever
            ' source it had until the data-set branch assigns a new one. Until then its panel,
            ' DataGrd, is collapsed.
            lst_PlotObjects.ItemsSource = Nothing

            ' Each panel is reset together with its own name label, one pair per kind. The order
            ' of the pairs does not matter, because nothing is made visible until a branch below
            ' runs.
            TabeGRD.Visibility = Windows.Visibility.Collapsed
            ' The table label is emptied even when the table branch will run next, since that
            ' branch overwrites it with the raw table name anyway.
            lbl_TableName.Content = ""

            ImageGRD.Visibility = Windows.Visibility.Collapsed
            lbl_ImageName.Content = ""

            TextGRD.Visibility = Windows.Visibility.Collapsed
            lbl_TextName.Content = ""

            PairsGRD.Visibility = Windows.Visibility.Collapsed
            lbl_PairsName.Content = ""

            TextParagraphGRD.Visibility = Windows.Visibility.Collapsed
            lbl_TextParagraphName.Content = ""

            GridPanelGRD.Visibility = Windows.Visibility.Collapsed
            lbl_GridPanelName.Content = ""

            AnnotationGRD.Visibility = Windows.Visibility.Collapsed
            lbl_AnnotationName.Content = ""

            ' The data-set panel is reset along with the item panels even though its branch is
            ' chosen by a different condition. So moving from a selected data set to a selected
            ' item never leaves both panels visible.
            DataGrd.Visibility = Windows.Visibility.Collapsed
            lbl_DataSetName.Content = ""

            ' Only the data-set property host is cleared here. The other editor hosts keep their
            ' last editor while collapsed and get a new one when their branch runs.
            cDataProperties.Child = Nothing

            ' Exactly one of the eight item references must be set for its panel to show. If two
            ' or more are set, no branch matches and every panel stays collapsed from the reset
            ' above. The item branches do not test currentDataSet, so a selected item takes
            ' precedence over a selected data set.
            If Not IsNothing(CurrentPlot) And IsNothing(CurrentTable) And IsNothing(CurrentImage) And IsNothing(CurrentText) And IsNothing(CurrentPairs) And IsNothing(CurrentTextParagraph) And IsNothing(currentGridPanel) And IsNothing(currentAnnotation) Then
                ' VB's And, unlike AndAlso, evaluates every operand of the condition above even
                ' after one is False. Each operand is an IsNothing test with no side effect, so
                ' only the combined result matters. A change to AndAlso would not alter which
                ' branch is picked.
                myGrd.Visibility = Windows.Visibility.Visible
                ' Setting ItemsSource to Nothing first forces the list to rebind even when
                ' CurrentPlot.Objects is the same collection instance as before. Assigning the
                ' same reference again would not count as a change, and the list would keep
                ' showing its old items.
                lst_PlotObjects.ItemsSource = Nothing
                ' The list is given the plot's own Objects collection as its source, not a copy of
                ' it. Whatever that collection holds when it is bound is what the list shows.
                lst_PlotObjects.ItemsSource = CurrentPlot.Objects
                ' If CurrentPlot.Name is an empty string, the label stays empty and the escaping
                ' check at the end finds nothing to replace.
                lbl_PlotName.Content = CurrentPlot.Name
                'Param
                Dim prop As New prop_Plot
                ' The editor receives the plot before it is hosted. A new editor is built on every
                ' refresh, so any state held by the previous one is dropped.
                prop.CurrentPlot = CurrentPlot
                ' Assigning Child replaces whatever editor the host held before, so cProperties
                ' holds at most one prop_Plot at a time. The previous editor leaves the visual
                ' tree.
                cProperties.Child = prop
                'CtxMenu
                plt_context.Items.Clear()
                ' The menu is cleared on the line above before being rebuilt, so entries and Click
                ' handlers from earlier refreshes do not accumulate. lst_Plot holds every report
                ' item, not only plots, and its Text field names the kind that picks the icon
                ' below.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    ' For 0 To Count - 1 runs zero times when lst_Plot is empty, because the end
                    ' value -1 is below the start. The menu then has no item entries and, by the
                    ' separator rule below, no separator either.
                    Dim item As New MenuItem
                    ' Names are not checked for uniqueness here. Two entries with the same Name
                    ' get the same Header and Tag, so a handler that goes by the name cannot tell
                    ' them apart.
                    item.Header = My.Application.lst_Plot(i).Name
                    ' Header and Tag carry only the name. Item entries and data-set entries share
                    ' the ChangePlot handler, and the name is the entry's only link back to what
                    ' it stands for.
                    item.Tag = My.Application.lst_Plot(i).Name
                    ' A fresh Image is needed for every entry because a WPF element can have only
                    ' one parent. One shared Image could not be the Icon of several menu items at
                    ' once.
                    Dim img As New Image
                    ' An entry whose Text matches none of the eight kinds keeps an Image with no
                    ' Source, so it appears in the menu without an icon.
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        ' These pack URIs point to image files built as resources into the
                        ' Norvetix assembly. A new BitmapImage is created for every entry on every
                        ' refresh.
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        ' Text is matched against eight fixed strings in an ElseIf chain. The
                        ' strings all differ, so at most one test can succeed, and reordering the
                        ' tests would not change which icon an entry gets.
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        ' Example: an entry with Text "Image" fails the Plot and Table tests and
                        ' gets image_16.png here. An entry with Text "Chart" fails all eight tests
                        ' and keeps the empty Image.
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        ' The kind "Text" gets label_16.png, not text_16.png; text_16.png is used
                        ' for "TextParagraph" below. The comparison is whole-string equality, so
                        ' "TextParagraph" does not match this test.
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        ' Only the exact Text "GridPanel" reaches this icon. A Text such as "Grid"
                        ' falls through every test and gets no icon.
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    ' The Icon is set whether or not a Source was chosen, so every item entry
                    ' carries an Image element, possibly empty.
                    item.Icon = img
                    ' The handler is attached to the new MenuItem only. Entries from earlier
                    ' refreshes were removed by Clear, so they can no longer be clicked from this
                    ' menu.
                    AddHandler item.Click, AddressOf ChangePlot
                    ' Entries are appended in list index order, so menu position i matches
                    ' lst_Plot(i) within the item part of the menu. No entry is skipped, so an
                    ' item shown in this panel appears in its own menu when it is in lst_Plot.
                    plt_context.Items.Add(item)
                Next
                ' The separator is added only when both lists are non-empty, so it always sits
                ' between item entries and data-set entries and never alone at the top or bottom.
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    ' Worked example: three items and two data sets give three item entries, this
                    ' separator and two data-set entries, six children in all. Three items and no
                    ' data sets give just the three item entries. And evaluates both counts, which
                    ' has no side effect here.
                    Dim items As Separator = New Separator
                    ' The Separator is a plain child of Items with no Tag and no Click handler, so
                    ' clicking it reaches no entry logic.
                    plt_context.Items.Add(items)
                End If
                ' Data sets follow the items in list order. Each gets the same data-set icon and
                ' the same ChangePlot handler as the item entries.
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    ' Like the item loop, this runs zero times when lst_DataSets is empty. With
                    ' three items and two data sets, lst_DataSets(0) lands at menu index 4: items
                    ' at 0 to 2, the separator at 3.
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    ' Because Tag holds only the name, a data set and an item sharing a Name
                    ' produce entries with identical Tags.
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    ' Every data-set entry gets its own BitmapImage and Image, although they all
                    ' show the same file. The single-parent rule applies here as it does for the
                    ' item icons.
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    ' The entry is added only after its Header, Tag, Icon and handler are set. If
                    ' building the icon throws, this entry is never added, and the refresh ends.
                    plt_context.Items.Add(DSitem)
                Next
                ' In the plot branch this call runs here and again after the If block, so a
                ' refresh that shows a plot calls it twice. The other branches rely only on the
                ' call after the block.
                Functions.ActualizeRibbons()
            ElseIf IsNothing(CurrentPlot) And Not IsNothing(CurrentTable) And IsNothing(CurrentImage) And IsNothing(CurrentText) And IsNothing(CurrentPairs) And IsNothing(CurrentTextParagraph) And IsNothing(currentGridPanel) And IsNothing(currentAnnotation) Then
                'Form
                TabeGRD.Visibility = Windows.Visibility.Visible
                ' The table branch follows the plot pattern but has no object list. Each item kind
                ' has its own panel, its own property host (here cTableProperties) and its own
                ' context menu (here plt_context2).
                lbl_TableName.Content = CurrentTable.Name
                'Param
                Dim prop As New prop_Table
                ' CurrentTable is known to be non-null here, because the branch condition tested
                ' it. The seven other item references are Nothing at this point.
                prop.CurrentTable = CurrentTable
                ' cProperties is not touched in this branch, so a prop_Plot from an earlier
                ' refresh stays in it while myGrd is collapsed.
                cTableProperties.Child = prop
                'CtxMenu
                plt_context2.Items.Clear()

                ' This menu body repeats the plot branch. A change to the icon mapping, the
                ' separator rule or the entry layout has to be made in all nine copies to keep the
                ' menus alike.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    ' This loop fills plt_context2 only. The menus of the other panels keep the
                    ' entries from the last refresh that showed them, and each is rebuilt only
                    ' when its own branch runs.
                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf ChangePlot
                    plt_context2.Items.Add(item)
                Next
                ' The separator rule is the same as in the plot menu. With an empty lst_Plot no
                ' separator is added, so a menu holding only data sets starts directly with a
                ' data-set entry.
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    Dim items As Separator = New Separator
                    plt_context2.Items.Add(items)
                End If
                ' VB evaluates the end value of a For once, when the loop starts, so
                ' lst_DataSets.Count is read a single time for this loop.
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    ' The table branch ends without its own call to Functions.ActualizeRibbons. It
                    ' relies on the shared call after the If block.
                    plt_context2.Items.Add(DSitem)
                Next

            ElseIf IsNothing(CurrentPlot) And IsNothing(CurrentTable) And Not IsNothing(CurrentImage) And IsNothing(CurrentText) And IsNothing(CurrentPairs) And IsNothing(CurrentTextParagraph) And IsNothing(currentGridPanel) And IsNothing(currentAnnotation) Then
                'Form
                ImageGRD.Visibility = Windows.Visibility.Visible
                ' The image branch fills ImageGRD, cImageProperties and plt_context3 in the same
                ' way.
                lbl_ImageName.Content = CurrentImage.Name
                'Param
                Dim prop As New prop_Image
                ' Only the image host changes here; cTableProperties and cProperties keep whatever
                ' editors they held while their panels are collapsed.
                prop.CurrentImage = CurrentImage
                cImageProperties.Child = prop
                'CtxMenu
                plt_context3.Items.Clear()

                ' The entries built for plt_context3 are separate objects from those in
                ' plt_context2 and the other menus. No MenuItem, Image or BitmapImage is shared
                ' between menus.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    ' The sender passed to ChangePlot for this entry is the MenuItem itself, whose
                    ' Tag holds the name set a few lines above.
                    AddHandler item.Click, AddressOf ChangePlot
                    plt_context3.Items.Add(item)
                Next
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    Dim items As Separator = New Separator
                    plt_context3.Items.Add(items)
                End If
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    plt_context3.Items.Add(DSitem)
                Next

            ElseIf IsNothing(CurrentPlot) And IsNothing(CurrentTable) And IsNothing(CurrentImage) And Not IsNothing(CurrentText) And IsNothing(CurrentPairs) And IsNothing(CurrentTextParagraph) And IsNothing(currentGridPanel) And IsNothing(currentAnnotation) Then
                'Form
                TextGRD.Visibility = Windows.Visibility.Visible
                ' The text branch assigns its item through the editor's currentText property and
                ' builds menu plt_context4.
                lbl_TextName.Content = CurrentText.Name
                'Param
                Dim prop As New prop_text
                prop.currentText = CurrentText
                ' The text panel has no object list, so its label, its editor in cTextProperties
                ' and its menu are the only contents this branch fills.
                cTextProperties.Child = prop
                'CtxMenu
                plt_context4.Items.Clear()

                ' The text menu is rebuilt in full on every text refresh, even when its entries
                ' would be the same as last time. The branch does not compare with what
                ' plt_context4 already holds.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf ChangePlot
                    plt_context4.Items.Add(item)
                Next
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    Dim items As Separator = New Separator
                    plt_context4.Items.Add(items)
                End If
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    plt_context4.Items.Add(DSitem)
                Next

            ElseIf IsNothing(CurrentPlot) And IsNothing(CurrentTable) And IsNothing(CurrentImage) And IsNothing(CurrentText) And Not IsNothing(CurrentPairs) And IsNothing(CurrentTextParagraph) And IsNothing(currentGridPanel) And IsNothing(currentAnnotation) Then
                'Form
                PairsGRD.Visibility = Windows.Visibility.Visible
                ' The pairs branch uses cPairsProperties and plt_context5.
                lbl_PairsName.Content = CurrentPairs.Name
                'Param
                Dim prop As New prop_Pairs
                prop.CurrentPairs = CurrentPairs
                ' Like the table, image and text panels, the pairs panel gets only a label, an
                ' editor and a menu, with no object list to bind.
                cPairsProperties.Child = prop
                'CtxMenu
                plt_context5.Items.Clear()
                ' i takes the values 0 through Count - 1. With two items, lst_Plot(0) and
                ' lst_Plot(1) become the first two entries of plt_context5.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf ChangePlot
                    plt_context5.Items.Add(item)
                Next
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    Dim items As Separator = New Separator
                    plt_context5.Items.Add(items)
                End If
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    plt_context5.Items.Add(DSitem)
                Next

            ElseIf IsNothing(CurrentPlot) And IsNothing(CurrentTable) And IsNothing(CurrentImage) And IsNothing(CurrentText) And IsNothing(CurrentPairs) And Not IsNothing(CurrentTextParagraph) And IsNothing(currentGridPanel) And IsNothing(currentAnnotation) Then
                'Form
                TextParagraphGRD.Visibility = Windows.Visibility.Visible
                ' The text paragraph branch uses cTextParagraphProperties and plt_context6.
                lbl_TextParagraphName.Content = CurrentTextParagraph.Name
                'Param
                Dim prop As New prop_TextParagraph
                prop.CurrentTextParagraph = CurrentTextParagraph
                ' After this assignment the text paragraph panel shows the new editor. The
                ' prop_text in cTextProperties from any earlier text refresh stays there
                ' untouched.
                cTextParagraphProperties.Child = prop
                'CtxMenu
                plt_context6.Items.Clear()

                ' plt_context6 was emptied just above, so after this loop it holds exactly one
                ' entry per lst_Plot item, then the optional separator and the data sets.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf ChangePlot
                    plt_context6.Items.Add(item)
                Next
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    Dim items As Separator = New Separator
                    plt_context6.Items.Add(items)
                End If
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    plt_context6.Items.Add(DSitem)
                Next

            ElseIf IsNothing(CurrentPlot) And IsNothing(CurrentTable) And IsNothing(CurrentImage) And IsNothing(CurrentText) And IsNothing(CurrentPairs) And IsNothing(CurrentTextParagraph) And Not IsNothing(currentGridPanel) And IsNothing(currentAnnotation) Then
                'Form
                GridPanelGRD.Visibility = Windows.Visibility.Visible
                ' The grid panel branch uses cGridPanelProperties and plt_context7.
                lbl_GridPanelName.Content = currentGridPanel.Name
                'Param
                Dim prop As New prop_GridPanel
                prop.CurrentGridPanel = currentGridPanel
                ' As in the other branches, the editor is created fresh, so any unsaved state in a
                ' prop_GridPanel from a previous refresh is not carried over.
                cGridPanelProperties.Child = prop
                'CtxMenu
                plt_context7.Items.Clear()

                ' The grid panel menu is built from the same two global lists as every other menu,
                ' so a change to either list shows in a menu only after a refresh that reaches its
                ' branch.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf ChangePlot
                    plt_context7.Items.Add(item)
                Next
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    Dim items As Separator = New Separator
                    plt_context7.Items.Add(items)
                End If
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    plt_context7.Items.Add(DSitem)
                Next

            ElseIf IsNothing(CurrentPlot) And IsNothing(CurrentTable) And IsNothing(CurrentImage) And IsNothing(CurrentText) And IsNothing(CurrentPairs) And IsNothing(CurrentTextParagraph) And IsNothing(currentGridPanel) And Not IsNothing(currentAnnotation) Then
                'Form
                AnnotationGRD.Visibility = Windows.Visibility.Visible
                ' The annotation branch hosts its editor in cAnnotationlProperties and builds
                ' plt_context8.
                lbl_AnnotationName.Content = currentAnnotation.Name
                'Param
                Dim prop As New prop_annotation
                prop.CurrentAnnotation = currentAnnotation
                ' The annotation branch does not call Functions.ActualizeRibbons itself; the call
                ' after the If block covers it.
                cAnnotationlProperties.Child = prop
                'CtxMenu
                plt_context8.Items.Clear()
                ' Count - 1 is computed once before the first pass. An empty lst_Plot leaves
                ' plt_context8 with only data-set entries, or empty when there are no data sets
                ' either.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf ChangePlot
                    plt_context8.Items.Add(item)
                Next
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    Dim items As Separator = New Separator
                    plt_context8.Items.Add(items)
                End If
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    plt_context8.Items.Add(DSitem)
                Next
            ElseIf Not IsNothing(currentDataSet) And IsNothing(CurrentPlot) And IsNothing(CurrentTable) And IsNothing(CurrentImage) And IsNothing(CurrentText) And IsNothing(CurrentPairs) And IsNothing(CurrentTextParagraph) And IsNothing(currentGridPanel) And IsNothing(currentAnnotation) Then
                'Form
                DataGrd.Visibility = Windows.Visibility.Visible
                ' This branch is reached only when no item reference is set. Data sets get an
                ' object list and a context menu but no property editor, so cDataProperties stays
                ' cleared from the reset.
                lbl_DataSetName.Content = currentDataSet.Name
                ' Cleared before being reassigned so the list rebinds even when the data set's
                ' Objects collection is the same instance as last time.
                lst_DataObjects.ItemsSource = Nothing
                ' lst_PlotObjects was unbound in the reset and the plot branch did not run, so
                ' while DataGrd is shown only lst_DataObjects carries a source.
                lst_DataObjects.ItemsSource = currentDataSet.Objects

                'CtxMenu
                plt_datacontext.Items.Clear()

                ' The data-set panel's menu, plt_datacontext, lists the same item entries as the
                ' item menus, in the same order and with the same icons.
                For i = 0 To My.Application.lst_Plot.Count - 1
                    Dim item As New MenuItem
                    item.Header = My.Application.lst_Plot(i).Name
                    item.Tag = My.Application.lst_Plot(i).Name
                    Dim img As New Image
                    If My.Application.lst_Plot(i).Text = "Plot" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/NewPlot_16_2.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Table" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/Table-icon_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Image" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/image_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Text" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/label_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Pairs" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/pairs_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "TextParagraph" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/text_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "GridPanel" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/grid_layout_16.png", UriKind.RelativeOrAbsolute))
                    ElseIf My.Application.lst_Plot(i).Text = "Annotation" Then
                        img.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/annotation_16.png", UriKind.RelativeOrAbsolute))
                    End If
                    item.Icon = img
                    AddHandler item.Click, AddressOf ChangePlot
                    plt_datacontext.Items.Add(item)
                Next
                If My.Application.lst_DataSets.Count > 0 And My.Application.lst_Plot.Count > 0 Then
                    Dim items As Separator = New Separator
                    plt_datacontext.Items.Add(items)
                End If
                ' The data-set entries here cover every data set in lst_DataSets, with no entry
                ' skipped for the one being shown.
                For i = 0 To My.Application.lst_DataSets.Count - 1
                    Dim DSitem As New MenuItem
                    DSitem.Header = My.Application.lst_DataSets(i).Name
                    DSitem.Tag = My.Application.lst_DataSets(i).Name
                    Dim DSimg As New Image
                    DSimg.Source = New BitmapImage(New Uri("/Norvetix;component/Controls/images/DataSet_16_2.png", UriKind.RelativeOrAbsolute))
                    DSitem.Icon = DSimg
                    AddHandler DSitem.Click, AddressOf ChangePlot
                    plt_datacontext.Items.Add(DSitem)
                Next
            End If
            ' Runs after whichever branch ran, including when none matched and every panel is
            ' collapsed.
            Functions.ActualizeRibbons()

            'replace _ =>__
            If lbl_AnnotationName.Content.ToString.Contains("_") Then
                ' A WPF Label treats an underscore as the access-key marker and hides it, so each
                ' name shown here has its underscores doubled to display them literally, e.g.
                ' "my_plot" becomes "my__plot". This must run after the branches above, because
                ' they write the raw names into the labels.
                lbl_AnnotationName.Content = lbl_AnnotationName.Content.ToString.Replace("_", "__")
            End If
            ' The data-set label is escaped the same way. When another panel was chosen, it holds
            ' "" from the reset and Contains returns False.
            If lbl_DataSetName.Content.ToString.Contains("_") Then
                lbl_DataSetName.Content = lbl_DataSetName.Content.ToString.Replace("_", "__")
            End If
            ' Replace doubles every underscore, not only the first: "grid_a_b" becomes
            ' "grid__a__b".
            If lbl_GridPanelName.Content.ToString.Contains("_") Then
                lbl_GridPanelName.Content = lbl_GridPanelName.Content.ToString.Replace("_", "__")
            End If
            ' Each of these checks touches one label, so their order does not matter. Only one
            ' branch runs, so at most one label holds a name and the rest are empty.
            If lbl_ImageName.Content.ToString.Contains("_") Then
                lbl_ImageName.Content = lbl_ImageName.Content.ToString.Replace("_", "__")
            End If
            ' A name that already contains a double underscore, such as "a__b", becomes "a____b",
            ' which the label displays as "a__b".
            If lbl_PairsName.Content.ToString.Contains("_") Then
                lbl_PairsName.Content = lbl_PairsName.Content.ToString.Replace("_", "__")
            End If
            ' The plot label is escaped here, after the plot branch has written CurrentPlot.Name
            ' into it.
            If lbl_PlotName.Content.ToString.Contains("_") Then
                lbl_PlotName.Content = lbl_PlotName.Content.ToString.Replace("_", "__")
            End If
            ' Contains is tested first, so Content is reassigned only when there is something to
            ' replace. A name without underscores keeps the value the branch wrote.
            If lbl_TableName.Content.ToString.Contains("_") Then
                lbl_TableName.Content = lbl_TableName.Content.ToString.Replace("_", "__")
            End If
            If lbl_TextName.Content.ToString.Contains("_") Then
                lbl_TextName.Content = lbl_TextName.Content.ToString.Replace("_", "__")
            End If
            If lbl_TextParagraphName.Content.ToString.Contains("_") Then
                ' Only what the label displays changes. Replace returns a new string, so the Name
                ' of the selected item or data set is not modified by the doubling.
                lbl_TextParagraphName.Content = lbl_TextParagraphName.Content.ToString.Replace("_", "__")
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
