Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Picker for one of R's point shapes 0-25. The caller opens it with ShowDialog and reads Point:
''' the chosen shape, or -1 when the window was closed without a choice.
''' </summary>
Public Class win_PointType
    ''' <summary>
    ''' Also stays -1 when the window is closed from the title bar, since only the two button
    ''' handlers assign it.
    ''' </summary>
    Public Point As Integer = -1

    ''' <summary>
    ''' Each item's Code equals its position, so shape n sits in row n; the list is rebuilt whenever
    ''' Loaded fires.
    ''' </summary>
    Private Sub win_PointType_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim Items As New List(Of PointItem)
        Items.Add(New PointItem(0, "Open square"))
        Items.Add(New PointItem(1, "Open circle"))
        Items.Add(New PointItem(2, "Open triangle"))
        Items.Add(New PointItem(3, "Plus"))
        Items.Add(New PointItem(4, "Cross"))
        Items.Add(New PointItem(5, "Open diamond"))
        Items.Add(New PointItem(6, "Open triangle, point down"))
        Items.Add(New PointItem(7, "Square with cross"))
        Items.Add(New PointItem(8, "Asterisk"))
        Items.Add(New PointItem(9, "Diamond with plus"))
        Items.Add(New PointItem(10, "Circle with plus"))
        Items.Add(New PointItem(11, "Two triangles (star of David)"))
        Items.Add(New PointItem(12, "Square with plus"))
        Items.Add(New PointItem(13, "Circle with cross"))
        Items.Add(New PointItem(14, "Square with triangle"))
        Items.Add(New PointItem(15, "Filled square"))
        Items.Add(New PointItem(16, "Filled circle"))
        Items.Add(New PointItem(17, "Filled triangle"))
        Items.Add(New PointItem(18, "Filled diamond, small"))
        Items.Add(New PointItem(19, "Filled circle, large"))
        Items.Add(New PointItem(20, "Filled circle, small"))
        ' Shapes 21 to 25 take their border from the colour and their inside from the fill, unlike
        ' the solid shapes 15 to 20.
        Items.Add(New PointItem(21, "Circle with fill colour"))
        Items.Add(New PointItem(22, "Square with fill colour"))
        Items.Add(New PointItem(23, "Diamond with fill colour"))
        Items.Add(New PointItem(24, "Triangle with fill colour"))
        Items.Add(New PointItem(25, "Triangle, point down, with fill colour"))
        lst_Points.ItemsSource = Items
    End Sub

    ''' <summary>
    ''' Cancel resets Point, so the caller sees no choice even if a row was highlighted.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Point = -1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Apply with no row selected leaves Point at -1.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        If lst_Points.SelectedIndex > -1 Then
            ' Reads the Code from the item rather than using SelectedIndex, so the result holds
            ' even if the list order changes.
            Point = CType(lst_Points.SelectedItem, PointItem).Code
        End If
        Me.Close()
    End Sub

    Private Sub lst_Points_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        ' Reuses the Apply handler, which reads neither argument, so Nothing can be passed; a
        ' double-click that selects no row leaves the window open.
        If lst_Points.SelectedIndex > -1 Then Button_Click_1(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Row type for the list; the GridView columns bind by Code and Name.
    ''' </summary>
    Public Class PointItem
        Private m_code As Integer
        Private m_name As String

        ''' <summary>
        ''' Read back by Apply as the chosen shape number.
        ''' </summary>
        Public Property Code As Integer
            Get
                Return m_code
            End Get
            Set(value As Integer)
                m_code = value
            End Set
        End Property

        ''' <summary>
        ''' Shown as the description column.
        ''' </summary>
        Public Property Name As String
            Get
                Return m_name
            End Get
            Set(value As String)
                m_name = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the fields directly, so the property setters are not run.
        ''' </summary>
        Sub New(ByVal Code As Integer, ByVal Name As String)
            m_code = Code
            m_name = Name
        End Sub
    End Class
End Class
