' Window that lists emoji or icon images, filters them by text and returns the chosen item's name.
' The layout is built in code: a filter box, a list whose template shows each item's image next to
' its name, and Apply and Cancel buttons. On the first load the item list is filled according to
' mode, and SearchEmojis rebinds the list on every filter change. Apply or a double-click stores
' the selected name in EmojiCode and sets IsApplied, while Cancel clears IsApplied.
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Partial Public Class win_EmojiSelection
    Inherits System.Windows.Window

    Class EmojiItem
        Public Property Name As String
            Set(ByVal value As String)
                m_name = value
            End Set
            Get
                Return m_name
            End Get
        End Property
        Public Property Code As String
            Set(ByVal value As String)
                m_Code = value
            End Set
            Get
                Return m_Code
            End Get
        End Property
        Public Property Keyword As String
            Set(ByVal value As String)
                m_Keyword = value
            End Set
            Get
                Return m_Keyword
            End Get
        End Property
        ''' <summary>
        ''' An item with a Code loads Emojis/&lt;Code&gt;.png, otherwise fa-icons/&lt;Name&gt;.png;
        ''' a Code of Nothing compares equal to "" in Visual Basic and takes the second branch.
        ''' </summary>
        Public ReadOnly Property Img As String
            Get
                If Code <> "" Then
                    Return "/Norvetix;component/Images/Emojis/" + Code + ".png"
                Else
                    Return "/Norvetix;component/Images/fa-icons/" + Name + ".png"
                End If
            End Get

        End Property
        Private m_name As String
        Private m_Code As String
        Private m_Keyword As String
        Sub New(ByVal Name As String, ByVal Code As String, ByVal Keyword As String)
            Me.m_name = Name
            Me.m_Code = Code
            Me.m_Keyword = Keyword
        End Sub
    End Class

    Public Sub InitializeComponent()
        Dim root As New Grid()
        root.Margin = New Thickness(5)
        root.RowDefinitions.Add(New RowDefinition() With {.Height = GridLength.Auto})
        root.RowDefinitions.Add(New RowDefinition() With {.Height = New GridLength(1, GridUnitType.Star)})
        root.RowDefinitions.Add(New RowDefinition() With {.Height = GridLength.Auto})

        txt_Filter = New TextBox()
        txt_Filter.Margin = New Thickness(0, 0, 0, 5)
        AddHandler txt_Filter.TextChanged, AddressOf txt_Filter_TextChanged
        Grid.SetRow(txt_Filter, 0)
        root.Children.Add(txt_Filter)

        Dim panelFactory As New FrameworkElementFactory(GetType(StackPanel))
        panelFactory.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal)
        Dim imageFactory As New FrameworkElementFactory(GetType(Image))
        imageFactory.SetValue(Image.WidthProperty, 24.0)
        imageFactory.SetValue(Image.HeightProperty, 24.0)
        imageFactory.SetBinding(Image.SourceProperty, New Binding("Img"))
        panelFactory.AppendChild(imageFactory)
        Dim nameFactory As New FrameworkElementFactory(GetType(TextBlock))
        nameFactory.SetValue(TextBlock.MarginProperty, New Thickness(5, 0, 0, 0))
        nameFactory.SetValue(TextBlock.VerticalAlignmentProperty, VerticalAlignment.Center)
        nameFactory.SetBinding(TextBlock.TextProperty, New Binding("Name"))
        panelFactory.AppendChild(nameFactory)

        lst_Emojis = New ListView()
        lst_Emojis.ItemTemplate = New DataTemplate() With {.VisualTree = panelFactory}
        AddHandler lst_Emojis.MouseDoubleClick, AddressOf lst_Emojis_MouseDoubleClick
        Grid.SetRow(lst_Emojis, 1)
        root.Children.Add(lst_Emojis)

        Dim buttons As New StackPanel()
        buttons.Orientation = Orientation.Horizontal
        buttons.HorizontalAlignment = HorizontalAlignment.Right
        buttons.Margin = New Thickness(0, 5, 0, 0)

        Dim btn_Apply As New Button()
        btn_Apply.Content = "Apply"
        btn_Apply.Width = 75
        btn_Apply.Margin = New Thickness(0, 0, 5, 0)
        AddHandler btn_Apply.Click, AddressOf Apply
        buttons.Children.Add(btn_Apply)

        Dim btn_Cancel As New Button()
        btn_Cancel.Content = "Cancel"
        btn_Cancel.Width = 75
        AddHandler btn_Cancel.Click, AddressOf Button_Click
        buttons.Children.Add(btn_Cancel)

        Grid.SetRow(buttons, 2)
        root.Children.Add(buttons)

        Me.Content = root
    End Sub

    Private Sub win_EmojiSelection_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            ' firstLoad stops the list from being refilled if Loaded fires again.
            If firstLoad = True Then
                If mode = "emoji" Then
                    LoadEmojis()
                Else
                    LoadAwesomeFonts()
                End If
                SearchEmojis("")
                firstLoad = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txt_Filter_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        SearchEmojis(txt_Filter.Text)
    End Sub


    Sub SearchEmojis(ByVal Text As String)
        Try
            Dim rss As New List(Of EmojiItem)


            ' Nothing also compares equal to "" here, so it shows the full list.
            If Text = "" Then
                If mode = "fa" Then

                    rss = EmojiList
                Else

                    ' Outside "fa" mode, entries sharing a Name are collapsed to the first one.
                    rss = (From x In EmojiList
                       Group By x.Name Into Group
                         Select Group.First).ToList
                End If

            ElseIf Text.Length > 0 Then
                Dim rs As New List(Of EmojiItem)
                For x = 0 To EmojiList.Count - 1
                    ' Case-insensitive substring match on either Name or Keyword; with Or both
                    ' sides are evaluated, so a Keyword of Nothing throws, the exception is
                    ' swallowed and the list keeps its previous contents.
                    If (EmojiList(x).Name.ToLower.Contains(Text.ToLower)) Or (EmojiList(x).Keyword.ToLower.Contains(Text.ToLower)) Then
                        rs.Add(EmojiList(x))
                    End If
                Next
                If mode = "fa" Then

                    rss = rs
                Else


                    rss = (From x In rs
                               Group By x.Name Into Group
                                Select Group.First).ToList
                End If
            End If
            ' Clearing ItemsSource first forces a refresh even when rss is the same EmojiList
            ' instance as before.
            lst_Emojis.ItemsSource = Nothing
            lst_Emojis.ItemsSource = rss

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Apply(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try


            If lst_Emojis.SelectedIndex > -1 Then
                IsApplied = True

                Dim rs As EmojiItem = lst_Emojis.SelectedItem
                ' EmojiCode receives the item's Name, not its Code.
                EmojiCode = rs.Name
                Me.Close()
            Else
                MessageBox.Show("No emoji is selected.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        IsApplied = False
        Me.Close()
    End Sub


    Private Sub lst_Emojis_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' A double-click with nothing selected ends in the "No emoji is selected" message.
        Apply(Nothing, Nothing)
    End Sub
End Class
