Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

''' <summary>
''' Presents a searchable list of plot theme settings and, when one is picked, hosts a matching
''' editor bound to the theme object held in CurrentObject. On the first load, ItemsList is filled
''' with one Itm per setting; the Itm's Text is the key that the selection handler matches to choose
''' an editor. Line, rect and text elements get their own sub-object of the theme, while most other
''' settings get the whole theme plus a type string naming the setting. The search box swaps the
''' list's source for a filtered copy. Two menu handlers write the theme to a .sttm file with
''' BinaryFormatter, or read one back and copy its non-Nothing writable properties into the existing
''' theme. CurrentObject must be assigned before the user selects anything, because each branch of
''' the selection handler dereferences it.
''' </summary>
Public Class prop_theme
    ''' <summary>
    ''' This class never assigns a new theme object here. The selection handler passes either this
    ''' object or one of its element properties to the editors, and the open handler copies loaded
    ''' values into it.
    ''' </summary>
    Public Property CurrentObject As DataClass.CustomTheme
    ''' <summary>
    ''' Set to False after the first Loaded run. WPF raises Loaded again whenever the control
    ''' re-enters a visual tree, and the flag keeps those later events from rebuilding the list or
    ''' resetting its ItemsSource, which would drop an active search filter.
    ''' </summary>
    Dim firstLoad As Boolean = True
    ''' <summary>
    ''' The full, unfiltered list of settings in display order. The search handler reads it to build
    ''' filtered lists and binds this same instance again when the search box is emptied.
    ''' </summary>
    Public ItemsList As New List(Of Itm)
    ''' <summary>
    ''' Builds the list only on the first Loaded event. Nothing here reads CurrentObject, so the
    ''' list can be filled before the theme is assigned.
    ''' </summary>
    Private Sub prop_theme_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded


        If firstLoad Then
            ' Clearing first keeps exactly one entry per setting, even if entries were added to
            ' the public list before the first load.
            ItemsList.Clear()
            ' Each entry is built as (key, icon pack URI, description). The key must exactly equal
            ' a Case label in myDataSetList_SelectionChanged, or selecting it leaves the editor
            ' area empty. The icon follows the editor the key opens: the line icon for prop_ggline
            ' keys, the rectangle icon for prop_ggrect, the text icon for prop_ggtext, and the
            ' other icon for settings with their own editors.
            ItemsList.Add(New Itm("line", "/Norvetix;component/Images/property_line_16.png", "all line elements (element_line)"))
            ItemsList.Add(New Itm("rect", "/Norvetix;component/Images/property_rectangle_16.png", "all rectangular elements (element_rect)"))
            ItemsList.Add(New Itm("text", "/Norvetix;component/Images/property_text_16.png", "all text elements (element_text)"))
            ItemsList.Add(New Itm("title", "/Norvetix;component/Images/property_text_16.png", "all title elements: plot, axes, legends (element_text; inherits from text)"))
            ' After the four base elements (line, rect, text and title), entries follow in
            ' alphabetical order of key. Search results keep list order, so they also come out
            ' sorted.
            ItemsList.Add(New Itm("aspect.ratio", "/Norvetix;component/Images/property_other_16.png", "aspect ratio of the panel"))
            ItemsList.Add(New Itm("axis.line", "/Norvetix;component/Images/property_line_16.png", "lines along axes (element_line; inherits from line)"))
            ItemsList.Add(New Itm("axis.line.x", "/Norvetix;component/Images/property_line_16.png", "line along x axis (element_line; inherits from axis.line)"))
            ItemsList.Add(New Itm("axis.line.y", "/Norvetix;component/Images/property_line_16.png", "line along y axis (element_line; inherits from axis.line)"))
            ItemsList.Add(New Itm("axis.text", "/Norvetix;component/Images/property_text_16.png", "tick labels along axes (element_text; inherits from text)"))
            ItemsList.Add(New Itm("axis.text.x", "/Norvetix;component/Images/property_text_16.png", "x axis tick labels (element_text; inherits from axis.text)"))
            ' Keys and descriptions follow the argument names of ggplot2's theme() function. The
            ' dotted names mirror the inheritance the descriptions spell out; for example,
            ' axis.text.x.top inherits from axis.text.x, which inherits from axis.text.
            ItemsList.Add(New Itm("axis.text.x.top", "/Norvetix;component/Images/property_text_16.png", "x axis tick labels on top axis (element_text; inherits from axis.text.x)"))
            ItemsList.Add(New Itm("axis.text.y", "/Norvetix;component/Images/property_text_16.png", "y axis tick labels (element_text; inherits from axis.text)"))
            ItemsList.Add(New Itm("axis.text.y.right", "/Norvetix;component/Images/property_text_16.png", "y axis tick labels on right axis (element_text; inherits from axis.text.y)"))
            ItemsList.Add(New Itm("axis.ticks", "/Norvetix;component/Images/property_line_16.png", "tick marks along axes (element_line; inherits from line)"))
            ItemsList.Add(New Itm("axis.ticks.length", "/Norvetix;component/Images/property_other_16.png", "length of tick marks (unit)"))
            ItemsList.Add(New Itm("axis.ticks.x", "/Norvetix;component/Images/property_line_16.png", "x axis tick marks (element_line; inherits from axis.ticks)"))
            ItemsList.Add(New Itm("axis.ticks.y", "/Norvetix;component/Images/property_line_16.png", "y axis tick marks (element_line; inherits from axis.ticks)"))
            ItemsList.Add(New Itm("axis.title", "/Norvetix;component/Images/property_text_16.png", "label of axes (element_text; inherits from text)"))
            ItemsList.Add(New Itm("axis.title.x", "/Norvetix;component/Images/property_text_16.png", "x axis label (element_text; inherits from axis.title)"))
            ItemsList.Add(New Itm("axis.title.x.top", "/Norvetix;component/Images/property_text_16.png", "x axis label on top axis (element_text; inherits from axis.title.x)"))
            ItemsList.Add(New Itm("axis.title.y", "/Norvetix;component/Images/property_text_16.png", "y axis label (element_text; inherits from axis.title)"))
            ItemsList.Add(New Itm("axis.title.y.right", "/Norvetix;component/Images/property_text_16.png", "y axis label on right axis (element_text; inherits from axis.title.y)"))
            ItemsList.Add(New Itm("complete", "/Norvetix;component/Images/property_other_16.png", "set this to TRUE if this is a complete theme, such as the one returned by theme_grey(). Complete themes behave differently when added to a ggplot object. Also, when setting complete = TRUE all elements will be set to inherit from blank elements"))
            ItemsList.Add(New Itm("legend.background", "/Norvetix;component/Images/property_rectangle_16.png", "background of legend (element_rect; inherits from rect)"))
            ItemsList.Add(New Itm("legend.box", "/Norvetix;component/Images/property_other_16.png", "arrangement of multiple legends ('horizontal' or 'vertical')"))
            ItemsList.Add(New Itm("legend.box.background", "/Norvetix;component/Images/property_rectangle_16.png", "background of legend area (element_rect; inherits from rect)"))
            ItemsList.Add(New Itm("legend.box.just", "/Norvetix;component/Images/property_other_16.png", "justification of each legend within the overall bounding box, when there are multiple legends ('top', 'bottom', 'left', or 'right')"))
            ItemsList.Add(New Itm("legend.box.margin", "/Norvetix;component/Images/property_other_16.png", "margins around the full legend area, as specified using margin"))
            ItemsList.Add(New Itm("legend.box.spacing", "/Norvetix;component/Images/property_other_16.png", "The spacing between the plotting area and the legend box (unit)"))
            ItemsList.Add(New Itm("legend.direction", "/Norvetix;component/Images/property_other_16.png", "layout of items in legends ('horizontal' or 'vertical')"))
            ItemsList.Add(New Itm("legend.justification", "/Norvetix;component/Images/property_other_16.png", "anchor point for positioning legend inside plot ('center' or two-element numeric vector) or the justification according to the plot area when positioned outside the plot "))
            ItemsList.Add(New Itm("legend.key", "/Norvetix;component/Images/property_rectangle_16.png", "background underneath legend keys (element_rect; inherits from rect)"))
            ItemsList.Add(New Itm("legend.key.height", "/Norvetix;component/Images/property_other_16.png", "key background height (unit; inherits from legend.key.size)"))
            ItemsList.Add(New Itm("legend.key.size", "/Norvetix;component/Images/property_other_16.png", "size of legend keys (unit)"))
            ItemsList.Add(New Itm("legend.key.width", "/Norvetix;component/Images/property_other_16.png", "key background width (unit; inherits from legend.key.size)"))
            ItemsList.Add(New Itm("legend.margin", "/Norvetix;component/Images/property_other_16.png", "the margin around each legend (margin)"))
            ItemsList.Add(New Itm("legend.position", "/Norvetix;component/Images/property_other_16.png", "the position of legends ('none', 'left', 'right', 'bottom', 'top', or two-element numeric vector)"))
            ItemsList.Add(New Itm("legend.spacing", "/Norvetix;component/Images/property_other_16.png", "the spacing between legends (unit)"))
            ItemsList.Add(New Itm("legend.spacing.x", "/Norvetix;component/Images/property_other_16.png", "the horizontal spacing between legends (unit); inherits from legend.spacing"))
            ItemsList.Add(New Itm("legend.spacing.y", "/Norvetix;component/Images/property_other_16.png", "the vertical spacing between legends (unit); inherits from legend.spacing"))
            ItemsList.Add(New Itm("legend.text", "/Norvetix;component/Images/property_text_16.png", "legend item labels (element_text; inherits from text)"))
            ItemsList.Add(New Itm("legend.text.align", "/Norvetix;component/Images/property_other_16.png", "alignment of legend labels (number from 0 (left) to 1 (right))"))
            ItemsList.Add(New Itm("legend.title", "/Norvetix;component/Images/property_text_16.png", "title of legend (element_text; inherits from title)"))
            ItemsList.Add(New Itm("legend.title.align", "/Norvetix;component/Images/property_other_16.png", "alignment of legend title (number from 0 (left) to 1 (right))"))
            ItemsList.Add(New Itm("panel.background", "/Norvetix;component/Images/property_rectangle_16.png", "background of plotting area, drawn underneath plot (element_rect; inherits from rect)"))
            ItemsList.Add(New Itm("panel.border", "/Norvetix;component/Images/property_rectangle_16.png", "border around plotting area, drawn on top of plot so that it covers tick marks and grid lines. This should be used with fill=NA (element_rect; inherits from rect)"))
            ItemsList.Add(New Itm("panel.grid", "/Norvetix;component/Images/property_line_16.png", "grid lines (element_line; inherits from line)"))
            ItemsList.Add(New Itm("panel.grid.major", "/Norvetix;component/Images/property_line_16.png", "major grid lines (element_line; inherits from panel.grid)"))
            ItemsList.Add(New Itm("panel.grid.major.x", "/Norvetix;component/Images/property_line_16.png", "vertical major grid lines (element_line; inherits from panel.grid.major)"))
            ItemsList.Add(New Itm("panel.grid.major.y", "/Norvetix;component/Images/property_line_16.png", "horizontal major grid lines (element_line; inherits from panel.grid.major)"))
            ItemsList.Add(New Itm("panel.grid.minor", "/Norvetix;component/Images/property_line_16.png", "minor grid lines (element_line; inherits from panel.grid)"))
            ItemsList.Add(New Itm("panel.grid.minor.x", "/Norvetix;component/Images/property_line_16.png", "vertical minor grid lines (element_line; inherits from panel.grid.minor)"))
            ItemsList.Add(New Itm("panel.grid.minor.y", "/Norvetix;component/Images/property_line_16.png", "horizontal minor grid lines (element_line; inherits from panel.grid.minor)"))
            ItemsList.Add(New Itm("panel.ontop", "/Norvetix;component/Images/property_other_16.png", "option to place the panel (background, gridlines) over the data layers. Usually used with a transparent or blank panel.background. (logical)"))
            ItemsList.Add(New Itm("panel.spacing", "/Norvetix;component/Images/property_other_16.png", "spacing between facet panels (unit)"))
            ItemsList.Add(New Itm("panel.spacing.x", "/Norvetix;component/Images/property_other_16.png", "horizontal spacing between facet panels (unit; inherits from panel.spacing)"))
            ItemsList.Add(New Itm("panel.spacing.y", "/Norvetix;component/Images/property_other_16.png", "vertical spacing between facet panels (unit; inherits from panel.spacing)"))
            ItemsList.Add(New Itm("plot.background", "/Norvetix;component/Images/property_rectangle_16.png", "background of the entire plot (element_rect; inherits from rect)"))
            ItemsList.Add(New Itm("plot.caption", "/Norvetix;component/Images/property_text_16.png", "caption below the plot (text appearance) (element_text; inherits from title) right-aligned by default"))
            ItemsList.Add(New Itm("plot.margin", "/Norvetix;component/Images/property_other_16.png", "margin around entire plot (unit with the sizes of the top, right, bottom, and left margins)"))
            ItemsList.Add(New Itm("plot.subtitle", "/Norvetix;component/Images/property_text_16.png", "plot subtitle (text appearance) (element_text; inherits from title) left-aligned by default"))
            ItemsList.Add(New Itm("plot.title", "/Norvetix;component/Images/property_text_16.png", "plot title (text appearance) (element_text; inherits from title) left-aligned by default"))
            ItemsList.Add(New Itm("strip.background", "/Norvetix;component/Images/property_rectangle_16.png", "background of facet labels (element_rect; inherits from rect)"))
            ItemsList.Add(New Itm("strip.placement", "/Norvetix;component/Images/property_other_16.png", "placement of strip with respect to axes, either 'inside' or 'outside'. Only important when axes and strips are on the same side of the plot"))
            ItemsList.Add(New Itm("strip.switch.pad.grid", "/Norvetix;component/Images/property_other_16.png", "space between strips and axes when strips are switched (unit)"))
            ItemsList.Add(New Itm("strip.switch.pad.wrap", "/Norvetix;component/Images/property_other_16.png", "space between strips and axes when strips are switched (unit)"))
            ItemsList.Add(New Itm("strip.text", "/Norvetix;component/Images/property_text_16.png", "facet labels (element_text; inherits from text)"))
            ItemsList.Add(New Itm("strip.text.x", "/Norvetix;component/Images/property_text_16.png", "facet labels along horizontal direction (element_text; inherits from strip.text)"))
            ItemsList.Add(New Itm("strip.text.y", "/Norvetix;component/Images/property_text_16.png", "facet labels along vertical direction (element_text; inherits from strip.text)"))
            ' Binds the list instance itself. The search later replaces ItemsSource with other
            ' lists, and an empty search rebinds this same instance. A List(Of T) raises no change
            ' notifications, so items added after this line would not appear until the source is
            ' set again.
            Me.myDataSetList.ItemsSource = ItemsList

            ' The flag is cleared only after the list is bound. If an exception stops the method
            ' before this point, the whole build runs again on the next Loaded event.
            firstLoad = False
        End If

    End Sub
    ''' <summary>
    ''' Holds one list row: Text is the setting key, Image a pack URI for the row icon, and
    ''' Description the explanatory text. The class raises no property-change notifications, so
    ''' changing a property after binding does not refresh the row.
    ''' </summary>
    Public Class Itm
        ''' <summary>
        ''' Backing fields for the three properties. The constructor sets them, and afterwards they
        ''' change only through the property setters.
        ''' </summary>
        Private m_Image As String
        Private m_Text As String
        Private m_Description As String
        Property Image As String
            Get
                Return m_Image
            End Get
            Set(value As String)
                m_Image = value
            End Set
        End Property
        Property Text As String
            Get
                Return m_Text
            End Get
            Set(value As String)
                m_Text = value
            End Set
        End Property
        Property Description As String
            Get
                Return m_Description
            End Get
            Set(value As String)
                m_Description = value
            End Set
        End Property
        ''' <summary>
        ''' Parameters come in the order key, image, description, matching every Add call in
        ''' prop_theme_Loaded. The fields are assigned in a different order, which has no effect,
        ''' but swapping Text and Image would put a pack URI where the selection handler expects a
        ''' key.
        ''' </summary>
        Sub New(Text As String, Image As String, Description As String)
            m_Image = Image
            m_Text = Text
            m_Description = Description
        End Sub
    End Class
    ''' <summary>
    ''' Rebuilds the editor area on every selection change. Each branch creates a fresh editor and
    ''' gives it its data (for shared editor types also a type key, and in some branches a label and
    ''' tooltip). It then places the editor in itms and calls Load last, so Load runs with every
    ''' field assigned and the editor already hosted. No editor instance is kept between selections.
    ''' </summary>
    Private Sub myDataSetList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' A filter change that replaces ItemsSource can leave nothing selected. In that case this
        ' handler does nothing, and the previous editor stays in itms.
        If Not IsNothing(myDataSetList.SelectedItem) Then
            ' Cleared before the Select Case, so a key with no matching Case leaves an empty
            ' editor area rather than the previous setting's editor.
            itms.Content = Nothing
            ' SelectedItem is typed Object, so .Text is resolved by late binding at run time; this
            ' works because every list entry is an Itm. Under the default Option Compare Binary
            ' the match is exact and case-sensitive.
            Select Case myDataSetList.SelectedItem.Text
                ' Element branches pass the matching sub-object of the theme rather than the whole
                ' theme. For example, selecting axis.line.x passes CurrentObject.axis_line_x, so
                ' these branches set no type key.
                Case "line"
                    ' Line-family keys all open prop_ggline. The property name is the key with
                    ' dots replaced by underscores; for example, panel.grid.minor.y maps to
                    ' panel_grid_minor_y. The exception is line, which maps to Line.
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.Line
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.ticks"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.axis_ticks
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.ticks.x"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.axis_ticks_x
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.line"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.axis_line
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.line.x"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.axis_line_x
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.line.y"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.axis_line_y
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.ticks.y"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.axis_ticks_y
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.grid"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.panel_grid
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.grid.major"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.panel_grid_major
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.grid.major.x"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.panel_grid_major_x
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.grid.major.y"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.panel_grid_major_y
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.grid.minor"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.panel_grid_minor
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.grid.minor.x"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.panel_grid_minor_x
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.grid.minor.y"
                    Dim ggtmp As New prop_ggline
                    ggtmp.CurrentObject = CurrentObject.panel_grid_minor_y
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' Rectangle-family keys all open prop_ggrect, with the same dot-to-underscore
                ' mapping; for example, legend.box.background maps to legend_box_background.
                Case "rect"
                    Dim ggtmp As New prop_ggrect
                    ggtmp.CurrentObject = CurrentObject.rect
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.background"
                    Dim ggtmp As New prop_ggrect
                    ggtmp.CurrentObject = CurrentObject.legend_background
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.box.background"
                    Dim ggtmp As New prop_ggrect
                    ggtmp.CurrentObject = CurrentObject.legend_box_background
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.key"
                    Dim ggtmp As New prop_ggrect
                    ggtmp.CurrentObject = CurrentObject.legend_key
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.background"
                    Dim ggtmp As New prop_ggrect
                    ggtmp.CurrentObject = CurrentObject.panel_background
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.border"
                    Dim ggtmp As New prop_ggrect
                    ggtmp.CurrentObject = CurrentObject.panel_border
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "plot.background"
                    Dim ggtmp As New prop_ggrect
                    ggtmp.CurrentObject = CurrentObject.plot_background
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "strip.background"
                    Dim ggtmp As New prop_ggrect
                    ggtmp.CurrentObject = CurrentObject.strip_background
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' Text-family keys all open prop_ggtext. The base key text maps to _text, and the
                ' others use the dot-to-underscore mapping; for example, plot.subtitle maps to
                ' plot_subtitle.
                Case "text"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject._text
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "title"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.title
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.title"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_title
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.title.x"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_title_x
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.title.x.top"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_title_x_top
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.title.y"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_title_y
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.title.y.right"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_title_y_right
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.text"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_text
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.text.x"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_text_x
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.text.x.top"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_text_x_top
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.text.y"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_text_y
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "axis.text.y.right"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.axis_text_y_right
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.text"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.legend_text
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.title"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.legend_title
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "plot.title"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.plot_title
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "plot.subtitle"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.plot_subtitle
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "plot.caption"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.plot_caption
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "strip.text"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.strip_text
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "strip.text.x"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.strip_text_x
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "strip.text.y"
                    Dim ggtmp As New prop_ggtext
                    ggtmp.CurrentObject = CurrentObject.strip_text_y
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' From here on, branches pass the whole theme, and most also set type to the key
                ' itself. Shared editors such as prop_legend_margin serve several keys, and the
                ' type string is what differs between those branches.
                Case "aspect.ratio"
                    Dim ggtmp As New prop_aspect_ratio
                    ggtmp.CurrentObject = CurrentObject
                    ggtmp.type = "aspect.ratio"
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' Besides type, this branch writes the key into lbl_family and the description
                ' into the img_family tooltip. These controls belong to the editor instance just
                ' created, so the text appears only in this editor.
                Case "axis.ticks.length"
                    Dim ggtmp As New prop_axis_ticks_length
                    ggtmp.CurrentObject = CurrentObject
                    ggtmp.type = "axis.ticks.length"
                    ggtmp.lbl_family.Content = "axis.ticks.length"
                    ggtmp.img_family.ToolTip = "length of tick marks"
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' prop_legend_margin serves ten keys: legend.margin, legend.spacing with its .x
                ' and .y forms, legend.box.margin, legend.box.spacing, panel.spacing with its .x
                ' and .y forms, and plot.margin.
                Case "legend.margin"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.CurrentObject = CurrentObject
                    ggtmp.type = "legend.margin"
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' Here type and label are assigned before CurrentObject, unlike in the
                ' legend.margin branch. Every field is still assigned before Load, which each
                ' branch keeps as its last step.
                Case "legend.spacing"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "legend.spacing"
                    ggtmp.type = "legend.spacing"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.spacing.x"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "legend.spacing.x"
                    ggtmp.type = "legend.spacing.x"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.spacing.y"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "legend.spacing.y"
                    ggtmp.type = "legend.spacing.y"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()

                ' prop_legend_key serves legend.key.size, legend.key.height and legend.key.width.
                ' The three branches differ only in type, label and tooltip.
                Case "legend.key.size"
                    Dim ggtmp As New prop_legend_key
                    ggtmp.lbl_family.Content = "legend.key.size"
                    ggtmp.type = "legend.key.size"
                    ggtmp.img_family.ToolTip = "size of legend keys"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp

                    ggtmp.Load()
                Case "legend.key.height"
                    Dim ggtmp As New prop_legend_key
                    ggtmp.lbl_family.Content = "legend.key.height"
                    ggtmp.type = "legend.key.height"
                    ggtmp.img_family.ToolTip = "key background height"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp

                    ggtmp.Load()
                Case "legend.key.width"
                    Dim ggtmp As New prop_legend_key
                    ggtmp.lbl_family.Content = "legend.key.width"
                    ggtmp.type = "legend.key.width"
                    ggtmp.img_family.ToolTip = "key background width"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp

                    ggtmp.Load()
                ' prop_legend_title_align serves both alignment keys. This branch also sets the
                ' label and tooltip, while the legend.title.align branch sets only type.
                Case "legend.text.align"
                    Dim ggtmp As New prop_legend_title_align
                    ggtmp.CurrentObject = CurrentObject
                    ggtmp.img_family.ToolTip = "alignment of legend labels (number from 0 (left) to 1 (right))"
                    ggtmp.lbl_family.Content = "legend.text.align"


                    ggtmp.type = "legend.text.align"
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.title.align"
                    Dim ggtmp As New prop_legend_title_align
                    ggtmp.CurrentObject = CurrentObject
                    ggtmp.type = "legend.title.align"
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' legend.position, legend.justification, legend.box.just, strip.placement,
                ' complete and panel.ontop each have their own editor class, and their branches
                ' set no type.
                Case "legend.position"
                    Dim ggtmp As New prop_legend_position
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.direction"
                    Dim ggtmp As New prop_legend_direction
                    ggtmp.CurrentObject = CurrentObject
                    ggtmp.type = "legend.direction"
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.justification"
                    Dim ggtmp As New prop_legend_justification
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' legend.box reuses prop_legend_direction, the editor class of legend.direction.
                ' The type string separates the two keys, and this branch also replaces the label
                ' and tooltip with the legend.box text.
                Case "legend.box"
                    Dim ggtmp As New prop_legend_direction
                    ggtmp.CurrentObject = CurrentObject
                    ggtmp.type = "legend.box"
                    ggtmp.lbl_family.Content = "legend.box"
                    ggtmp.img_family.ToolTip = "arrangement of multiple legends ('horizontal' or 'vertical')"
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.box.just"
                    Dim ggtmp As New prop_legend_box_just
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.box.margin"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "legend.box.margin"
                    ggtmp.type = "legend.box.margin"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "legend.box.spacing"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "legend.box.spacing"
                    ggtmp.type = "legend.box.spacing"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.spacing"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "panel.spacing"
                    ggtmp.type = "panel.spacing"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.spacing.x"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "panel.spacing.x"
                    ggtmp.type = "panel.spacing.x"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.spacing.y"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "panel.spacing.y"
                    ggtmp.type = "panel.spacing.y"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "plot.margin"
                    Dim ggtmp As New prop_legend_margin
                    ggtmp.lbl_family.Content = "plot.margin"
                    ggtmp.type = "plot.margin"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "strip.placement"
                    Dim ggtmp As New prop_strip_placement
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "complete"
                    Dim ggtmp As New prop_complete
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                ' Both strip.switch.pad keys share prop_strip_switch_pad and the same tooltip
                ' text, differing only in type and label.
                Case "strip.switch.pad.grid"
                    Dim ggtmp As New prop_strip_switch_pad
                    ggtmp.lbl_family.Content = "strip.switch.pad.grid"
                    ggtmp.type = "strip.switch.pad.grid"
                    ggtmp.img_family.ToolTip = "space between strips and axes when strips are switched (unit)"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "strip.switch.pad.wrap"
                    Dim ggtmp As New prop_strip_switch_pad
                    ggtmp.lbl_family.Content = "strip.switch.pad.wrap"
                    ggtmp.type = "strip.switch.pad.wrap"
                    ggtmp.img_family.ToolTip = "space between strips and axes when strips are switched (unit)"
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
                Case "panel.ontop"
                    Dim ggtmp As New prop_panel_ontop
                    ggtmp.CurrentObject = CurrentObject
                    itms.Content = ggtmp
                    ggtmp.Load()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Filters on the key alone, not the description, and keeps list order. For example, typing
    ''' "ticks" yields axis.ticks, axis.ticks.length, axis.ticks.x and axis.ticks.y. String.Contains
    ''' compares ordinally and case-sensitively, so "Ticks" matches nothing because every key is
    ''' lower case.
    ''' </summary>
    Private Sub txt_search_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' An empty box rebinds the original ItemsList instance, so every entry comes back in its
        ' first-load order.
        If txt_search.Text = "" Then
            Me.myDataSetList.ItemsSource = ItemsList
        Else

            ' A new list is built on each text change, and ItemsList is never filtered in place.
            ' Each query therefore runs against all entries, not against the previous result.
            Dim t As New List(Of Itm)
            For i = 0 To ItemsList.Count - 1
                If ItemsList.Item(i).Text.Contains(txt_search.Text) Then
                    t.Add(ItemsList.Item(i))
                End If
            Next
            ' If nothing matches, the list shows no rows. The editor already in itms stays until
            ' another item is selected.
            Me.myDataSetList.ItemsSource = t
        End If

    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only if the markup attaches it.
    ''' txt_search_GotFocus1 below is wired to the same event by Handles.
    ''' </summary>
    Private Sub txt_search_GotFocus(sender As Object, e As RoutedEventArgs)
        txt_search.SelectAll()
    End Sub

    ''' <summary>
    ''' Selecting all the text on focus lets the next keystroke replace the old query, which starts
    ''' a fresh filter.
    ''' </summary>
    Private Sub txt_search_GotFocus1(sender As Object, e As RoutedEventArgs) Handles txt_search.GotFocus
        txt_search.SelectAll()
    End Sub

    ''' <summary>
    ''' Saves the whole object graph reachable from CurrentObject with BinaryFormatter, so every
    ''' type in that graph must be marked serializable or Serialize throws. Any exception from the
    ''' dialog or the write is shown in a message box.
    ''' </summary>
    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try


            Dim dlg As New Forms.SaveFileDialog
            dlg.Filter = ""
            ' When the user types a name without an extension, the dialog appends this one; for
            ' example, theme_properties becomes theme_properties.sttm.
            dlg.DefaultExt = ".sttm"
            dlg.CheckPathExists = True
            dlg.FileName = "theme_properties"
            dlg.Title = "Save theme properties"
            dlg.OverwritePrompt = True

            ' The filter uses the "description|pattern" format. The open dialog uses the same
            ' filter, so saved files show up there.
            dlg.Filter = "Norvetix Theme Properties (.sttm)|*.sttm"

            ' Cancelling the dialog skips the write and leaves any existing file as it is.
            If dlg.ShowDialog = Forms.DialogResult.OK Then
                ' The old file is deleted first because FileMode.CreateNew throws an IOException
                ' when the file already exists. The user has already confirmed the overwrite
                ' through OverwritePrompt.
                If File.Exists(dlg.FileName) Then File.Delete(dlg.FileName)
                Dim s As New FileStream(dlg.FileName, FileMode.CreateNew)
                Dim formatter As New BinaryFormatter
                ' BinaryFormatter records assembly-qualified type names with the data, so a file
                ' can be read back only if those names can be mapped to types again. The open
                ' handler's binder takes part in that mapping.
                formatter.Serialize(s, CurrentObject)
                s.Close()
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a .sttm file, deserializes it and copies its values into the existing CurrentObject
    ''' instead of assigning a new object. Errors raised before the copy loop leave CurrentObject
    ''' untouched, because nothing is written to it until deserialization and the cast have
    ''' succeeded.
    ''' </summary>
    Private Sub MenuItem_Click_1(sender As Object, e As RoutedEventArgs)
        Try


            Dim odlg As New Forms.OpenFileDialog
            odlg.Filter = ""
            odlg.DefaultExt = ".sttm"

            odlg.Filter = "Norvetix Theme Properties (.sttm)|*.sttm"
            odlg.Title = "Open theme properties"
            odlg.Multiselect = False
            ' With CheckFileExists set, the dialog will not accept a file name that does not
            ' exist.
            odlg.CheckFileExists = True
            If odlg.ShowDialog = Forms.DialogResult.OK Then


                Dim f As New BinaryFormatter
                ' The formatter consults this SerializationBinder when mapping the type names
                ' stored in the file to the types it creates.
                f.Binder = New SavedFileBinder()
                Dim loadedTheme As DataClass.CustomTheme
                Using s As New FileStream(odlg.FileName, FileMode.Open)
                    ' CType throws an InvalidCastException if the root object in the file is not a
                    ' CustomTheme, and the Catch below reports it. The Using block closes the
                    ' stream in that case too.
                    loadedTheme = CType(f.Deserialize(s), DataClass.CustomTheme)
                End Using
                If Not IsNothing(loadedTheme) Then
                    ' The plot holds CurrentObject itself, so the loaded settings are copied into it
                    ' (parent is a field and stays as it is).
                    For Each p In GetType(DataClass.CustomTheme).GetProperties()
                        ' Only writable public properties whose loaded value is not Nothing are
                        ' copied, so a reference-type setting saved as Nothing keeps its current
                        ' value. Value-type properties come back boxed and are never Nothing, so
                        ' they are always copied; for example, a Boolean saved as False overwrites
                        ' a current True.
                        If p.CanWrite AndAlso p.GetValue(loadedTheme) IsNot Nothing Then p.SetValue(CurrentObject, p.GetValue(loadedTheme))
                    Next
                End If

            End If
        Catch ex As Exception
            ' Deserialization, cast and copy errors all end here, shown with the exception message
            ' only.
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Down in the search box moves keyboard focus to the list, so the user can go
    ''' straight from typing a filter to choosing an entry with the arrow keys. Because the handler
    ''' runs on KeyUp, focus moves when the key is released.
    ''' </summary>
    Private Sub txt_search_KeyUp(sender As Object, e As KeyEventArgs) Handles txt_search.KeyUp
        If e.Key = Key.Down Then
            myDataSetList.Focus()
        End If
    End Sub
End Class
