' Stand-in for the Xceed.Wpf.AvalonDock docking library, which no registry serves.
' It holds only the types and members that Norvetix calls. The DockingManager lays out the layout tree
' plainly: a LayoutPanel becomes a Grid (panes side by side or stacked, with splitters between), each
' pane a TabControl whose tabs are its anchorables or documents; a document tab has a close button.
' Panes cannot be floated, docked elsewhere or auto-hidden.
Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports System.Windows.Media
Imports Xceed.Wpf.AvalonDock.Layout

<Assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/avalondock", "Xceed.Wpf.AvalonDock")>
<Assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/avalondock", "Xceed.Wpf.AvalonDock.Layout")>

Namespace Xceed.Wpf.AvalonDock

    Public Class DocumentClosingEventArgs
        Inherits CancelEventArgs
        Public Sub New(document As LayoutDocument)
            Me.Document = document
        End Sub
        Public ReadOnly Property Document As LayoutDocument
    End Class

    <ContentProperty("Layout")>
    Public Class DockingManager
        Inherits ContentControl

        ''' <summary>Raised when a document's close button is pressed; unless cancelled, the document is then removed.</summary>
        Public Event DocumentClosing As EventHandler(Of DocumentClosingEventArgs)

        Private m_Layout As LayoutRoot

        Public Sub New()
            Me.AddHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf CloseButton_Click))
        End Sub

        ''' <summary>
        ''' Layout is a plain property here rather than a dependency property. The view is built
        ''' once, when it is set, from whatever RootPanel holds at that moment.
        ''' </summary>
        Public Property Layout As LayoutRoot
            Get
                Return m_Layout
            End Get
            Set(value As LayoutRoot)
                m_Layout = value
                Content = If(value Is Nothing OrElse value.RootPanel Is Nothing, Nothing, value.RootPanel.View)
            End Set
        End Property

        Private Sub CloseButton_Click(sender As Object, e As RoutedEventArgs)
            Dim doc = TryCast(TryCast(e.OriginalSource, FrameworkElement)?.Tag, LayoutDocument)
            If doc Is Nothing Then Return
            e.Handled = True
            Dim args As New DocumentClosingEventArgs(doc)
            RaiseEvent DocumentClosing(Me, args)
            ' No DocumentClosed event follows the removal here. AvalonDock's DockingManager raises
            ' DocumentClosed once a document has been closed.
            If args.Cancel Then Return
            Dim pane = TryCast(TryCast(doc.Tab.Parent, TabControl)?.Tag, LayoutDocumentPane)
            If pane IsNot Nothing Then pane.Children.Remove(doc)
        End Sub
    End Class
End Namespace

Namespace Xceed.Wpf.AvalonDock.Layout

    Public MustInherit Class LayoutElement
        Inherits DependencyObject

        ''' <summary>The element that shows this part of the layout.</summary>
        Friend Overridable ReadOnly Property View As FrameworkElement
            Get
                Return Nothing
            End Get
        End Property
    End Class

    <ContentProperty("RootPanel")>
    Public Class LayoutRoot
        Inherits LayoutElement
        Public Property RootPanel As LayoutPanel
    End Class

    ''' <summary>Lays its children out side by side (Horizontal) or stacked (Vertical), with splitters between.</summary>
    <ContentProperty("Children")>
    Public Class LayoutPanel
        Inherits LayoutElement

        Private ReadOnly Host As New Grid
        Private m_Orientation As Orientation

        Public Sub New()
            AddHandler Children.CollectionChanged, Sub() Rebuild()
        End Sub

        Public ReadOnly Property Children As New ObservableCollection(Of LayoutElement)

        Public Property Orientation As Orientation
            Get
                Return m_Orientation
            End Get
            Set(value As Orientation)
                m_Orientation = value
                Rebuild()
            End Set
        End Property

        Friend Overrides ReadOnly Property View As FrameworkElement
            Get
                Return Host
            End Get
        End Property

        Private Sub Rebuild()
            Host.Children.Clear()
            Host.RowDefinitions.Clear()
            Host.ColumnDefinitions.Clear()
            For i = 0 To Children.Count - 1
                If i > 0 Then
                    Dim splitter As New GridSplitter With {.ResizeBehavior = GridResizeBehavior.PreviousAndNext,
                        .HorizontalAlignment = HorizontalAlignment.Stretch, .VerticalAlignment = VerticalAlignment.Stretch}
                    AddCell(splitter, New GridLength(4))
                End If
                ' Anchorable panes take their DockWidth across; everything else shares the rest.
                Dim size As New GridLength(1, GridUnitType.Star)
                Dim pane = TryCast(Children(i), LayoutAnchorablePane)
                ' In a vertical panel every child, anchorable panes included, takes an equal star
                ' share. AvalonDock sizes panes in a vertical panel by their DockHeight, which
                ' this stub does not have.
                If pane IsNot Nothing AndAlso m_Orientation = Orientation.Horizontal Then size = pane.DockWidth
                If Children(i).View IsNot Nothing Then AddCell(Children(i).View, size)
            Next
        End Sub

        Private Sub AddCell(el As FrameworkElement, size As GridLength)
            TryCast(el.Parent, Panel)?.Children.Remove(el)
            If m_Orientation = Orientation.Horizontal Then
                Host.ColumnDefinitions.Add(New ColumnDefinition With {.Width = size})
                Grid.SetColumn(el, Host.ColumnDefinitions.Count - 1)
            Else
                Host.RowDefinitions.Add(New RowDefinition With {.Height = size})
                Grid.SetRow(el, Host.RowDefinitions.Count - 1)
            End If
            Host.Children.Add(el)
        End Sub
    End Class

    ''' <summary>Keeps a pane's TabControl in step with the pane's Children.</summary>
    Friend Module PaneTabs
        Friend Sub Sync(tabs As TabControl, e As NotifyCollectionChangedEventArgs, children As IList)
            Select Case e.Action
                Case NotifyCollectionChangedAction.Add
                    For i = 0 To e.NewItems.Count - 1
                        tabs.Items.Insert(e.NewStartingIndex + i, DirectCast(e.NewItems(i), LayoutContent).Tab)
                    Next
                Case NotifyCollectionChangedAction.Remove
                    For Each c As LayoutContent In e.OldItems
                        tabs.Items.Remove(c.Tab)
                    Next
                Case Else
                    tabs.Items.Clear()
                    For Each c As LayoutContent In children
                        tabs.Items.Add(c.Tab)
                    Next
            End Select
        End Sub
    End Module

    <ContentProperty("Children")>
    Public Class LayoutAnchorablePane
        Inherits LayoutElement

        Friend ReadOnly Tabs As New TabControl With {.TabStripPlacement = Dock.Bottom}

        Public Sub New()
            AddHandler Children.CollectionChanged, Sub(s, e) Sync(Tabs, e, Children)
        End Sub

        Public Property DockWidth As GridLength = New GridLength(1, GridUnitType.Star)
        Public ReadOnly Property Children As New ObservableCollection(Of LayoutAnchorable)

        Friend Overrides ReadOnly Property View As FrameworkElement
            Get
                Return Tabs
            End Get
        End Property
    End Class

    <ContentProperty("Children")>
    Public Class LayoutDocumentPane
        Inherits LayoutElement

        Friend ReadOnly Tabs As New TabControl

        Public Sub New()
            Tabs.Tag = Me
            AddHandler Children.CollectionChanged, Sub(s, e) Sync(Tabs, e, Children)
        End Sub

        Public ReadOnly Property Children As New ObservableCollection(Of LayoutContent)

        Friend Overrides ReadOnly Property View As FrameworkElement
            Get
                Return Tabs
            End Get
        End Property
    End Class

    ''' <summary>Something shown as a tab of a pane: its Title is the tab's caption, its Content the tab's content.</summary>
    <ContentProperty("Content")>
    Public MustInherit Class LayoutContent
        Inherits LayoutElement

        Friend ReadOnly Tab As New TabItem
        Private ReadOnly Caption As New TextBlock
        Private m_Title As String

        Protected Sub New(closable As Boolean)
            If Not closable Then
                Tab.Header = Caption
                Return
            End If
            Dim header As New StackPanel With {.Orientation = Orientation.Horizontal}
            header.Children.Add(Caption)
            header.Children.Add(New Button With {.Content = "×", .Tag = Me, .ToolTip = "Close", .Margin = New Thickness(6, 0, 0, 0),
                .Padding = New Thickness(2, 0, 2, 0), .BorderThickness = New Thickness(0), .Background = Brushes.Transparent})
            Tab.Header = header
        End Sub

        Public Property Title As String
            Get
                Return m_Title
            End Get
            Set(value As String)
                m_Title = value
                Caption.Text = value
            End Set
        End Property

        Public Property Content As Object
            Get
                Return Tab.Content
            End Get
            Set(value As Object)
                Tab.Content = value
            End Set
        End Property

        ''' <summary>Whether this is the shown tab of its pane; setting it True shows it.</summary>
        Public Property IsSelected As Boolean
            Get
                Return Tab.IsSelected
            End Get
            Set(value As Boolean)
                Tab.IsSelected = value
                Dim tabs = TryCast(Tab.Parent, TabControl)
                If value AndAlso tabs IsNot Nothing Then tabs.SelectedItem = Tab
            End Set
        End Property
    End Class

    Public Class LayoutAnchorable
        Inherits LayoutContent
        Public Sub New()
            ' Anchorable tabs get no close or hide button here. In AvalonDock an anchorable can be
            ' hidden or closed from its pane.
            MyBase.New(False)
        End Sub
    End Class

    Public Class LayoutDocument
        Inherits LayoutContent
        Public Sub New()
            MyBase.New(True)
        End Sub
    End Class
End Namespace
