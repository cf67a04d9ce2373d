' Stand-in for the Extended WPF Toolkit controls (assembly WPFToolkit.Extended), which no registry serves.
' It holds only the types and members that Norvetix calls: an integer spin box and a colour picker.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media

Namespace Microsoft.Windows.Controls

    ''' <summary>A text box for a whole number with up and down buttons (and the Up/Down keys).</summary>
    Public Class IntegerUpDown
        Inherits UserControl

        ''' <summary>
        ''' This is a plain event here, so it does not bubble to parent elements and cannot be
        ''' handled there in XAML. The toolkit's ValueChanged is a routed event.
        ''' </summary>
        Public Event ValueChanged As RoutedPropertyChangedEventHandler(Of Object)

        Private ReadOnly Box As New TextBox With {.VerticalContentAlignment = VerticalAlignment.Center}
        Private m_Value As Integer?

        Public Sub New()
            Dim up As New RepeatButton With {.Content = "▲", .FontSize = 7, .Padding = New Thickness(3, 0, 3, 0)}
            Dim down As New RepeatButton With {.Content = "▼", .FontSize = 7, .Padding = New Thickness(3, 0, 3, 0)}
            ' Stepping adds or subtracts one with no Minimum or Maximum to hold the value to. The
            ' toolkit's IntegerUpDown keeps its value between its Minimum and Maximum properties.
            AddHandler up.Click, Sub() Value = If(m_Value, 0) + 1
            AddHandler down.Click, Sub() Value = If(m_Value, 0) - 1
            AddHandler Box.LostFocus, Sub() Commit()
            AddHandler Box.PreviewKeyDown, AddressOf Box_PreviewKeyDown
            Dim buttons As New UniformGrid With {.Rows = 2, .Columns = 1}
            buttons.Children.Add(up)
            buttons.Children.Add(down)
            DockPanel.SetDock(buttons, Dock.Right)
            Dim panel As New DockPanel
            panel.Children.Add(buttons)
            panel.Children.Add(Box)
            Content = panel
        End Sub

        ''' <summary>
        ''' This is a plain property, not a dependency property as in the toolkit, so it cannot be
        ''' the target of a binding, style setter or animation.
        ''' </summary>
        Public Property Value As Integer?
            Get
                Return m_Value
            End Get
            Set(v As Integer?)
                Box.Text = If(v.HasValue, v.Value.ToString(CultureInfo.CurrentCulture), "")
                If Nullable.Equals(v, m_Value) Then Return
                Dim old = m_Value
                m_Value = v
                RaiseEvent ValueChanged(Me, New RoutedPropertyChangedEventArgs(Of Object)(old, v))
            End Set
        End Property

        ''' <summary>Takes the typed text as the value; text that is no whole number is put back.</summary>
        Private Sub Commit()
            Dim n As Integer
            If Box.Text.Trim() = "" Then
                Value = Nothing
            ElseIf Integer.TryParse(Box.Text, NumberStyles.Integer, CultureInfo.CurrentCulture, n) Then
                Value = n
            Else
                Value = m_Value
            End If
        End Sub

        Private Sub Box_PreviewKeyDown(sender As Object, e As KeyEventArgs)
            Select Case e.Key
                Case Key.Enter : Commit()
                Case Key.Up : Commit() : Value = If(m_Value, 0) + 1 : e.Handled = True
                Case Key.Down : Commit() : Value = If(m_Value, 0) - 1 : e.Handled = True
            End Select
        End Sub
    End Class

    ''' <summary>A colour picker: a preview, a slider for each of A, R, G and B, and the #AARRGGBB code.</summary>
    Public Class ColorCanvas
        Inherits UserControl

        ''' <summary>
        ''' This is a plain event here; the toolkit raises SelectedColorChanged as a routed event
        ''' that bubbles up the element tree.
        ''' </summary>
        Public Event SelectedColorChanged As RoutedPropertyChangedEventHandler(Of Color)

        Private ReadOnly Sliders(3) As Slider
        Private ReadOnly Preview As New Border With {.Height = 60, .BorderBrush = Brushes.Gray, .BorderThickness = New Thickness(1)}
        Private ReadOnly Code As New TextBox With {.Margin = New Thickness(0, 4, 0, 0)}
        Private m_Color As Color = Colors.Black
        Private updating As Boolean

        Public Sub New()
            Dim panel As New StackPanel
            panel.Children.Add(Preview)
            Dim names = {"A", "R", "G", "B"}
            For i = 0 To 3
                Sliders(i) = New Slider With {.Minimum = 0, .Maximum = 255, .IsSnapToTickEnabled = True, .TickFrequency = 1, .Margin = New Thickness(4)}
                AddHandler Sliders(i).ValueChanged, AddressOf Slider_ValueChanged
                Dim number As New TextBlock With {.Width = 30, .VerticalAlignment = VerticalAlignment.Center, .TextAlignment = TextAlignment.Right}
                number.SetBinding(TextBlock.TextProperty, New Data.Binding("Value") With {.Source = Sliders(i)})
                Dim label As New TextBlock With {.Text = names(i), .Width = 16, .VerticalAlignment = VerticalAlignment.Center}
                DockPanel.SetDock(label, Dock.Left)
                DockPanel.SetDock(number, Dock.Right)
                Dim row As New DockPanel
                row.Children.Add(label)
                row.Children.Add(number)
                row.Children.Add(Sliders(i))
                panel.Children.Add(row)
            Next
            panel.Children.Add(Code)
            AddHandler Code.LostFocus, Sub() TakeCode()
            AddHandler Code.KeyDown, Sub(s, e) If e.Key = Key.Enter Then TakeCode()
            Content = panel
            ShowColor()
        End Sub

        ''' <summary>
        ''' This is a plain property here, where the toolkit's SelectedColor is a dependency
        ''' property, so a binding cannot set it.
        ''' </summary>
        Public Property SelectedColor As Color
            Get
                Return m_Color
            End Get
            Set(value As Color)
                If value = m_Color Then Return
                Dim old = m_Color
                m_Color = value
                ShowColor()
                RaiseEvent SelectedColorChanged(Me, New RoutedPropertyChangedEventArgs(Of Color)(old, value))
            End Set
        End Property

        ''' <summary>Alpha (opacity) of the selected colour.</summary>
        Public Property A As Byte
            Get
                Return m_Color.A
            End Get
            Set(value As Byte)
                SelectedColor = Color.FromArgb(value, m_Color.R, m_Color.G, m_Color.B)
            End Set
        End Property

        Private Sub ShowColor()
            updating = True
            Dim parts = {m_Color.A, m_Color.R, m_Color.G, m_Color.B}
            For i = 0 To 3
                Sliders(i).Value = parts(i)
            Next
            Preview.Background = New SolidColorBrush(m_Color)
            Code.Text = m_Color.ToString()
            updating = False
        End Sub

        Private Sub Slider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
            If updating Then Return
            SelectedColor = Color.FromArgb(CByte(Sliders(0).Value), CByte(Sliders(1).Value), CByte(Sliders(2).Value), CByte(Sliders(3).Value))
        End Sub

        ''' <summary>Takes a typed colour (#AARRGGBB, #RRGGBB or a name); anything else is put back.</summary>
        Private Sub TakeCode()
            Try
                SelectedColor = CType(ColorConverter.ConvertFromString(Code.Text), Color)
            Catch ex As Exception
                ShowColor()
            End Try
        End Sub
    End Class
End Namespace
